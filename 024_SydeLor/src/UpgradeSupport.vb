Option Strict Off
Option Explicit On

Friend Module UpgradeSupport

    ''' <summary>
    ''' Each instance is created once, on first use of the module, and shared by every caller in
    ''' this assembly; Friend keeps these fields out of other assemblies.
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
    Friend CALRERACardSystemGWGCSGlobal_definst As New CALRERACardSystem.GWGCSGlobal()
    Friend DallaBexGGCGlobal_definst As New DallaBex.GGCGlobal()
    Friend GSafeGSGlobal_definst As New GSafe.GSGlobal()

End Module
