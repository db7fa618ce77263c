' Creates one instance of each library's global object when the module is first used, then copies
' the shared objects they hold into short-named fields for the forms. CompanyCode and CConfig read
' through GGC.
Option Strict Off
Option Explicit On

Friend Module UpgradeSupport

    ''' <summary>
    ''' Each instance is created once and kept for the program's life, since the short-name fields
    ''' below read their objects from these.
    ''' </summary>
    Friend GWGCGlobal_definst As New GWGCGlobal()
    Friend GBasicGBGlobal_definst As New GBasic.GBGlobal()
    Friend GUIGUIGlobal_definst As New GUI.GUIGlobal()
    Friend GReportClientGRCGlobal_definst As New GReportClient.GRCGlobal()
    Friend GSDControlGSDGlobal_definst As New GSDControl.GSDGlobal()
    Friend GDataGDGlobal_definst As New GData.GDGlobal()
    Friend GDeviceGDevGlobal_definst As New GDevice.GDevGlobal()
    Friend GSaleGSLGlobal_definst As New GSale.GSLGlobal()
    Friend GCardGCGlobal_definst As New GCard.GCGlobal()
    Friend GGCardSystemGCSGlobal_definst As New GGCardSystem.GCSGlobal()
    Friend GWGCardSystemGWGCSGlobal_definst As New GWGCardSystem.GWGCSGlobal()
    Friend DallaBexGGCGlobal_definst As New DallaBex.GGCGlobal()
    Friend GSafeGSGlobal_definst As New GSafe.GSGlobal()

    ''' <summary>
    ''' The libraries' shared objects, under the short names that the forms use bare.
    ''' </summary>
    Friend GGC As DallaBex.GDallaBex = DallaBexGGCGlobal_definst.GGC
    ''' <summary>
    ''' Field initializers run in declaration order, so each *_definst field must stay above the
    ''' field that reads it, or that field is set from Nothing.
    ''' </summary>
    Friend GD As GData.GGData = GDataGDGlobal_definst.GD
    Friend GU As GUI.GGUI = GUIGUIGlobal_definst.GU
    Friend GB As GBasic.GGBasic = GBasicGBGlobal_definst.GB
    Friend GC As GCard.GGCard = GCardGCGlobal_definst.GC
    Friend GCS As GGCardSystem.GGCardSystem = GGCardSystemGCSGlobal_definst.GGCS
    Friend GRC As GReportClient.GGReportClient = GReportClientGRCGlobal_definst.GRC

    ''' <summary>The company and the configuration of the customer database (GGC's).</summary>
    Friend ReadOnly Property CompanyCode As GBasic.GBString
        Get
            ' GGC is read on each access, not cached, so the value follows whatever GGC holds at
            ' that moment.
            Return GGC.CompanyCode
        End Get
    End Property

    Friend ReadOnly Property CConfig As DallaBex.GCConfig
        Get
            ' Read through GGC on each access, as CompanyCode is.
            Return GGC.CConfig
        End Get
    End Property

End Module
