' Represents a picture loaded for a printer type, identified by company and code, with insert and
' update timestamps, and stores it through MPrinting. AddNew and Update need company code, code
' and label to be non-empty before calling MPrinting, while Delete runs no check because
' ValidateDelete returns True. Failures are reported through GDI.Error.Init instead of exceptions.
Option Strict Off
Option Explicit On

<System.Runtime.InteropServices.ProgId("GPictureLoaded_NET.GPictureLoaded")> Public Class GPictureLoaded

    Public CompanyCode As New GBasic.GBString
    Public PrinterType_Code As GDevice.GDeclaration.EPrinterType
    Public Code As New GBasic.GBString
    Public Label As New GBasic.GBString
    Public InsertDate As New GBasic.GBDate
    Public UpdateDate As New GBasic.GBDate

    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGPictureLoaded


    Private Enum EError
        EMandatoryCompanyCode = 0
        EMandatoryPrinterType_Code = 1
        EMandatoryCode = 2
        EMandatoryLabel = 3
    End Enum

    ''' <summary>
    ''' Returns False without calling MPrinting when a mandatory field is empty; otherwise the
    ''' result is what MPrinting.AddNewPictureLoaded reports.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        AddNew = ValidateAddNew()
        If AddNew Then
            AddNew = MPrinting.AddNewPictureLoaded(Me, GCommit)
        End If
    End Function


    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Update = ValidateUpdate()
        If Update Then
            Update = MPrinting.UpdatePictureLoaded(Me, GCommit)
        End If

    End Function


    Private Function ValidateUpdate() As Boolean
        ValidateUpdate = Mandatory()
    End Function

    Private Function ValidateDelete() As Boolean
        ValidateDelete = True
    End Function

    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = Mandatory()
    End Function

    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Delete = ValidateDelete
        If Delete Then
            Delete = MPrinting.DeletePictureLoaded(Me, GCommit)
        End If
    End Function

    ''' <summary>
    ''' Checks company code, code and label in that order and stops at the first empty one;
    ''' PrinterType_Code is not checked here.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Mandatory = True
        If CompanyCode.Value = "" Then
            GDI.Error.Init(MMessage, 46, EError.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, _
            "GPictureLoaded", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If
        If Mandatory Then
            If Code.Value = "" Then
                GDI.Error.Init(MMessage, 46, EError.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, _
                "GPictureLoaded", "Mandatory", "", "", 0, "")
                Mandatory = False
            End If
        End If
        If Mandatory Then
            If Label.Value = "" Then
                GDI.Error.Init(MMessage, 46, EError.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.ELError, _
                "GPictureLoaded", "Mandatory", "", "", 0, "")
                Mandatory = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Both dates are stamped with the current time when the object is built, and PrinterType_Code
    ''' starts as EPFailure until a caller sets it.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        CompanyCode.Value = ""
        PrinterType_Code = GDevice.GDeclaration.EPrinterType.EPFailure
        Code.Value = ""
        Label.Value = ""
        InsertDate.Value = Now
        UpdateDate.Value = Now
    End Sub

    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

End Class
