''' <summary>
''' Holds the one instance each of the GBasic, GUI and GDevice globals through which GGlobal's GB
''' and GU and ShowPhotoDevice reach those libraries.
''' </summary>
Friend Module UpgradeSupport

    Friend GBasicGBGlobal_definst As New GBasic.GBGlobal
    Friend GUIGUIGlobal_definst As New GUI.GUIGlobal
    Friend GDeviceGDevGlobal_definst As New GDevice.GDevGlobal

End Module
