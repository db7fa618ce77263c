' Holds one background record (company, printer type, code, label and dates) and sends AddNew,
' Update and Delete through validation before passing the object and GCommit to MPrinting. AddNew
' and Update first run Mandatory, which reports at most one missing field through
' GGlobal.GDI.Error and stops the MPrinting call. Delete is never stopped. PrepareToEdit turns the
' record into a GDevice.GRBackground that carries only its code and appends it to a request. The
' constructor must create the field objects before their values are set.
Option Strict Off
Option Explicit On
Public Class GBackground
    Public CompanyCode As GBasic.GBString
    Public PrinterType_Code As GDevice.GDeclaration.EPrinterType
    Public Code As GBasic.GBString
    Public Label As GBasic.GBString
    Public InsertDate As GBasic.GBDate
    Public UpdateDate As GBasic.GBDate

    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim StrResult As Boolean, result As Boolean
        StrResult = ValidateAddNew()
        result = StrResult
        ' A False from validation is returned unchanged. Only after a True does
        ' MPrinting.AddNewBackground decide the result.
        If StrResult = True Then
            result = MPrinting.AddNewBackground(Me, GCommit)
        End If
        AddNew = result
    End Function

    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Dim StrResult As Boolean, result As Boolean
        StrResult = ValidateUpdate()
        result = StrResult
        If StrResult = True Then
            result = MPrinting.UpdateBackground(Me, GCommit)
        End If
        Update = result
    End Function

    Private Function ValidateUpdate() As Boolean
        ValidateUpdate = Mandatory()
    End Function

    Private Function ValidateDelete() As Boolean
        ' Delete has no preconditions, so Delete always reaches MPrinting.DeleteBackground.
        ValidateDelete = True
    End Function

    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = Mandatory()
    End Function


    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim StrResult As Boolean, result As Boolean
        StrResult = ValidateDelete()
        result = StrResult
        If StrResult = True Then
            result = MPrinting.DeleteBackground(Me, GCommit)
        End If
        Delete = result
    End Function
    Private Enum Error_Renamed
        EMandatoryCompanyCode
        EMandatoryPrinterType_Code
        EMandatoryCode
        EMandatoryLabel
    End Enum
    ''' <summary>
    ''' The checks run in the order company code, code, label. Each later check also requires
    ''' StrResult to still be True, so only the first empty field is reported. PrinterType_Code is
    ''' not checked, so EPTNone passes.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim StrResult As Boolean
        StrResult = True
        If CompanyCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 22, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GBackground", "Mandatory")
            'mandatory company code
            StrResult = False
        End If
      
        If StrResult = True And Code.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 22, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GBackground", "Mandatory")
            'mandatory code
            StrResult = False
        End If
        If StrResult = True And Label.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 22, Error_Renamed.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.ELError, "GBackground", "Mandatory")
            'mandatory label
            StrResult = False
        End If
        Mandatory = StrResult
    End Function

    ''' <summary>
    ''' Only Code.Value goes into the request; label, printer type and dates are left out. The
    ''' result is always True.
    ''' </summary>
    Public Function PrepareToEdit(ByRef r As GDevice.GRequest, Optional ByRef test As Boolean = False) As Boolean

        Dim RBackground As GDevice.GRBackground

        RBackground = New GDevice.GRBackground

        'Code background
        RBackground.BackgroundCode = Code.Value

        r.RBackGrounds.Add(RBackground)

        PrepareToEdit = True

    End Function


    Private Sub Class_Initialize_Renamed()
        CompanyCode.Value = ""
        'UPGRADE_WARNING: Couldn't resolve default property of object PrinterType_Code. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        PrinterType_Code = GDevice.GDeclaration.EPrinterType.EPTNone
        'UPGRADE_WARNING: Couldn't resolve default property of object Code. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Code.Value = ""
        'UPGRADE_WARNING: Couldn't resolve default property of object Label. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Label.Value = ""
        ' Both dates start at construction time, and nothing in this class refreshes UpdateDate
        ' before Update.
        InsertDate.Value = Now
        UpdateDate.Value = Now
    End Sub
    ''' <summary>
    ''' The GBString and GBDate objects must exist before Class_Initialize_Renamed writes their
    ''' Value properties. Calling it first would dereference Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        CompanyCode = New GBasic.GBString
        Code = New GBasic.GBString
        Label = New GBasic.GBString
        InsertDate = New GBasic.GBDate
        UpdateDate = New GBasic.GBDate
        Class_Initialize_Renamed()
    End Sub

End Class
