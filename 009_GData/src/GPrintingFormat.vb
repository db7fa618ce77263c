' Holds one printing format record as public fields: size, printer type, associated support, OPOS
' usage and external reference. Saving the record and walking its backgrounds, text, barcode and
' picture fields are delegated to MPrinting, which fills the element objects passed by reference.
' PrepareToEdit copies the format's dimensions and each element into a GDevice.GRequest,
' optionally adding a SPECIMEN text, and returns the request's AddNew result. The shared
' MakeItemList builds padded, column-aligned list entries from a caller-supplied query.
Option Strict Off
Option Explicit On

Imports GBasic.GDeclaration
Imports GBasic.GGlobalError
Imports GBasic.GGlobal

Public Class GPrintingFormat

    Public CompanyCode As New GBasic.GBString
    Public Code As New GBasic.GBString
    Public Label As New GBasic.GBString
    ''' <summary>
    ''' Copied unchanged into the request's PrintingFormatXDim and PrintingFormatYDim by
    ''' PrepareOnly; both are 0 after construction.
    ''' </summary>
    Public XDim As Short
    Public YDim As Short
    Public InsertDate As New GBasic.GBDate
    Public UpdateDate As New GBasic.GBDate
    Public PrinterType_Code As GDevice.GDeclaration.EPrinterType
    Public Support_CompanyCode As New GBasic.GBString
    Public Support_Code As New GBasic.GBString
    Public OPOSUsage As EOPOSUsage
    Public ExternalRef As New GBasic.GBString

#Region "Delegates to MPrinting"

    ''' <summary>
    ''' Each member passes Me to the matching MPrinting routine and returns its Boolean. The
    ''' FindFirst/FindNext pairs work as cursors: call FindFirstX with an object to fill, then
    ''' FindNextX with the same object while the result is True.
    ''' </summary>
    Public Function CountAllBackground(ByRef Nbr As Integer) As Boolean
        CountAllBackground = MPrinting.CountAllBackground(Me, Nbr)
    End Function
    Public Function CountAllTextField(ByRef Nbr As Integer) As Boolean
        CountAllTextField = MPrinting.CountAllTextField(Me, Nbr)
    End Function
    Public Function CountAllBarCodeField(ByRef Nbr As Integer) As Boolean
        CountAllBarCodeField = MPrinting.CountAllBarCodeField(Me, Nbr)
    End Function

    ''' <summary>
    ''' Each Delete* here removes all elements of one kind for this format, leaving the format
    ''' record itself in place.
    ''' </summary>
    Public Function DeleteAllBackground(ByRef GCommit As Boolean) As Boolean
        DeleteAllBackground = MPrinting.DeleteAllPrintingFormatBackground(Me, GCommit)
    End Function
    Public Function DeleteAllTextField(ByRef GCommit As Boolean) As Boolean
        DeleteAllTextField = MPrinting.DeleteAllTextField(Me, GCommit)
    End Function
    Public Function DeleteAllBarCodeField(ByRef GCommit As Boolean) As Boolean
        DeleteAllBarCodeField = MPrinting.DeleteAllBarCodeField(Me, GCommit)
    End Function
    Public Function DeleteAllPictureField(ByRef GCommit As Boolean) As Boolean
        DeleteAllPictureField = MPrinting.DeleteAllPictureField(Me, GCommit)
    End Function

    Public Function AddNewBackground(ByRef Background As GBackground, ByRef GCommit As Boolean) As Boolean
        AddNewBackground = MPrinting.AddNewPrintingFormatBackground(Me, Background, GCommit)
    End Function

    Public Function FindFirstBackground(ByRef Background As GBackground) As Boolean
        FindFirstBackground = MPrinting.FindFirstBackground(Me, Background)
    End Function
    Public Function FindFirstTextField(ByRef TextField As GTextField) As Boolean
        FindFirstTextField = MPrinting.FindFirstTextField(Me, TextField)
    End Function
    Public Function FindFirstBarCodeField(ByRef BarCodeField As GBarCodeField) As Boolean
        FindFirstBarCodeField = MPrinting.FindFirstBarCodeField(Me, BarCodeField)
    End Function
    Public Function FindFirstPictureField(ByRef PictureField As GPictureField) As Boolean
        FindFirstPictureField = MPrinting.FindFirstPictureField(Me, PictureField)
    End Function

    Public Function FindNextBackground(ByRef Background As GBackground) As Boolean
        FindNextBackground = MPrinting.FindNextBackground(Me, Background)
    End Function
    Public Function FindNextPictureField(ByRef PictureField As GPictureField) As Boolean
        FindNextPictureField = MPrinting.FindNextPictureField(Me, PictureField)
    End Function
    Public Function FindNextTextField(ByRef TextField As GTextField) As Boolean
        FindNextTextField = MPrinting.FindNextTextField(Me, TextField)
    End Function
    Public Function FindNextBarCodeField(ByRef BarCodeField As GBarCodeField) As Boolean
        FindNextBarCodeField = MPrinting.FindNextBarCodeField(Me, BarCodeField)
    End Function

#End Region


    ''' <summary>
    ''' Both timestamps are set to Now before MPrinting inserts the record, overwriting whatever
    ''' InsertDate held.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        InsertDate.Value = Now
        UpdateDate.Value = Now
        AddNew = MPrinting.AddNewPrintingFormat(Me, GCommit)
    End Function
    ''' <summary>
    ''' Only UpdateDate is refreshed, so InsertDate keeps its loaded value.
    ''' </summary>
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        UpdateDate.Value = Now
        Update = MPrinting.UpdatePrintingFormat(Me, GCommit)
    End Function

    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Delete = MPrinting.DeletePrintingFormat(Me, GCommit)
    End Function


    ''' <summary>
    ''' Returns the printing formats whose external reference matches, as a collection built by
    ''' MPrinting.
    ''' </summary>
    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GPrintingFormat)
        Return MPrinting.FindPrintingFormatByExternalRef(ExternalRef)
    End Function

    ''' <summary>
    ''' Fills the request with the whole format, then returns r.AddNew; test makes PrepareOnly add
    ''' the SPECIMEN text and mark the request as a specimen.
    ''' </summary>
    Public Function PrepareToEdit(ByRef r As GDevice.GRequest, Optional ByRef test As Boolean = False) As Boolean
        PrepareOnly(r, test)
        Return r.AddNew
    End Function

    ''' <summary>
    ''' One instance per element kind is reused as the cursor target of its loop, so each
    ''' PrepareToEdit call acts on the element just read. Order: dimensions, optional specimen text,
    ''' text fields, barcodes, pictures, backgrounds, and IsSpecimen set last.
    ''' </summary>
    Private Sub PrepareOnly(ByVal r As GDevice.GRequest, ByVal test As Boolean)
        Dim myTextField As New GTextField
        Dim myBarCodeField As New GBarCodeField
        Dim myPictureField As New GPictureField
        Dim myBackground As New GBackground
        Dim GFound As Boolean

        r.PrintingFormatXDim = XDim
        r.PrintingFormatYDim = YDim

        ' specimen
        If test Then
            ' The specimen is a text field built in memory and never stored: white background,
            ' Arial, size 4 by 4 at position 10, 45, mirrored vertically and upper-cased, tied to
            ' this format's company and code.
            With myTextField
                .BackColor = RGB(255, 255, 255)
                .AutoIncr = 0
                .Font.Value = "Arial"
                .DisplayFormat = EFieldDisplayFormat.EFDFNone
                .Info.Value = "SPECIMEN"
                .Style = EFieldStyle.EFSNone
                .WritingDirection = GDevice.GDeclaration.EFieldWritingDirection.EFWDMirrorVertical
                .XDim = 4
                .YDim = 4
                .XPos = 10
                .YPos = 45
                .InfoCode = EInfoCode.EICNone
                .FirstChar = 1
                .CompanyCode.Value = CompanyCode.Value
                .PrintingFormat_Code.Value = Code.Value
                .ULCase = EFieldULCase.EFULCUpper
                .PrepareToEdit(r, True, False)
            End With
        End If

        ' printing format textfields
        GFound = FindFirstTextField(myTextField)
        ' Runs once per stored text field; a format with none still gets its dimensions and, in
        ' test mode, the specimen.
        While GFound
            ' The last argument is True when the format has a non-empty ExternalRef; the loop ends
            ' when FindNextTextField returns False.
            myTextField.PrepareToEdit(r, test, Not String.IsNullOrEmpty(ExternalRef.Value))
            GFound = FindNextTextField(myTextField)
        End While

        ' printing format barcode fields
        GFound = FindFirstBarCodeField(myBarCodeField)
        While GFound
            ' Only FindNextBarCodeField decides whether the loop continues; the picture and
            ' background loops follow the same pattern.
            GFound = myBarCodeField.PrepareToEdit(r, test)
            GFound = FindNextBarCodeField(myBarCodeField)
        End While

        ' printing format picture fields
        GFound = FindFirstPictureField(myPictureField)
        While GFound
            GFound = myPictureField.PrepareToEdit(r, test)
            GFound = FindNextPictureField(myPictureField)
        End While

        'backgrounds
        GFound = FindFirstBackground(myBackground)
        While GFound
            GFound = myBackground.PrepareToEdit(r, test)
            GFound = FindNextBackground(myBackground)
        End While
        r.IsSpecimen = test
    End Sub

    ''' <summary>
    ''' Called only from New: empty codes and label, zero dimensions, both dates at construction
    ''' time, printer type EPTNone and no OPOS usage.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        CompanyCode.Value = ""
        Code.Value = ""
        Label.Value = ""
        XDim = 0
        YDim = 0
        InsertDate.Value = Now
        UpdateDate.Value = Now
        PrinterType_Code = GDevice.GDeclaration.EPrinterType.EPTNone
        Support_CompanyCode.Value = ""
        Support_Code.Value = ""
        ' OPOS
        OPOSUsage = EOPOSUsage.ENoUsage
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub


    ''' <summary>
    ''' Reads the query twice: the first pass finds the widest emetField value, the second builds
    ''' one GItem per row with fixed-width columns. The field name arguments pick the query columns;
    ''' a failed query returns the empty list created here.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal IsSortedByCodeAndCompanyCode As Boolean, ByVal bDisplayCompanyCode As Boolean, ByVal query As String, ByVal CodeField As String, ByVal CompanyCodeField As String, ByVal emetField As String, ByVal suppField As String, ByVal labelField As String) As GBasic.GItemList
        Dim ItemList As New GBasic.GItemList(bDisplayCompanyCode, IsSortedByCodeAndCompanyCode)
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim ok As Boolean
        Dim Item As GBasic.GItem
        Dim maxeMetLength As Integer
        Dim eMet As New GBasic.GBString
        Dim TicketCode As New GBasic.GBString

        maxeMetLength = 0

        ok = GGlobal.MDB.ExecuteQueryWithResultNoNbr(query, rs)
        If ok Then
            ' Find maximun length
            While Not rs.EOF()
                ' Only the width is gathered in this pass; MoveFirst after the loop rewinds the
                ' result set for the fill pass.
                eMet.Value = rs.rdoColumns(emetField).Value
                maxeMetLength = System.Math.Max(maxeMetLength, eMet.Value.Length)
                rs.MoveNext()
            End While
            rs.MoveFirst()

            ' Fill up list
            While Not rs.EOF()
                ' Item.Code takes the CodeField value and Item.Suffix the CompanyCodeField value,
                ' held in eMet and TicketCode respectively.
                eMet.SQLToVB(rs.rdoColumns(CodeField).Value)
                TicketCode.SQLToVB(rs.rdoColumns(CompanyCodeField).Value)
                Item = New GBasic.GItem
                Item.Code = eMet.Value
                Item.Suffix = TicketCode.Value
                ' With the company shown, code AB and company 01 give 'AB-01' padded to 8
                ' characters; without it, 'AB' padded to 5. PadRight never truncates, so longer
                ' values push the later columns right.
                If bDisplayCompanyCode Then
                    Item.Label = eMet.Value & "-" & TicketCode.Value
                    Item.Label = Item.Label.PadRight(8)
                Else
                    Item.Label = eMet.Value
                    Item.Label = Item.Label.PadRight(5)
                End If
                ' If the emetField values are X and LONG, the width is 4 and X is written as X
                ' plus three spaces; suppField is padded to 5 and labelField is appended as is.
                Item.Label &= " " & CStr(rs.rdoColumns(emetField).Value).PadRight(maxeMetLength)
                Item.Label &= " " & CStr(rs.rdoColumns(suppField).Value).PadRight(5)
                Item.Label &= " " & rs.rdoColumns(labelField).Value
                ItemList.Add(Item)
                rs.MoveNext()
            End While
            rs.Close()
        End If
        Return ItemList
    End Function

    ''' <summary>
    ''' Default list of PrintingFormat rows for the company, optionally including its suppliers, as
    ''' built by GGData.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        MakeItemList = GGData.MakeDefaultItemList("PrintingFormat", Company, WithSuppliers)
    End Function

End Class
