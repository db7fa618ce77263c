' Describes one positioned text field of a printing format, with geometry, alignment, colours,
' font and the source of its content, and saves it through GGlobal.MPrinting after validation.
' PrepareToEdit turns the field into GDevice.GRField entries on a request. It expands
' ^{code,format} macros embedded in Info by temporarily rewriting InfoCode, DisplayFormat and Info
' and calling MakeTextField for each macro, then restores them. MakeMacro and MakeFixedText
' produce text in the syntax this parser reads. The month helpers shorten French month names in a
' GBString in place.
Imports System.Drawing

Imports GBasic.GDeclaration
Imports GDevice.GDeclaration

Partial Public Class GTextField
    Private Const MyDomain = GDeclaration.EGDDomain.EGDDGTextField
    Public CompanyCode As New GBasic.GBString
    Public InternalRef As Double
    Public Label As New GBasic.GBString
    Public XPos As Double
    Public YPos As Double
    Public XDim As Double
    Public YDim As Double
    Public FrameWidth As Double
    Public FrameHeight As Double
    Public Alignment As StringAlignment
    Public LineAlignment As StringAlignment
    Public Info As New GBasic.GBString
    Public InfoType As ETextFieldInfoType
    Public InfoCode As EInfoCode
    Public FirstChar As Short
    Public NumberOfChar As Short
    Public DisplayFormat As EFieldDisplayFormat
    Public BackColor As Integer
    Public TextColor As Integer
    Public WritingDirection As EFieldWritingDirection
    Public Style As Short
    Public Font As New GBasic.GBString
    Public ULCase As EFieldULCase
    Public AutoIncr As Short

    Public Editable As New GBasic.GBBoolean
    Public PrintingFormat_Code As New GBasic.GBString
    Public MoreInfo_CompanyCode As New GBasic.GBString
    Public MoreInfo_Code As New GBasic.GBString

    Public Advert_CompanyCode As New GBasic.GBString
    Public Advert_Code As New GBasic.GBString

    Public Ticket_CompanyCode As New GBasic.GBString
    Public Ticket_Code As New GBasic.GBString
    Public Ticket_MinUnit As New GBasic.GBInteger
    Public TicketInfoType As ETicketInfoType

    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim GReturnValue As Boolean

        GReturnValue = ValidateAddNew()
        If GReturnValue Then
            GReturnValue = GGlobal.MPrinting.AddNewTextField(Me, GCommit)
        End If
        AddNew = GReturnValue
    End Function
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim GReturnValue As Boolean

        GReturnValue = ValidateDelete()
        If GReturnValue Then
            GReturnValue = GGlobal.MPrinting.DeleteTextField(Me, GCommit)
        End If
        Delete = GReturnValue
    End Function

    Private Enum EError
        EMandatoryCompanyCode
        EMandatoryInternalRef
        EMandatoryLabel
        EMandatoryPrintingFormat_Code
        EPrepareToEdit
    End Enum

    ''' <summary>
    ''' Checks company code, then label, then printing format code, stopping at the first empty one
    ''' so a single error is raised per call.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim GReturnValue As Boolean

        GReturnValue = True

        If CompanyCode.Value = "" Then
            ' Le champ "Bureau" doit être renseigné.
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 23, EError.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.Critical, "GTextField", "Mandatory")
            GReturnValue = False
        End If

        If GReturnValue And Label.Value = "" Then
            'Champs obligatoire saisie
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 23, EError.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.Critical, "GTextField", "Mandatory")
            GReturnValue = False
        End If

        If GReturnValue And PrintingFormat_Code.Value = "" Then
            'Champ obligatoire saisie
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 23, EError.EMandatoryPrintingFormat_Code, GBasic.GDeclaration.EErrorLevel.Critical, "GTextField", "Mandatory")
            GReturnValue = False
        End If

        Mandatory = GReturnValue
    End Function

    Public Shared Function MakeMacro(ByVal infoCode As GDeclaration.EInfoCode, ByVal displayFormat As GDeclaration.EFieldDisplayFormat) As String
        ' Builds the marker that PrepareToEdit expands, with enum values written as integers; for
        ' example, info code 5 with format 2 gives ^{5,2}.
        Return "^{" & CInt(infoCode).ToString() & "," & CInt(displayFormat).ToString() & "}"
    End Function

    Public Shared Function MakeFixedText(ByVal text As String) As String
        ' Doubles each caret so PrepareToEdit prints it literally; for example, a^b becomes a^^b.
        Return text.Replace("^", "^^")
    End Function

    ''' <summary>
    ''' Macro expansion runs only when not testing, runMacro is set, Info is non-empty, InfoCode is
    ''' EICNone and Info holds a caret. Otherwise the single field from MakeTextField is added as it
    ''' is, or nothing is added if it returns Nothing.
    ''' </summary>
    Public Sub PrepareToEdit(ByVal r As GDevice.GRequest, ByVal test As Boolean, ByVal runMacro As Boolean)
        Dim withMacros As Boolean = False

        If Not test Then
            If runMacro AndAlso Not String.IsNullOrEmpty(Me.Info.Value) Then
                If Me.InfoCode = GDeclaration.EInfoCode.EICNone AndAlso Me.Info.Value.IndexOf("^"c) >= 0 Then withMacros = True
            End If
        End If

        If Not withMacros Then
            Dim txt As GDevice.GRField = Me.MakeTextField(r, test)

            If txt Is Nothing Then Return

            r.RFields.Add(txt)

            Return
        End If

        ' Avec macros
        Dim macros As String = Me.Info.Value
        ' DisplayFormat, InfoCode and Info are overwritten for each macro below and restored after
        ' the loop, so callers see the field unchanged.
        Dim savedDisplayFormat As EFieldDisplayFormat = Me.DisplayFormat

        Dim isNumericText As Boolean = False
        Dim numericTextFormat As Integer

        ' The field built from the raw settings is the one added to the request; its Info is
        ' cleared and rebuilt from the pieces below.
        Dim txtfld As GDevice.GRField = Me.MakeTextField(r, test)
        If txtfld Is Nothing Then Return

        ' If the base field or any expanded macro is numeric text, the final field becomes numeric
        ' text with the last such format seen.
        If txtfld.FieldType = EFieldType.EFTNumText Then
            isNumericText = True
            numericTextFormat = txtfld.Format
        End If
        r.RFields.Add(txtfld)
        txtfld.Info = ""

        Dim pos As Integer = 0
        ' Trace for A^^B^{3}C: A is copied, ^^ yields ^, B is copied, ^{3} expands code 3 with
        ' format EFDFNone, then C is copied. The result is A^B, then the macro text, then C.
        Do
            Dim handled As Boolean
            Dim code As Integer
            Dim displayFormat As EFieldDisplayFormat
            Dim macro As GDevice.GRField

            Dim p As Integer = macros.IndexOf("^"c, pos)
            If p < 0 Then
                txtfld.Info &= macros.Substring(pos)
                Exit Do
            End If

            If p > pos Then txtfld.Info &= macros.Substring(pos, p - pos)

            pos = p + 1
            ' A caret as the last character is kept literally.
            If pos >= macros.Length Then
                txtfld.Info &= "^"
                Exit Do
            End If

            Dim c As Char = macros(pos)

            handled = False

            If c = "^"c Then
                ' double circonflexe
                handled = True
                txtfld.Info &= "^"
                pos += 1
            ElseIf c = "{"c Then
                Dim q As Integer = macros.IndexOf("}"c, pos)
                ' With no closing brace the caret stays unhandled and a literal ^ is written; the
                ' brace and the rest are then copied as ordinary text on the next pass.
                If q >= 0 AndAlso q <> pos Then
                    ' Macro trouvée
                    Dim s As String = macros.Substring(pos + 1, q - pos - 1)
                    Dim words As String() = s.Split(","c)
                    ' Accepts ^{code} or ^{code,format}. Three or more parts, or a part that is
                    ' not an integer, leave the macro unhandled, so it is output literally; for
                    ' example, ^{x,1} stays ^{x,1}.
                    If words.Length <= 2 Then

                        If Not Integer.TryParse(words(0), code) Then GoTo noCode

                        displayFormat = EFieldDisplayFormat.EFDFNone
                        If words.Length = 2 Then
                            If Not Integer.TryParse(words(1), displayFormat) Then GoTo noCode
                        End If

                        handled = True
                        pos = q + 1

                        ' Clearing Info and setting InfoCode makes MakeTextField build the macro's
                        ' value alone; test is passed as False whatever the caller's flag.
                        Me.Info.Value = ""
                        Me.InfoCode = CType(code, EInfoCode)
                        Me.DisplayFormat = displayFormat

                        macro = Me.MakeTextField(r, False)

                        If macro.FieldType = EFieldType.EFTNumText Then
                            isNumericText = True
                            numericTextFormat = macro.Format
                        End If

                        txtfld.Info &= macro.Info
                    End If
                End If
            End If

noCode:
            If Not handled Then
                ' Pas une macro
                txtfld.Info &= "^"
            End If
        Loop While pos < macros.Length

        If isNumericText Then
            txtfld.FieldType = EFieldType.EFTNumText
            txtfld.Format = numericTextFormat
        End If
        ' Restores the original settings so the object can be saved or prepared again unchanged.
        Me.Info.Value = macros
        Me.InfoCode = EInfoCode.EICNone
        Me.DisplayFormat = savedDisplayFormat
    End Sub

    Private Function GetUnitPriceTaxAmount() As Double
        Dim taxRate As Double = GGlobal.GDI.TaxRate / 100.0

        ' Extracts the tax contained in a tax-inclusive price as price × r / (1 + r), with TaxRate
        ' read as a percentage. For example, UnitPrice 12 at 20 gives 12 × 0.2 / 1.2 = 2, which is
        ' then rounded to the main currency's precision.
        Return GGlobal.GDI.MainCurrency.RoundCurrencyPrecision(GGlobal.GDI.UnitPrice * taxRate / (1 + taxRate))
    End Function

    ''' <summary>
    ''' Replaces the first case-insensitive match of OnFour with Replace_Renamed and drops the rest
    ''' of that word up to the next space. For example, in xx JANVIER yy, JANV is found at 4 and the
    ''' word runs to the space, giving xx Jan yy.
    ''' </summary>
    Private Sub MonthOnThree(ByRef Info As GBasic.GBString, ByRef OnFour As String, ByRef Replace_Renamed As String)
        Dim EndMonth As Short
        Dim Position As Short
        Dim RemainFromMonth As String

        'Remplace le mois sur 4 digits par Jan ou autres
        Position = InStr(1, Info.Value, OnFour, CompareMethod.Text)
        If Position <> 0 Then
            If Len(Info.Value) >= 4 Then
                RemainFromMonth = Mid(Info.Value, Position)
                ' EndMonth is counted from the match, so Mid(RemainFromMonth, EndMonth) restarts
                ' at the space; with no space after the match, the rest of the string is dropped.
                EndMonth = InStr(1, RemainFromMonth, " ", CompareMethod.Text)

                Info.Value = Left(Info.Value, Position - 1) & Replace_Renamed
                ' ajouter le reste du mois
                If EndMonth <> 0 Then Info.Value = Info.Value & Mid(RemainFromMonth, EndMonth)
            Else
                Info.Value = Replace_Renamed
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies each abbreviation in turn; month names not listed here pass through unchanged, and
    ''' only the first occurrence of each is shortened.
    ''' </summary>
    Private Sub MonthOnFour(ByRef Info As GBasic.GBString)
        ' JANV.
        MonthOnThree(Info, "JANV", "Jan")
        MonthOnThree(Info, "FéVR", "Fév")
        MonthOnThree(Info, "MARS", "Mar")
        MonthOnThree(Info, "JUIN", "Jun")
        MonthOnThree(Info, "JUIL", "Jul")
        MonthOnThree(Info, "AOûT", "Aoû")
        MonthOnThree(Info, "SEPT", "Sep")
    End Sub
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Dim GReturnValue As Boolean

        GReturnValue = ValidateUpdate()
        If GReturnValue Then
            GReturnValue = GGlobal.MPrinting.UpdateTextField(Me, GCommit)
        End If
        Update = GReturnValue
    End Function

    Private Function ValidateAddNew() As Boolean
        ' A new InternalRef is assigned on every add attempt, before validation, so a rejected add
        ' still replaces the value.
        InternalRef = GBasicGBGlobal_definst.GB.InternalRef()

        ValidateAddNew = Mandatory()
    End Function

    Private Function ValidateDelete() As Boolean
        ValidateDelete = True
    End Function

    Private Function ValidateUpdate() As Boolean
        ValidateUpdate = Mandatory()
    End Function

    ''' <summary>
    ''' Sets defaults before any use; FrameWidth, FrameHeight and the Advert fields keep their
    ''' declared initial values.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        CompanyCode.Value = ""
        InternalRef = 0
        Label.Value = ""
        XPos = 0
        YPos = 0
        XDim = 0
        YDim = 0
        Alignment = StringAlignment.Near
        LineAlignment = StringAlignment.Near
        Info.Value = ""
        InfoType = ETextFieldInfoType.ETFITNone
        InfoCode = EInfoCode.EICNone
        FirstChar = 1
        NumberOfChar = 0
        DisplayFormat = EFieldDisplayFormat.EFDFNone
        BackColor = 0
        TextColor = 0
        WritingDirection = EFieldWritingDirection.EFWDParallel
        Style = 0
        Font.Value = ""
        ULCase = EFieldULCase.EFULCLower
        AutoIncr = 0
        PrintingFormat_Code.Value = ""
        Editable.Value = False
        MoreInfo_Code.Value = ""
        MoreInfo_CompanyCode.Value = ""
        Ticket_CompanyCode.Value = ""
        Ticket_Code.Value = ""
        Ticket_MinUnit.Value = 0
        TicketInfoType = ETicketInfoType.ETITNone
    End Sub
    Public Sub New()
        MyBase.New()

        Class_Initialize_Renamed()
    End Sub
End Class
