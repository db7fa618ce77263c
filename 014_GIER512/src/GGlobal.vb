Imports GBasic
Imports GSDControl

Module GGlobal
	''' <summary>kernel32's Sleep, by the managed call that does the same.</summary>
	Public Sub Sleep(ByVal dwMilliseconds As Integer)
		Threading.Thread.Sleep(dwMilliseconds)
	End Sub
	''' <summary>
	''' Milliseconds since boot (kernel32's GetTickCount, by Environment.TickCount); as a signed
	''' Integer it turns negative after about 24.8 days of uptime.
	''' </summary>
	Public Function GetTickCount() As Integer
		Return Environment.TickCount
	End Function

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
