''' <summary>What GUIDevice's forms share: their messages, the help file, the user's rights, GBasic and GUI.</summary>
Module GGlobal

    Public MMessage As New GBasic.GMMessage
    Public MHelp As New GBasic.GMHelp
    ''' <summary>A read-only user sees the settings but cannot save them.</summary>
    Public ReadOnlyUser As Boolean

    Public ReadOnly Property GB() As GBasic.GGBasic
        Get
            Return UpgradeSupport.GBasicGBGlobal_definst.GB
        End Get
    End Property

    Public ReadOnly Property GU() As GUI.GGUI
        Get
            Return UpgradeSupport.GUIGUIGlobal_definst.GU
        End Get
    End Property
End Module
