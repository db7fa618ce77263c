' Copies a device-layer printer type into a data object and stores it through
' MPrinting.AddNewPrinterType. AddNew runs validation first, which always succeeds because
' Mandatory returns True.
Option Strict Off
Option Explicit On
Imports GBasic

Imports GDevice
Friend Class GPrinterType

	Private Enum EError
		EMandatoryCode
		EMandatoryLabel
		EMandatoryPaperSource
	End Enum

	Private Const MyDomain As EGDDomain = GDeclaration.EGDDomain.EGDDGPrinterType

	Public Code As Byte
	Public Label As New GBString
	Public PaperSource As Short
	Public Speed As Integer
	Public LongWord As Short
	Public Parity As New GBString
	Public StopBit As Short
	Public ConnectType As Byte

	Public Sub New(ByVal devPrinterType As GDevice.GPrinterType)
		With devPrinterType
			Code = .Code
			Label.Value = .Label
			' Set to 1 whatever the source object holds, unlike the other copied fields.
			PaperSource = 1
			Speed = .Speed
			LongWord = .LongWord
			Parity.Value = .Parity
			StopBit = .StopBit
			ConnectType = .ConnectType
		End With
	End Sub
	Public Function AddNew(ByRef GCommit As Boolean) As Boolean
		AddNew = ValidateAddNew
		If AddNew Then AddNew = MPrinting.AddNewPrinterType(Me, GCommit)
	End Function

	Private Function ValidateAddNew() As Boolean
		ValidateAddNew = Mandatory
	End Function

	Private Function Mandatory() As Boolean
		Mandatory = True
	End Function
End Class
