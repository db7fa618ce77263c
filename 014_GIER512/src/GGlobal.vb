Imports GBasic
Imports GSDControl

Module GGlobal
	Public Declare Sub Sleep Lib "kernel32.dll" (ByVal dwMilliseconds As Integer)
	''' <summary>
	''' Milliseconds since boot; as a signed Integer it turns negative after about 24.8 days of
	''' uptime.
	''' </summary>
	Public Declare Function GetTickCount Lib "kernel32.dll" () As Integer

	Public Config As New GBasic.GConfig

	Public MMessage As New GBasic.GMMessage

	''' <summary>
	''' Values run 0 to 14 in declaration order.
	''' </summary>
	Public Enum EGIER512CFG
		EGfrmCaption
		EGfrmTest
		EGcmdQuit
		EGcmdTest
		EGArlequin1
		EGArlequin2
		EGArlequin3
		EGArlequin4
		EGArlequin5
		EGArlequin6
		EGArlequin7
		EGArlequin8
		EGArlequin9
		EGPrintingFormat
		EGcmdSendBinary
	End Enum
	Public Enum EGIER512Domain
		EConfigTest
	End Enum
End Module
