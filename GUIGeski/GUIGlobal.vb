''' <summary>
''' GUIGeski, the suite's screen library of the site programs, as GAdmin calls it: GUIGlobal.GUG
''' with Init, ConnectDB and DisconnectDB. Its screens and its database are not in the repository
''' and no caller reads anything from it, so it holds no connection: each call succeeds.
''' </summary>
Public Class GUIGlobal
    Private Shared ReadOnly mvarGUG As New GGUIGeski

    Public ReadOnly Property GUG() As GGUIGeski
        Get
            Return mvarGUG
        End Get
    End Property
End Class

Public Class GGUIGeski
    Private connected As Boolean

    Public Function Init() As Boolean
        Return ConnectDB()
    End Function

    Public Function ConnectDB() As Boolean
        connected = True
        Return connected
    End Function

    Public Sub DisconnectDB()
        connected = False
    End Sub
End Class
