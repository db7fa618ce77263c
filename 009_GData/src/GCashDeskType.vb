Option Strict Off
Option Explicit On

Imports GBasic.GDeclaration
Imports GSafe
Imports GData.GGlobal
''' <summary>
''' Cash desk type entity. AddNew, Update and Delete each run a private validation step before
''' calling MCashDesk.
''' </summary>
<System.Runtime.InteropServices.ProgId("GCashDeskType_NET.GCashDeskType")> Public Class GCashDeskType
	
	Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGCashDeskType
	
	'local variable(s) to hold property value(s)
	Private mvarCode As GBasic.GBString 'local copy
	Private mvarLabel As GBasic.GBString 'local copy
	''' <summary>
	''' Marks a type that Delete refuses to remove.
	''' </summary>
	Private mvarIsSystem As GBasic.GBBoolean 'local copy
	
	Private mvarCDTCodeModel As GBasic.GBString 'local copy

	''' <summary>
	''' These values are passed as codes to GDI.Error.Init together with 62.
	''' </summary>
	Private Enum Error_Renamed
		EMandatoryCode = 1
		EMandatoryLabel = 2
		ESystemType = 3
	End Enum
	
	''' <summary>
	''' The type is stored only if Code and Label are both filled in. pb_commit is passed through
	''' unchanged.
	''' </summary>
	Public Function AddNew(ByRef pb_commit As Boolean) As Boolean
		Dim iReturn As Boolean
		
		iReturn = ValidateAddNew()
		If iReturn = True Then
			iReturn = MCashDesk.AddNewCashDeskType(Me, pb_commit)
		End If
		
		AddNew = iReturn
	End Function
	
	''' <summary>
	''' System types are rejected here, before MCashDesk.DeleteCashDeskType is called.
	''' </summary>
	Public Function Delete(ByRef pb_commit As Boolean) As Boolean
		Dim iReturn As Boolean
		
		iReturn = ValidateDelete()
		If iReturn = True Then
			iReturn = MCashDesk.DeleteCashDeskType(Me, pb_commit)
		End If
		
		Delete = iReturn
	End Function
	
	Public Function Update(ByRef pb_commit As Boolean) As Boolean
		Dim iReturn As Boolean
		
		iReturn = ValidateUpdate()
		If iReturn = True Then
			iReturn = MCashDesk.UpdateCashDeskType(Me, pb_commit)
		End If
		
		Update = iReturn
	End Function
	
	Public Property Code() As GBasic.GBString
		Get
			Code = mvarCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarCode = Value
		End Set
	End Property
	
	Public Property Label() As GBasic.GBString
		Get
			Label = mvarLabel
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarLabel = Value
		End Set
	End Property
	
	Public Property IsSystem() As GBasic.GBBoolean
		Get
			IsSystem = mvarIsSystem
		End Get
		Set(ByVal Value As GBasic.GBBoolean)
			mvarIsSystem = Value
		End Set
	End Property
	
	Public Property CDTCodeModel() As GBasic.GBString
		Get
			CDTCodeModel = mvarCDTCodeModel
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarCDTCodeModel = Value
		End Set
	End Property

	''' <summary>
	''' Checks Code before Label, and raises only the first missing one.
	''' </summary>
	Private Function Mandatory() As Boolean
		Dim iReturn As Boolean
		
		iReturn = True
		
		If mvarCode.Value = "" Then
			GDI.Error.Init(MMessage, 62, Error_Renamed.EMandatoryCode, EErrorLevel.Critical, "GCashDeskType", "Mandatory", "", "", 0, "")
			iReturn = False
		End If
		
		If iReturn And mvarLabel.Value = "" Then
			GDI.Error.Init(MMessage, 62, Error_Renamed.EMandatoryLabel, EErrorLevel.Critical, "GCashDeskType", "Mandatory", "", "", 0, "")
			iReturn = False
		End If
		
		Mandatory = iReturn
	End Function
	
	''' <summary>
	''' A type whose IsSystem is True fails with ESystemType. Any other type can be deleted,
	''' whatever its fields hold.
	''' </summary>
	Private Function ValidateDelete() As Boolean
		Dim iReturn As Boolean
		
		iReturn = True

		If IsSystem.Value = True Then
			GDI.Error.Init(MMessage, 62, Error_Renamed.ESystemType, EErrorLevel.Critical, "GCashDeskType", "Mandatory", "", "", 0, "")
			iReturn = False
		End If
		
		ValidateDelete = iReturn
	End Function
	
	Private Function ValidateUpdate() As Boolean
		ValidateUpdate = Mandatory
	End Function
	
	Private Function ValidateAddNew() As Boolean
		ValidateAddNew = Mandatory
	End Function
	
	''' <summary>
	''' Sets every wrapper to empty or False. It must run after New has created them.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		mvarCode.Value = ""
		mvarLabel.Value = ""
		mvarIsSystem.Value = False
		mvarCDTCodeModel.Value = ""
	End Sub
	
	''' <summary>
	''' Creates the four wrappers before Class_Initialize_Renamed assigns their values.
	''' </summary>
	Public Sub New()
		MyBase.New()
		mvarCode = New GBasic.GBString
		mvarLabel = New GBasic.GBString
		mvarIsSystem = New GBasic.GBBoolean
        mvarCDTCodeModel = New GBasic.GBString
		Class_Initialize_Renamed()
	End Sub

End Class
