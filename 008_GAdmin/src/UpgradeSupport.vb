Option Strict Off
Option Explicit On
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("GAdmin.Tests")>

''' <summary>
''' One shared instance of each library's global object for this assembly, and the short names
''' that GMFileSeason uses bare.
''' </summary>
Friend Module UpgradeSupport
    Friend GBasicGBGlobal_definst As New GBasic.GBGlobal()
    Friend GUIGUIGlobal_definst As New GUI.GUIGlobal()
    Friend GDataGDGlobal_definst As New GData.GDGlobal()
    Friend GUIGeskiGUIGlobal_definst As New GUIGeski.GUIGlobal()
    Friend GSaleGSLGlobal_definst As New GSale.GSLGlobal()
    Friend GAccountGAGlobal_definst As New GAccount.GAGlobal()
    Friend GInvoicingGIGlobal_definst As New GInvoicing.GIGlobal()
    Friend GTransmissionGTGlobal_definst As New GTransmission.GTGlobal()
    Friend SydeLorGWGCGlobal_definst As New SydeLor.GWGCGlobal()

    Friend GB As GBasic.GGBasic = GBasicGBGlobal_definst.GB
    Friend GD As GData.GGData = GDataGDGlobal_definst.GD
    Friend GSL As GSale.GGSale = GSaleGSLGlobal_definst.GSL
End Module
