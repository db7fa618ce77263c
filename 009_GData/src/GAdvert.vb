Option Strict Off
Option Explicit On
Imports GBasic

''' <summary>
''' Advert record. Each change checks the record first and goes to MPrinting only when the check
''' passes, so a False result can come from either step.
''' </summary>
Public Class GAdvert
	
    'UPGRADE_NOTE: mvarCompanyCode returns a non-default value attribute.Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="DCD67285-F98A-475E-89A3-1BD6736E20BE"'
    Private mvarCompanyCode As GBasic.GBString 'local copy
    'UPGRADE_NOTE: mvarCode returns a non-default value attribute.Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="DCD67285-F98A-475E-89A3-1BD6736E20BE"'
    Private mvarCode As GBasic.GBString 'local copy
    'UPGRADE_NOTE: mvarLabel returns a non-default value attribute.Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="DCD67285-F98A-475E-89A3-1BD6736E20BE"'
    Private mvarLabel As GBasic.GBString 'local copy
    ''' <summary>
    ''' Set to 1 for every new advert by Class_Initialize_Renamed.
    ''' </summary>
    Private mvarStatus As Byte 'local copy
    'UPGRADE_NOTE: mvarExternalRef returns a non-default value attribute.Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="DCD67285-F98A-475E-89A3-1BD6736E20BE"'
    Private mvarExternalRef As GBasic.GBString 'local copy
	
    ''' <summary>
    ''' Returns False without touching MPrinting when company code, code or label is empty. GCommit
    ''' is passed on unchanged to MPrinting.AddNewAdvert.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim Strresult As Boolean
        Dim result As Boolean
        Strresult = ValidateAddNew()
        result = Strresult
        If Strresult = True Then
            result = MPrinting.AddNewAdvert(Me, GCommit)
        End If
        AddNew = result
    End Function
	
    ''' <summary>
    ''' ValidateDelete always returns True, so every delete request reaches MPrinting.DeleteAdvert.
    ''' </summary>
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim Strresult As Boolean
        Dim result As Boolean
        Strresult = ValidateDelete()
        result = Strresult
        If Strresult = True Then
            result = MPrinting.DeleteAdvert(Me, GCommit)
        End If
        Delete = result
    End Function
	
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Dim Strresult As Boolean
        Dim result As Boolean
        Strresult = ValidateUpdate()
        result = Strresult
        If Strresult = True Then
            result = MPrinting.UpdateAdvert(Me, GCommit)
        End If
        Update = result
    End Function
	
    ''' <summary>
    ''' ValidateAddNewPeriod always returns True. StartDate and Message are not checked here and go
    ''' to MPrinting as given.
    ''' </summary>
    Public Function AddNewPeriod(ByRef StartDate As GBDate, ByRef Message As GBString, ByRef GCommit As Boolean) As Boolean
        Dim Strresult As Boolean
        Dim result As Boolean
        Strresult = ValidateAddNewPeriod()
        result = Strresult
        If Strresult = True Then
            result = MPrinting.AddNewAdvertPeriod(Me, StartDate, Message, GCommit)
        End If
        AddNewPeriod = result
    End Function
	
    ''' <summary>
    ''' No validation step, so all periods of this advert are handed to MPrinting for deletion
    ''' directly.
    ''' </summary>
    Public Function DeleteAllPeriod(ByRef GCommit As Boolean) As Boolean
        DeleteAllPeriod = MPrinting.DeleteAllAdvertPeriod(Me, GCommit)
    End Function
	
    Public Property ExternalRef() As GBString
        Set(ByVal Value As GBString)
            mvarExternalRef = Value
        End Set
        'UPGRADE_NOTE: READ has been upgraded to support the Property Get code. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Get
            ExternalRef = mvarExternalRef
        End Get
    End Property
	
    Public Property Status() As Byte
        'UPGRADE_NOTE: READ has been upgraded to support the Property Get code. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Get
            Status = mvarStatus
        End Get
        Set(ByVal Value As Byte)
            mvarStatus = Value
        End Set
    End Property
	
    Public Property Label() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            mvarLabel = Value
        End Set
        'UPGRADE_NOTE: READ has been upgraded to support the Property Get code. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Get
            Label = mvarLabel
        End Get
    End Property
	
    Public Property Code() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            mvarCode = Value
        End Set
        'UPGRADE_NOTE: READ has been upgraded to support the Property Get code. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Get
            Code = mvarCode
        End Get
    End Property
	
    Public Property CompanyCode() As GBasic.GBString
        'UPGRADE_NOTE: READ has been upgraded to support the Property Get code. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property
	
    ''' <summary>
    ''' Implicit values 0, 1 and 2 are the error numbers reported within group 16. Reordering the
    ''' members changes the numbers shown to users.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCompanyCode
        EMandatoryCode
        EMandatoryLabel
    End Enum

    ''' <summary>
    ''' Checks run in a fixed order: company code, then code, then label. Once one fails the later
    ''' ones report nothing, so only the first missing field is raised per call.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim result As Boolean
        result = True
        If mvarCompanyCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 16, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GTax", "Mandatory")
            'mandatory company code
            result = False
        End If
        ' And does not short-circuit, so the comparison still runs. Only the error report is
        ' skipped after an earlier failure.
        If result And mvarCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 16, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GTax", "Mandatory")
            'mandatory code
            result = False
        End If
        If result And mvarLabel.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 16, Error_Renamed.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.ELError, "GTax", "Mandatory")
            'mandatory label
            result = False
        End If
        Mandatory = result
    End Function
	
    Private Function ValidateDelete() As Boolean
        ValidateDelete = True
    End Function
	
    Private Function ValidateUpdate() As Boolean
        ValidateUpdate = Mandatory
    End Function
	
    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = Mandatory
    End Function
	
    Private Function ValidateAddNewPeriod() As Boolean
        ValidateAddNewPeriod = True
    End Function
	
    ''' <summary>
    ''' Writes through .Value, so it must run after New has created the GBString fields. ExternalRef
    ''' is created in New but not set here.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarCode.Value = ""
        mvarLabel.Value = ""
        mvarStatus = 1
    End Sub
	
    ''' <summary>
    ''' The GBString fields must exist before Class_Initialize_Renamed runs, or its .Value
    ''' assignments would hit Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mvarCompanyCode = New GBasic.GBString
        mvarCode = New GBasic.GBString
        mvarLabel = New GBasic.GBString
        mvarExternalRef = New GBasic.GBString
        Class_Initialize_Renamed()
    End Sub

    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GGenericCollection(Of GAdvert)
        Return GGlobal.MPrinting.FindAdvertByExternalRef(ExternalRef)
    End Function
End Class
