''' <summary>
''' Holds one shared, Friend-scoped instance each of three library global classes.
''' </summary>
Friend Module UpgradeSupport
	Friend GBasicGBGlobal_definst As New GBasic.GBGlobal
	Friend GDeviceGDevGlobal_definst As New GDevice.GDevGlobal
	Friend GSDControlGSDGlobal_definst As New GSDControl.GSDGlobal
End Module
