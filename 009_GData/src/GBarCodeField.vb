' Describes one barcode field of a printing format: its position, size, style, direction, format
' and content. AddNew, Update and Delete validate first and then pass the object and GCommit to
' MPrinting. AddNew first reassigns InternalRef. AddNew and Update require a company code, a label
' and a printing format code. PrepareToEdit works out the field's content from InfoCode, using the
' ticket, card number and cash desk held in GDI, and appends one GDevice.GRField to the request.
Option Strict Off
Option Explicit On


Public Class GBarCodeField
    Public CompanyCode As GBasic.GBString
    Public InternalRef As Double
    Public Label As GBasic.GBString
    Public XPos As Short
    Public YPos As Short
    Public XDim As Short
    Public YDim As Short
    Public Info As GBasic.GBString
    Public InfoCode As GBasic.GBString
    ''' <summary>
    ''' Style, WritingDirection and Format are copied as they are into the GRField. PrepareToEdit
    ''' may first replace Format for ticket and card barcodes.
    ''' </summary>
    Public Style As GDevice.GDeclaration.EBarCodeStyle
    Public WritingDirection As GDevice.GDeclaration.EFieldWritingDirection
    Public Format As GDevice.GDeclaration.EBarCodeFormat
    Public PrintingFormat_Code As GBasic.GBString

    Private Enum Error_Renamed
        EMandatoryCompanyCode
        EMandatoryLabel
        EMandatoryPrintingFormat_Code
    End Enum
    ''' <summary>
    ''' The checks run in the order company code, label, printing format code. Later checks also
    ''' require result to still be True, so one call reports only the first missing value, with
    ''' error number 24 and the matching enum member.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim result As Boolean
        result = True
        If CompanyCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 24, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GBarCodeField", "Mandatory")
            'mandatory company code
            result = False
        End If

        If result = True And Label.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 24, Error_Renamed.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.ELError, "GBarCodeField", "Mandatory")
            'mandatory label
            result = False
        End If

        If result = True And PrintingFormat_Code.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 24, Error_Renamed.EMandatoryPrintingFormat_Code, GBasic.GDeclaration.EErrorLevel.ELError, "GBarCodeField", "Mandatory")
            'mandatory printing format code
            result = False
        End If
        Mandatory = result
    End Function

    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim Strresult As Boolean
        Dim result As Boolean
        Strresult = ValidateAddNew()
        result = Strresult
        If Strresult Then
            result = MPrinting.AddNewBarCodeField(Me, GCommit)
        End If
        AddNew = result
    End Function


    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Dim strresult As Boolean, result As Boolean
        strresult = ValidateUpdate()
        result = strresult
        If strresult = True Then
            result = MPrinting.UpdateBarCodeField(Me, GCommit)
        End If
        Update = result
    End Function

    Private Function ValidateUpdate() As Boolean
        ValidateUpdate = Mandatory()
    End Function

    Private Function ValidateDelete() As Boolean
        ' There are no delete rules, so Delete always calls MPrinting.DeleteBarCodeField.
        ValidateDelete = True
    End Function

    ''' <summary>
    ''' InternalRef is reassigned on every AddNew attempt before Mandatory runs, so it changes even
    ''' when validation then fails.
    ''' </summary>
    Private Function ValidateAddNew() As Boolean
        'UPGRADE_WARNING: Couldn't resolve default property of object GB.InternalRef(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        InternalRef = GBasicGBGlobal_definst.GB.InternalRef()
        ValidateAddNew = Mandatory()
    End Function
    Public Function Delete(ByRef GCommit As Boolean) As Boolean

        Dim strresult As Boolean
        Dim result As Boolean

        strresult = ValidateDelete()
        result = strresult
        If strresult = True Then
            result = MPrinting.DeleteBarCodeField(Me, GCommit)
        End If
        Delete = result
    End Function

    ''' <summary>
    ''' When test is True the InfoCode lookup is skipped, so the field goes out with the stored Info
    ''' and Format and the plain barcode type. The result is always True.
    ''' </summary>
    Public Function PrepareToEdit(ByRef r As GDevice.GRequest, Optional ByRef test As Boolean = False) As Boolean

        Dim RField As GDevice.GRField
        Dim strbasic As String
 
        RField = New GDevice.GRField

        strbasic = ""
        ' The plain barcode type is the default; only the serial number case changes it.
        FType = GDevice.GDeclaration.EFieldType.EFTBarCode
 
        'UPGRADE_WARNING: Couldn't resolve default property of object InfoCode. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        If Not test Then
        
        ' An InfoCode of "0" keeps the stored Info. Any other value, including the initial empty
        ' string, first clears Info, so a code that matches no case below prints an empty barcode.
        If InfoCode.Value <> CStr(0) Then
            Info.Value = ""
            Select Case InfoCode.Value
                Case CStr(GDevice.GDeclaration.EBarCodeInfoCode.EBCIC_Ticket_Code)
                 
                  ' Resume Next covers both the late-bound creation and GetCardComponent. If
                  ' either one fails, TempoComponent stays Nothing and the branch below is
                  ' skipped, leaving Info empty and Format unchanged. GoTo 0 then turns normal
                  ' error handling back on, so failures in Init, IsTempo or CodeBarCode propagate.
                  On Error Resume Next
                     Dim TempoClass As Object = GGData.CreateInstanceObject("GTEMPO", "GTempoClassGlobal")
                     Dim TempoComponent As Object = TempoClass.GetCardComponent
                    On Error GoTo 0

                    If TempoComponent IsNot Nothing Then
                TempoComponent.Init()

                ' The barcode is built only when IsTempo accepts the ticket code and minimum unit;
                ' otherwise Info stays empty.
                If TempoComponent.IsTempo(GDI.TicketToEdit.Code.Value, _
                                          GDI.TicketToEdit.MinUnit) Then
                    TempoComponent.CodeBarCode(GDI.StartValidityDateToEdit, _
                                               GDI.TicketToEdit.Code, _
                                               GDI.TicketToEdit.MinUnit, _
                                               GDI.CashDeskToEdit, _
                                               strbasic)
                    ' strbasic starts empty, so Info gets whatever CodeBarCode leaves in it.
                    Info.Value = strbasic
                    'this is a tempo ...
                    Format = GDevice.GDeclaration.EBarCodeFormat.EBCF_NUM_15_MULTIREC
 
                End If
                End If
                Case CStr(GDevice.GDeclaration.EBarCodeInfoCode.EBCIC_Card_Number_Barcode)
                     
                    ' Card numbers replace the stored Format with EBCF_NUM_11_MULTIREC.
                    Info.Value = GDI.CardNumberToEdit.Value
                    Format = GDevice.GDeclaration.EBarCodeFormat.EBCF_NUM_11_MULTIREC
                     
                Case CStr(GDevice.GDeclaration.EBarCodeInfoCode.EBCIC_SerialNumberVariable)
                    ' The serial number case changes only the field type; Info stays empty.
                    FType = GDevice.GDeclaration.EFieldType.EFTBarCodeSerialNumber
            End Select
        End If
        
        End If
        ' Layout values are copied as stored; only FieldType, Info and Format depend on the branch
        ' above.
        RField.FieldType = FType
        RField.XPos = XPos
        RField.YPos = YPos
        RField.XDim = XDim
        RField.YDim = YDim
        RField.Info = Info.Value
        RField.WritingDirection = WritingDirection
        RField.Style = Style
        RField.Format = Format
        r.RFields.Add(RField)


        PrepareToEdit = True

    End Function

    Private Sub Class_Initialize_Renamed()
        CompanyCode.Value = ""
        InternalRef = 0
        Label.Value = ""
        XPos = 0
        YPos = 0
        XDim = 0
        YDim = 0
        Info.Value = ""
        'UPGRADE_WARNING: Couldn't resolve default property of object InfoCode. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        InfoCode.Value = ""
        Style = GDevice.GDeclaration.EBarCodeStyle.EBS_FRESCO_CLASSIC
        WritingDirection = GDevice.GDeclaration.EFieldWritingDirection.EFWD_DIRECTION_IN_LINE
        Format = GDevice.GDeclaration.EBarCodeFormat.EBCF_NUM_9
        PrintingFormat_Code.Value = ""
    End Sub
    ''' <summary>
    ''' Each GBString must exist before Class_Initialize_Renamed writes its Value. InternalRef and
    ''' the enum fields are value types and need no construction.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        CompanyCode = New GBasic.GBString
        Label = New GBasic.GBString
        Info = New GBasic.GBString
        InfoCode = New GBasic.GBString
        PrintingFormat_Code = New GBasic.GBString
        Class_Initialize_Renamed()
    End Sub

 
End Class
