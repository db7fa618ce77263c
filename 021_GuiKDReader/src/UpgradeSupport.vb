Option Strict Off
Option Explicit On
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("GuiKDReader.Tests")>


''' <summary>
''' Each Friend member below reads from the private global object declared just above it. Module
''' fields initialize in declaration order, so each private instance must stay declared before the
''' member that reads it, or that member starts as Nothing.
''' </summary>
Module UpgradeSupport
    Private GBasicGBGlobal_definst As New GBasic.GBGlobal
    'UPGRADE_NOTE: All Global members must be initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
    Friend GB As GBasic.GGBasic = GBasicGBGlobal_definst.GB
    Private GDataGDGlobal_definst As New GData.GDGlobal
    'UPGRADE_NOTE: All Global members must be initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
    Friend GD As GData.GGData = GDataGDGlobal_definst.GD
    ''' <summary>
    ''' GGSDC and GGSD370 both come from this one GSDGlobal instance.
    ''' </summary>
    Private GSDControlGSDGlobal_definst As New GSDControl.GSDGlobal
    'UPGRADE_NOTE: All Global members must be initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
    Friend GGSDC As GSDControl.GGSDControl = GSDControlGSDGlobal_definst.GGSDC
    'UPGRADE_NOTE: All Global members must be initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
    Friend GGSD370 As GSDControl.GGSD370 = GSDControlGSDGlobal_definst.GGSD370
    Private GDeviceGDevGlobal_definst As New GDevice.GDevGlobal
    'UPGRADE_NOTE: All Global members must be initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
    Friend GDev As GDevice.GGDevice = GDeviceGDevGlobal_definst.GDev
    Private DallaBexGGCGlobal_definst As New DallaBex.GGCGlobal
    'UPGRADE_NOTE: All Global members must be initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
    Friend GGC As DallaBex.GDallaBex = DallaBexGGCGlobal_definst.GGC
    Private GSaleGSLGlobal_definst As New GSale.GSLGlobal
    'UPGRADE_NOTE: All Global members must be initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
    Friend GSL As GSale.GGSale = GSaleGSLGlobal_definst.GSL

    'UPGRADE_NOTE: All Global members must be initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
    Friend GGPLApplication_definst As New GPLApplication.GGPLApplication
    Private GUIGUIGlobal_definst As New GUI.GUIGlobal
    'UPGRADE_NOTE: All Global members must be initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
    Friend GU As GUI.GGUI = GUIGUIGlobal_definst.GU
End Module
