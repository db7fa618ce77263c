' Drives a serial-port ticket printer by building a text command stream for each ticket from a
' request's backgrounds and fields, framing it and sending it over one MSComm port, and checking
' the printer's status byte around each ticket. Edit is the entry point. It calls EditBackgrounds
' and EditFields, which send each field to a text, barcode or picture formatter; all of these turn
' positions into printer units with the same offset-and-scale rule. Pictures are converted to PCX
' and uploaded into numbered slots before the ticket command refers to them. Init must run first,
' because it loads the ini settings and opens the port that every send and status query uses;
' Dispose closes it.
Imports GDevice.GDeclaration
Imports GBasic
Imports GBasic.GDeclaration
Imports GBasic.GGBasic
Imports GDevice.GGDevice
Imports GSDControl.GSDControl
Imports GSDControl.GGSDC
Imports GDevice
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Public Class GGIER512
    Inherits GPrinterDriver
    Private LngTicket As Short
    Private HauTicket As Short
    ''' <summary>
    ''' Scale factor for field coordinates and picture sizes: a position of 10 plus a printer offset
    ''' of 2 gives (10 + 2) * 8 = 96 printer units.
    ''' </summary>
    Const ppm As Short = 8
    ''' <summary>
    ''' First slot number for pictures uploaded during a ticket; EditFields resets nPictureIndex to
    ''' this value for each ticket.
    ''' </summary>
    Const FIRST_LOGO_IER512 As Short = 10
    ''' <summary>
    ''' Slot number for the next uploaded picture. SendImage stores the image under it and
    ''' LoadPictureField's ^bmp reference uses it, so both must see the same value before
    ''' EditPictureField increments it.
    ''' </summary>
    Private nPictureIndex As Short
    ''' <summary>
    ''' Set from the ini key Param/TextForSDBarCodeControl in Init; it decides whether
    ''' EditAccessControlBarCode also prints the human-readable barcode text.
    ''' </summary>
    Private bTextForBarCodeControl As Boolean
    ''' <summary>
    ''' Last status read by Edit, kept between its checks before and after each ticket.
    ''' </summary>
    Private PrState As GDevice.GDeclaration.ERequestStatus

    ''' <summary>
    ''' The single serial port used for ticket commands (Send), image uploads (SendImage) and status
    ''' polling (GetStatusIER). It is configured and opened in PortOpen and closed in Dispose.
    ''' </summary>
    Dim MyMsComm As New MSCommLib.MSComm

    Sub New(ByVal Printer As GPrinter)
        MyBase.New(Printer)
    End Sub

    ''' <summary>
    ''' Wraps a ticket command between STX and ETX and appends "^," before the ETX, so "^K1..."
    ''' becomes STX "^K1...^," ETX.
    ''' </summary>
    Private Sub BuildDataToSend(ByRef data As String)
        data = Chr(2) & data & "^," & Chr(3)
    End Sub

    Public Overrides Function Cancel(ByVal Request As GRequest) As GDevice.GDeclaration.ERequestStatus
        Return Edit(Request, "")
    End Function
    ''' <summary>
    ''' Rewrites Texte in place for the printer: each accented Latin letter listed below becomes its
    ''' plain ASCII letter (Æ/æ become two letters), non-breaking space (160) and '#' become spaces,
    ''' and every other character passes through unchanged. For example "Été #1" becomes "Ete  1".
    ''' </summary>
    Private Function CheckStr(ByRef Texte As String) As Boolean
        Dim car0 As String
        Dim i As Short
        Dim newt As String
        Dim ch As Short
        newt = ""
        For i = 1 To Len(Texte)
            car0 = Mid(Texte, i, 1)
            ch = Asc(car0)
            Select Case ch
                Case 192 'À
                    car0 = "A"
                Case 193 'Á
                    car0 = "A"
                Case 194 'Â
                    car0 = "A"
                Case 195 'Ã
                    car0 = "A"
                Case 196 'Ä
                    car0 = "A"
                Case 197 'Å
                    car0 = "A"
                Case 198 'Æ
                    car0 = "AE"
                Case 199 'Ç
                    car0 = "C"
                Case 200 'È
                    car0 = "E"
                Case 201 'É
                    car0 = "E"
                Case 202 'Ê
                    car0 = "E"
                Case 203 'Ë
                    car0 = "E"
                Case 204 'Ì
                    car0 = "I"
                Case 205 'Í
                    car0 = "I"
                Case 206 'Î
                    car0 = "I"
                Case 207 'Ï
                    car0 = "I"
                Case 209 'Ñ
                    car0 = "N"
                Case 210 'Ò
                    car0 = "O"
                Case 211 'Ó
                    car0 = "O"
                Case 212 'Ô
                    car0 = "O"
                Case 213 'Õ
                    car0 = "O"
                Case 214 'Ö
                    car0 = "O"
                Case 217 'Ù
                    car0 = "U"
                Case 218 'Ú
                    car0 = "U"
                Case 219 'Û
                    car0 = "U"
                Case 220 'Ü
                    car0 = "U"
                Case 221 'Ý
                    car0 = "Y"
                Case 224 'à
                    car0 = "a"
                Case 225 'á
                    car0 = "a"
                Case 226 'â
                    car0 = "a"
                Case 227 'ã
                    car0 = "a"
                Case 228 'ä
                    car0 = "a"
                Case 229 'å
                    car0 = "a"
                Case 230 'æ
                    car0 = "ae"
                Case 231 'ç
                    car0 = "c"
                Case 232 'è
                    car0 = "e"
                Case 233 'é
                    car0 = "e"
                Case 234 'ê
                    car0 = "e"
                Case 235 'ë
                    car0 = "e"
                Case 236 'ì
                    car0 = "i"
                Case 237 'í
                    car0 = "i"
                Case 238 'î
                    car0 = "i"
                Case 239 'ï
                    car0 = "i"
                Case 241 'ñ
                    car0 = "n"
                Case 242 'ò
                    car0 = "o"
                Case 243 'ó
                    car0 = "o"
                Case 244 'ô
                    car0 = "o"
                Case 245 'õ
                    car0 = "o"
                Case 246 'ö
                    car0 = "o"
                Case 249 'ù
                    car0 = "u"
                Case 250 'ú
                    car0 = "u"
                Case 251 'û
                    car0 = "u"
                Case 252 'ü
                    car0 = "u"
                Case 253 'ý
                    car0 = "y"
                Case 255 'ÿ
                    car0 = "y"
                Case 160
                    car0 = " "
                Case 35 '#
                    car0 = " "
            End Select
            newt = newt & car0
        Next
        Texte = newt
    End Function

    ''' <summary>
    ''' Shows the configuration and test form modally, with this driver passed in so the form can
    ''' act on the same port.
    ''' </summary>
    Public Overrides Function ConfigureAndTest(ByVal allowConfig As Boolean) As Boolean
        Dim F As frmConfigureAndTest
        F = New frmConfigureAndTest
        With F
            .ObjPr = Me
            .ShowDialog()
        End With
    End Function

    ''' <summary>
    ''' Prints the copies still owed on Request, one ticket per loop pass, and returns the final
    ''' request status. StringToPrint receives every command sent, each preceded by CRLF.
    ''' Request.Status and NumberOfPrinted are pushed with UpdateInProcess after each step, so a
    ''' caller can watch the progress.
    ''' </summary>
    Public Overrides Function Edit(ByVal Request As GDevice.GRequest, ByRef StringToPrint As String) As GDevice.GDeclaration.ERequestStatus
        Dim b As Boolean
        Dim TmpStringToPrint As String
        Dim bReady As Boolean
        Dim ReturnStatus As GDevice.GDeclaration.ERequestStatus
        Dim p As Short
        Dim bEndBatch As Boolean
        Dim endBatch As Boolean
        Dim bResult As Boolean = True

        StringToPrint = ""
        ' The printer must report ready before anything is sent. Any other status is copied into
        ' the request and returned without printing.
        PrState = GetStatus()
        bReady = (PrState = GDevice.GDeclaration.ERequestStatus.Eready)
        If Not bReady Then
            Request.Status = PrState
            bResult = Request.UpdateInProcess()
            Return Request.Status
        End If
        'Maj l'etat de la requete
        Request.Status = GDevice.GDeclaration.ERequestStatus.Eprinting
        bResult = Request.UpdateInProcess()
        If Not bReady Then
            Return Request.Status
        End If
        'Init de la chaine a envoyer
        TmpStringToPrint = ""
        ' Resumes after the copies already printed: with Quantity 3 and NumberOfPrinted 1, tickets
        ' 2 and 3 are printed.
        For p = Request.NumberOfPrinted + 1 To Request.Quantity
            ' Printer.Cut chooses the ^K flag: -1 never ends a batch, 1 always does, and 0 follows
            ' the request's EndBatch. A true end-of-batch sends "^K0", otherwise "^K1".
            Select Case Printer.Cut
                Case -1
                    bEndBatch = False
                Case 0
                    bEndBatch = Request.EndBatch
                Case 1
                    bEndBatch = True
            End Select
            StringToPrint = "^K" & IIf(bEndBatch, "0", "1")
            ' Backgrounds must come before fields, since both append to the same command that
            ' starts with the ^K prefix.
            bResult = EditBackgrounds(Request, StringToPrint)
            If Not EditFields(Request, StringToPrint, ReturnStatus) Then
                Request.Status = ReturnStatus
                bResult = Request.UpdateInProcess()
                Return Request.Status
            End If
            BuildDataToSend(StringToPrint)
            ' After sending, WaitBeginPrint gives the printer up to 800 ms to leave the idle
            ' state, and only then is the status read again to decide whether printing may go on.
            Send(StringToPrint)
            WaitBeginPrint()

            PrState = GetStatus()
            ' Eok from the status byte means none of the tested flags are set, so here it counts
            ' as ready for the next ticket.
            If PrState = GDevice.GDeclaration.ERequestStatus.Eok Then PrState = GDevice.GDeclaration.ERequestStatus.Eready
            If PrState <> GDevice.GDeclaration.ERequestStatus.Eready Then
                Request.Status = PrState
                ' The copy just sent is counted even when the printer now reports a problem, so a
                ' later call resumes after it.
                Request.NumberOfPrinted = p
                bResult = Request.UpdateInProcess()
                Return Request.Status
            Else
                Request.NumberOfPrinted = p
                If Request.NumberOfPrinted < Request.Quantity Then
                    Request.Status = GDevice.GDeclaration.ERequestStatus.Eprinting
                Else
                    Request.Status = GDevice.GDeclaration.ERequestStatus.Eok
                End If
                bResult = Request.UpdateInProcess()
            End If
            TmpStringToPrint = TmpStringToPrint & vbCrLf & StringToPrint

            If PrState <> GDevice.GDeclaration.ERequestStatus.Eready Then Exit For
        Next p
        StringToPrint = TmpStringToPrint
        Return Request.Status
    End Function

    ''' <summary>
    ''' Turns a background code into "^?" with a two-digit code, for example "7" into "^?07". The
    ''' range test is a string comparison. Codes that fail it give an empty string and False, and
    ''' EditBackgrounds skips them.
    ''' </summary>
    Private Function EditBackground(ByRef code As String, ByRef returnstr As String) As Boolean
        If code >= "1" And code <= "9" Then
            EditBackground = True
            Do While Len(code) < 2
                code = "0" & code
            Loop
            returnstr = "^?" & code
        Else
            returnstr = "" : EditBackground = False
        End If
    End Function
    ''' <summary>
    ''' Appends one "^?" command for each of the request's backgrounds to st, in the order
    ''' FindFirstBackground/FindNextBackground return them. It returns True whenever st is non-empty
    ''' afterwards, including text the caller put there earlier.
    ''' </summary>
    Private Function EditBackgrounds(ByRef Request As GDevice.GRequest, ByRef st As String) As Boolean
        Dim bg As GDevice.GRBackground
        Dim strBg As String
        Dim iB As Boolean
        bg = New GDevice.GRBackground
        strBg = ""
        iB = Request.FindFirstBackground(bg)
        Do While iB
            iB = EditBackground(bg.BackgroundCode, strBg)
            If iB Then st = st & strBg
            iB = Request.FindNextBackground(bg)
        Loop
        If st <> "" Then iB = True
        EditBackgrounds = iB
    End Function


    ''' <summary>
    ''' Builds a barcode command. Position: "^t" plus four-digit X and "^j" plus three-digit Y, both
    ''' (pos + offset) * 8. Then a rotation code, the two-digit height from YDim, Y or N from Style
    ''' bit 0, a symbology letter from Format, the data and a closing "^G". Example: XPos 10, dx 2,
    ''' YPos 5, dy 0, direction 0, YDim 8, Style 1, Format 9, Info "123" gives
    ''' "^t0096^j040^a08YB123^G".
    ''' </summary>
    Private Function EditBarCodeField(ByRef Field As GDevice.GRField, ByRef returnstr As String) As Boolean
        Dim strTmp As String
        Dim ok As Boolean
        ok = True
        strTmp = Trim(Str(((Field.XPos + Printer.dx) * ppm)))
        Do While Len(strTmp) < 4
            strTmp = "0" & strTmp
        Loop
        returnstr = "^t" & strTmp
        strTmp = Trim(Str(((Field.YPos + Printer.dy) * ppm)))
        Do While Len(strTmp) < 3
            strTmp = "0" & strTmp
        Loop
        strTmp = "^j" & strTmp : returnstr = returnstr & strTmp
        ' Direction values 0 and 1 both give "^a". Any other value leaves strTmp holding the "^j"
        ' text just appended, so that text is appended again.
        Select Case Field.WritingDirection
            Case 1
                strTmp = "^a"
            Case 2
                strTmp = "^B"
            Case 4
                strTmp = "^C"
            Case 3
                strTmp = "^D"
            Case 0
                strTmp = "^a"
        End Select
        returnstr = returnstr & strTmp
        strTmp = Trim(Str(Field.YDim))
        Do While Len(strTmp) < 2
            strTmp = "0" & strTmp
        Loop
        returnstr = returnstr & strTmp
        If (Field.Style And 1) = 1 Then
            strTmp = "Y"
        Else
            strTmp = "N"
        End If
            returnstr = returnstr & strTmp
        ' Format values not listed fall to "E".
        Select Case Field.Format
            Case 9
                strTmp = "B"
            Case 10
                strTmp = "D"
            Case 4
                strTmp = "F"
            Case 1
                strTmp = "H"
            Case 2
                strTmp = "I"
            Case Else
                strTmp = "E"
        End Select
        returnstr = returnstr & strTmp & Field.Info & "^G"
        EditBarCodeField = ok
    End Function
    ''' <summary>
    ''' Appends one formatted command line (CRLF-terminated) for each of the request's fields to st,
    ''' then the access-control barcode if one applies. It returns False, with statusError set to
    ''' EprintingError, only when the access-control barcode cannot be created.
    ''' </summary>
    Private Function EditFields(ByRef Request As GDevice.GRequest, ByRef st As String, ByRef statusError As GDevice.GDeclaration.ERequestStatus) As Boolean
        Dim fi As GDevice.GRField
        Dim strFi As String
        Dim [iF] As Boolean
        Dim ok As Boolean
        Dim t As Date
        Dim r As GDevice.GRequest
        Dim i As Short
        Dim aInfo As String()
        Dim bckCashDeskCode As GBString
        Dim bckRequestCode As GBString
        Dim bckPrinterCode As Short
        Dim bckPrinterCodeInCashDesk As Short

        strFi = ""
        fi = New GDevice.GRField
        ' Picture slots restart for each ticket, so the first uploaded picture of every ticket
        ' uses slot 10, the next 11, and so on.
        nPictureIndex = FIRST_LOGO_IER512

        [iF] = Request.FindFirstField(fi)
        Do While [iF]
            With fi
                ' Edit sets NumberOfPrinted only after a ticket is sent, so during ticket p it
                ' holds p - 1. With Info "100", AutoIncr 1 and NumberOfPrinted 3, this ticket
                ' prints 102. The counter i is a Short, so the result must fit in its 16-bit
                ' range.
                If (.AutoIncr <> 0) And (Request.NumberOfPrinted <> 1) Then
                    i = Val(.Info) + (.AutoIncr * (Request.NumberOfPrinted - 1))
                    .Info = Trim(Str(i))
                End If  ' if autoincr...
                Select Case .FieldType
                    Case EFieldType.eString, EFieldType.eExpirationDate
                        [iF] = EditTextField(fi, strFi)
                    Case EFieldType.EFTPicture
                        [iF] = EditLoadedPictureField(fi, strFi)
                    Case EFieldType.EFTPictureClient
                        [iF] = EditPictureField(fi, strFi)
                    Case EFieldType.eLogo
                        If .Info <> "" Then
                            [iF] = EditPictureField(fi, strFi)
                        End If
                    Case EFieldType.EFTBarCode
                        [iF] = EditBarCodeField(fi, strFi)
                    Case EFieldType.eCreationDate
                        ' For creation dates, Info holds the format pattern and is replaced by the
                        ' current time formatted with it.
                        .Info = VB6.Format(Now, fi.Info)
                        [iF] = EditTextField(fi, strFi)

                    Case EFieldType.eSerialNumber, EFieldType.eDay, EFieldType.eMonth, EFieldType.eYear, EFieldType.eMemorizeString


                        ' A specimen prints the serial number typed into the field. Otherwise an
                        ' empty serial number is polled from the in-process request every 250 ms
                        ' for about 5 seconds. If none arrives, the empty value is formatted
                        ' anyway.
                        If Request.IsSpecimen Then
                            Request.SerialNumber.Value = fi.Info
                        End If
                        If Request.SerialNumber.Value = "" Then
                            t = Now
                            r = New GRequest
                            Do
                                [iF] = GDeviceGDevGlobal_definst.GDev.FindRequestInProcess(Request.CashDeskCode, Request.Code, Request.LocalPrinterCode, Request.DistantPrinterCode, r)
                                Sleep(250)
                            Loop While (r.SerialNumber.Value = "") And (DateDiff(DateInterval.Second, t, Now) < 5)
                            Request.SerialNumber.Value = r.SerialNumber.Value
                        End If
                        ' The serial number is formatted with its Luhn key and then split on "-".
                        ' When there are exactly three parts, day takes part 1, month part 2, year
                        ' part 3, and the memorized string takes "part1-part2". eSerialNumber, or
                        ' any other split count, keeps the whole formatted text.
                        fi.Info = FormatSerialNumberWithLuhnKey(Request.SerialNumber.Value, True)
                        aInfo = fi.Info.Split("-")
                        Select Case fi.FieldType
                            Case EFieldType.eDay
                                If aInfo.Length = 3 Then
                                    fi.Info = aInfo(0)
                                End If
                            Case EFieldType.eYear
                                If aInfo.Length = 3 Then
                                    fi.Info = aInfo(2)
                                End If
                            Case EFieldType.eMonth
                                If aInfo.Length = 3 Then
                                    fi.Info = aInfo(1)
                                End If
                            Case EFieldType.eMemorizeString
                                If aInfo.Length = 3 Then
                                    fi.Info = aInfo(0) & "-" & aInfo(1)
                                End If
                        End Select
                        [iF] = EditTextField(fi, strFi)
                    Case EFieldType.ePermissionSerialNumber
                        ' A specimen has no ticket codes yet, so the field's own text is stored as
                        ' the permission number of a created first ticket code.
                        If Request.IsSpecimen Then
                            'imprime un étiquette étiquette juste avec le N° de permission
                            If Request.RTicketsCodes Is Nothing Then Request.RTicketsCodes = New GCollectionGRTicketCode
                            If Request.RTicketsCodes.Count = 0 Then
                                Request.RTicketsCodes.Add(New GRTicketCode)
                            End If
                            Request.RTicketsCodes.Item(1).PermissionSerialNumber = fi.Info
                        End If
                        If Not Request.RTicketsCodes Is Nothing Then
                            If Request.RTicketsCodes.Count > 0 Then
                                ' An empty permission number is polled from the in-process request
                                ' every 250 ms for about 5 seconds, the same way as the serial
                                ' number. Only the first ticket code is read and printed.
                                If Request.RTicketsCodes.Item(1).PermissionSerialNumber = "" Then
                                    t = Now
                                    r = New GRequest
                                    Do
                                        [iF] = GDeviceGDevGlobal_definst.GDev.FindRequestInProcess(Request.CashDeskCode, Request.Code, Request.LocalPrinterCode, Request.DistantPrinterCode, r)
                                        Sleep(250)
                                    Loop While (r.RTicketsCodes.Item(1).PermissionSerialNumber = "") And (DateDiff(DateInterval.Second, t, Now) < 5)
                                    Request.RTicketsCodes.Item(1).PermissionSerialNumber = r.RTicketsCodes.Item(1).PermissionSerialNumber
                                    r = Nothing
                                End If
                                fi.Info = Request.RTicketsCodes.Item(1).PermissionSerialNumber
                                [iF] = EditTextField(fi, strFi)
                            End If
                        End If

                End Select
                ' Each field's command is followed by CRLF inside the same framed ticket.
                If [iF] Then st = st & strFi & vbCrLf
            End With
            [iF] = Request.FindNextField(fi)
        Loop
        ' The access-control barcode is added after all request fields, at the end of the ticket
        ' command.
        If Not EditAccessControlBarCode(Request, st) Then
            statusError = GDevice.GDeclaration.ERequestStatus.EprintingError
            EditFields = False
        Else
            EditFields = True
        End If
    End Function

    ''' <summary>
    ''' Adds the access-control barcode when an access-control module is active. No module or no
    ''' permissions leave st unchanged and return True; only an Error status returns False. The
    ''' barcode uses the same formatter as request barcodes, and its readable text is added below it
    ''' only when the ini flag is on and the text is non-empty.
    ''' </summary>
    Private Function EditAccessControlBarCode(ByVal request As GRequest, ByRef st As String) As Boolean
        If GSDControl.GAccessControl.CurrentAccessControl Is Nothing Then Return True
        Dim barcodePermissionView = GSDControl.GAccessControl.CurrentAccessControl.CreateBarcodePermissions(request)
        Select Case barcodePermissionView.Status
            Case GSDControl.CreateBarcodePermissionsStatusEnum.Error
                Return False
            Case GSDControl.CreateBarcodePermissionsStatusEnum.NoPermissions
                Return True
        End Select
        Dim strBc As String = ""
        EditBarCodeField(barcodePermissionView.BarcodePrintData, strBc)
        st = st & strBc & vbCrLf
        ' The readable text of the barcode is printed when [Param] TextForSDBarCodeControl says so.
        If bTextForBarCodeControl AndAlso Not String.IsNullOrEmpty(barcodePermissionView.HumanReadableInformation) Then
            st = st & EditReadableBC(barcodePermissionView.HumanReadableInformation, barcodePermissionView.BarcodePrintData.XPos, barcodePermissionView.BarcodePrintData.YPos, barcodePermissionView.BarcodePrintData.WritingDirection) & vbCrLf
        End If
        Return True
    End Function


    ''' <summary>
    ''' Places the readable barcode text 3 position units from the barcode along the barcode's
    ''' direction, before the *8 scaling: 3 units become 24 printer units. It prints the text as a
    ''' size 2x2 text field in the same direction.
    ''' </summary>
    Private Function EditReadableBC(ByVal text As String, ByVal x As Integer, ByVal y As Integer, ByVal dir As Integer) As String
        Select Case dir
            Case 2 'en haut
                y = y + 3
            Case 1 'en bas
                y = y - 3
            Case 4
                x = x + 3
            Case 3
                x = x - 3
        End Select
        Dim field = New GDevice.GRField
        field.FieldType = EFieldType.eString
        field.Info = text
        field.XPos = x
        field.YPos = y
        field.XDim = 2
        field.YDim = 2
        field.WritingDirection = dir
        Dim returnstr As String = ""
        EditTextField(field, returnstr)
        Return returnstr
    End Function

    ''' <summary>
    ''' Refers to a picture already stored in the printer, named by the first two characters of
    ''' Info, with rotation 0. Nothing is uploaded. Example: XPos 3, YPos 4, no offsets, Info "07"
    ''' gives "^t0024^j032^bmp007".
    ''' </summary>
    Private Function EditLoadedPictureField(ByRef Field As GDevice.GRField, ByRef returnstr As String) As Boolean
        Dim xpos As Short
        Dim ypos As Short
        Dim derr As Short

        xpos = (Field.XPos + Printer.dx) * ppm
        ypos = (Field.YPos + Printer.dy) * ppm
        derr = 0

        returnstr = "^t" & VB6.Format(xpos, "0000") & "^j" & VB6.Format(ypos, "000") & "^bmp" & derr & Left(Field.Info, 2)

        EditLoadedPictureField = True
    End Function

    ''' <summary>
    ''' Uploads and places a picture file. If loading or sending fails, a "^O0" text line reading
    ''' "ERR:" plus the error number is printed at the field's position instead. The slot number
    ''' goes up after every picture field so the next picture does not overwrite this one.
    ''' </summary>
    Private Function EditPictureField(ByRef Field As GDevice.GRField, ByRef returnstr As String) As Boolean
        Dim err_Renamed As Short

        err_Renamed = LoadPictureField(Field, returnstr)

        If err_Renamed <> 0 Then
            returnstr = "^t" & VB6.Format(((Field.XPos + Printer.dx) * ppm), "0000") & "^j" & VB6.Format(((Field.YPos + Printer.dy) * ppm), "000") & "^O" & "0" & "ERR:" & err_Renamed
        End If

        nPictureIndex = nPictureIndex + 1
        EditPictureField = True
    End Function

    ''' <summary>
    ''' Finds the picture under the local PRINT\PHOTO folder (".JPG" is added when Info has no
    ''' extension), converts it to a PCX file in the temp folder, uploads it to slot nPictureIndex,
    ''' and builds the "^bmp" reference. It returns 0 on success or when the file does not exist, -1
    ''' when the bitmap cannot be read, and otherwise SendImage's error code.
    ''' </summary>
    Private Function LoadPictureField(ByRef Field As GDevice.GRField, ByRef returnstr As String) As Short
        Dim PhotoWidth As Integer, PhotoHeight As Integer

        Dim xpos As Short
        Dim ypos As Short
        Dim derr As Short
        Dim iRet As Short
        Dim fileName As String
        Dim imageFile As String
        Dim loadedWidth As Integer
        Dim loadedHeight As Integer
        Dim direction As Short

        fileName = Field.Info
        If InStr(fileName, ".") = 0 Then
            fileName = fileName & ".JPG"
        End If
        fileName = GBasicGBGlobal_definst.GB.GLocalPath & "\PRINT\PHOTO\" & fileName
        If Dir(fileName) = "" Then
            Return 0
        End If


        ' Size in printer units comes from the field when both XDim and YDim are set, for example
        ' 20 x 10 giving 160 x 80; otherwise the printer type's default picture size is used.
        If (Field.XDim <> 0) And (Field.YDim <> 0) Then
            PhotoWidth = Field.XDim * ppm
            PhotoHeight = Field.YDim * ppm
        Else
            PhotoWidth = Printer.PrinterType.PictureWidth
            PhotoHeight = Printer.PrinterType.PictureHeight
        End If
        xpos = (Field.XPos + Printer.dx) * ppm
        ypos = (Field.YPos + Printer.dy) * ppm
        derr = 0
        direction = Field.WritingDirection
        loadedWidth = 0
        loadedHeight = 0
        ' The source bitmap is opened only for rotated pictures, because only those need its width
        ' or height to move the anchor point.
        If direction <> 0 Then
            Try
                Using bmp = GBasicCS.Tool.BitmapFromFile(fileName)
                    loadedWidth = bmp.Width
                    loadedHeight = bmp.Height
                End Using
            Catch e As Exception
                GBasicGBGlobal_definst.GB.Error.InitWithStringAndLog(GBasicCS.TraceLevel.Error, e.Message, "GGIER512", "LoadPictureField", Field.Info)
                Return -1
            End Try
        End If
        ' Rotation 90, 180 and 270 map to printer rotation codes 3, 1 and 2 and shift the anchor
        ' by the loaded image size plus fixed margins. For example, 90 degrees with a
        ' 100-pixel-wide image at (80, 200) gives (72, 88). Any other direction leaves code 0 and
        ' the position unchanged.
        Select Case direction
            Case 90
                derr = 3
                xpos = xpos - 8
                ypos = ypos - loadedWidth - 12
            Case 180
                derr = 1
                xpos = xpos + loadedWidth
                ypos = ypos - loadedHeight - 12
            Case 270
                derr = 2
                xpos = xpos + loadedHeight + 8
                ypos = ypos - 12
        End Select

        imageFile = GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.FSystem.GetTempDir, Field.Info & ".PCX")

        ConvertPicture(fileName, imageFile, EPictureFormat.ePCX, PhotoWidth, PhotoHeight)
        iRet = SendImage(imageFile)
        If iRet <> 0 Then
            Return iRet
        End If

        returnstr = "^t" & VB6.Format(xpos, "0000") & "^j" & VB6.Format(ypos, "000") & "^bmp" & derr & VB6.Format(nPictureIndex, "00")

        ' The temporary PCX is only needed for the upload, so it is deleted afterwards, and a
        ' failed delete is ignored.
        Try
            System.IO.File.Delete(imageFile)
        Catch ex As Exception

        End Try

        Return 0

    End Function

    ''' <summary>
    ''' Uploads a file into printer slot nPictureIndex. The frame is STX, "^bmx", the two-digit
    ''' slot, the file bytes and ETX. Bytes equal to STX, ETX or DLE are preceded by a DLE so they
    ''' are not read as framing. It returns 53 when the file does not exist and the runtime error
    ''' number on any failure.
    ''' </summary>
    Private Function SendImage(ByRef strFilename As String) As Short
        Dim curAsci As Short
        Dim c1 As String
        Dim i As Integer
        Dim f As Short
        Dim Block As Integer
        Dim data As String
        Dim length As Integer
        Dim tmp As String
        On Error GoTo LErr

        ' Open file of images.
        If Dir(strFilename) = "" Then
            Return 53
        End If


        length = FileLen(strFilename)

        f = FreeFile()
        ' The file is read into a string one character per byte, so each character's Asc value is
        ' the byte to check for escaping.
        tmp = New String(Chr(0), length)
        FileOpen(f, strFilename, OpenMode.Binary)
        FileGet(f, tmp, , False)
        FileClose(f)

        'EXPEDIE LE FICHIER IMAGE (CMDE ^bmx +numero)
        data = Chr(&H2) & "^bmx" & VB6.Format(nPictureIndex, "00")
        For i = 1 To Len(tmp)
            c1 = Mid(tmp, i, 1)
            curAsci = Asc(c1)
            If (curAsci = 3) Or (curAsci = 2) Or (curAsci = 16) Then
                data = data & Chr(&H10) & c1
            Else
                data = data & c1
            End If
        Next
        data = data & Chr(&H3)

        ' Writes the frame in 512-character chunks and waits for the output buffer to drain after
        ' each one. A 1300-character frame goes out as 512, 512 and 276 characters, starting at
        ' positions 1, 513 and 1025.
        Block = 1
        length = Len(data)
        Do While length > 0
            If length > 512 Then
                f = 512
            Else
                f = length
            End If
            length = length - f
            MyMsComm.Output = (Mid(data, Block, f))
            Do
            Loop While (MyMsComm.OutBufferCount <> 0)
            Block = Block + 512
        Loop
        Return 0
LErr:
        'si pas reponse
        Return Err.Number
    End Function
    ''' <summary>
    ''' Builds a text command. Position: "^t" plus four-digit X and "^j" plus three-digit Y, both
    ''' (pos + offset) * 8. With Style bit 4 set, a "^O" orientation code follows and no size is
    ''' sent. Otherwise a rotation letter, a two-digit YDim and a two-digit XDim follow. Then the
    ''' text passes through CheckStr and is wrapped in "^R" when Style bit 0 is set. Example: XPos
    ''' 5, YPos 12, no offsets, direction 0, YDim 3, XDim 2, Info "Été" gives
    ''' "^t0040^j096^e0302Ete".
    ''' </summary>
    Private Function EditTextField(ByRef Field As GDevice.GRField, ByRef returnstr As String) As Boolean
        Dim ypos As String
        Dim xpos As String
        Dim ok As Boolean
        ok = True
        xpos = Trim(Str(((Field.XPos + Printer.dx) * ppm)))
        Do While Len(xpos) < 4
            xpos = "0" & xpos
        Loop
        returnstr = "^t" & xpos
        xpos = Trim(Str(((Field.YPos + Printer.dy) * ppm)))
        Do While Len(xpos) < 3
            xpos = "0" & xpos
        Loop
        xpos = "^j" & xpos : returnstr = returnstr & xpos
        If (Field.Style And 16) = 16 Then
            Select Case Field.WritingDirection
                Case 1
                    xpos = "^O1"
                Case 0, 2
                    xpos = "^O0"
                Case 3
                    xpos = "^O3"
                Case 4
                    xpos = "^O2"
            End Select
        Else
            Select Case Field.WritingDirection
                Case 1
                    xpos = "^u"
                Case 0, 2
                    xpos = "^e"
                Case 4
                    xpos = "^m"
                Case 3
                    xpos = "^v"
            End Select
            returnstr = returnstr & xpos
            xpos = Trim(Str(Field.YDim))
            Do While Len(xpos) < 2
                xpos = "0" & xpos
            Loop : returnstr = returnstr & xpos
            xpos = Trim(Str(Field.XDim))
            Do While Len(xpos) < 2
                xpos = "0" & xpos
            Loop
        End If
        ' In the plain-text branch this appends XDim; in the Style 16 branch it appends the "^O"
        ' code, which is why that branch did not append it itself.
        returnstr = returnstr & xpos

        xpos = Field.Info
        CheckStr(xpos)
        If (Field.Style And 1) = 1 Then
            xpos = "^R" & xpos & "^R"
        End If

        returnstr = returnstr & xpos
        EditTextField = ok
    End Function

    ''' <summary>
    ''' Returns everything after the first comma of Printer.param; PortOpen uses it as the MSComm
    ''' Settings string (speed, parity, data bits, stop bits).
    ''' </summary>
    Private Function GetParam() As String
        GetParam = Mid(Printer.param, InStr(Printer.param, ",") + 1)
    End Function
    ''' <summary>
    ''' Takes the part of Printer.param before the first comma and keeps it from its fourth
    ''' character on, so "COM3,9600,n,8,1" gives port 3. A value with no comma makes Left receive a
    ''' negative length.
    ''' </summary>
    Private Function GetPortNb() As Short
        GetPortNb = Mid(Left(Printer.param, InStr(Printer.param, ",") - 1), 4)
    End Function

    ''' <summary>
    ''' True when bit numbit (0 is the lowest) of vv is set; for example, vv 18 has bits 1 and 4
    ''' set.
    ''' </summary>
    Private Function TestBit(ByVal vv As Short, ByVal numbit As Short) As Boolean
        TestBit = ((vv And (2 ^ numbit)) <> 0)
    End Function

    ''' <summary>
    ''' Sends one ENQ byte after the output buffer drains and stale input is cleared, then waits up
    ''' to 500 ms for a single reply byte. With no reply the result stays EProgrammationError.
    ''' </summary>
    Private Function GetStatusIER() As GDevice.GDeclaration.ERequestStatus
        Dim c As String
        Dim ii As Integer
        Dim ValR As Short
        Dim CurStatus As GDevice.GDeclaration.ERequestStatus
        'ACTIONNER ETATS
        'BUFFER VIDE
        Do While MyMsComm.OutBufferCount > 0
        Loop
        MyMsComm.InBufferCount = 0
        MyMsComm.InputLen = 1
        MyMsComm.Output = (Chr(&H5))
        CurStatus = GDevice.GDeclaration.ERequestStatus.EProgrammationError
        ii = GetTickCount
        Do Until (GetTickCount - ii > 500)
            If MyMsComm.InBufferCount > 0 Then
                c = MyMsComm.Input
                If (c = "") Then
                    Exit Do
                End If
                ValR = Asc(c)
                ' Bits are tested in this order, and the first match wins. Bits 1 and 4 together
                ' mean printing, bit 0 pause, bit 1 clear ready, bit 2 error, bit 5 ink, bit 6
                ' printing, anything else Eok. So byte 0 is ready, byte 2 is Eok and byte 6 is a
                ' printing error.
                If TestBit(ValR, 1) And TestBit(ValR, 4) Then
                    CurStatus = GDevice.GDeclaration.ERequestStatus.Eprinting
                ElseIf TestBit(ValR, 0) Then
                    CurStatus = GDevice.GDeclaration.ERequestStatus.Epause
                ElseIf Not TestBit(ValR, 1) Then
                    CurStatus = GDevice.GDeclaration.ERequestStatus.Eready
                ElseIf TestBit(ValR, 2) Then
                    CurStatus = GDevice.GDeclaration.ERequestStatus.EprintingError
                ElseIf TestBit(ValR, 5) Then
                    CurStatus = GDevice.GDeclaration.ERequestStatus.Eink
                ElseIf TestBit(ValR, 6) Then
                    CurStatus = GDevice.GDeclaration.ERequestStatus.Eprinting
                Else
                    CurStatus = GDevice.GDeclaration.ERequestStatus.Eok
                End If
                Exit Do
            End If
        Loop
        GetStatusIER = CurStatus
    End Function
    ''' <summary>
    ''' Polls the status every 50 ms for up to 800 ms and stops at the first status that is neither
    ''' Eok nor a missing reply. Edit calls it only for the delay and ignores the returned status.
    ''' </summary>
    Private Function WaitBeginPrint() As GDevice.GDeclaration.ERequestStatus
        Dim tick As Integer
        Dim status As GDevice.GDeclaration.ERequestStatus
        Dim prev As GDevice.GDeclaration.ERequestStatus
        prev = -1
        tick = GetTickCount
        Do While GetTickCount - tick <= 800
            status = GetStatusIER()
            If status <> prev Then
            End If
            prev = status
            If status <> GDevice.GDeclaration.ERequestStatus.Eok And status <> GDevice.GDeclaration.ERequestStatus.EProgrammationError Then
                Exit Do
            End If
            Sleep(50)
        Loop
        WaitBeginPrint = status
    End Function
    ''' <summary>
    ''' Polls GetStatusIER every 50 ms. A printing status keeps polling for up to 10 seconds from
    ''' the first poll and then reports EProgrammationError. A missing reply is retried until nErr,
    ''' which counts every poll, reaches 3. Any other status is returned at once.
    ''' </summary>
    Public Overrides Function GetStatus() As GDevice.GDeclaration.ERequestStatus
        Dim CurStatus As GDevice.GDeclaration.ERequestStatus
        Dim ii As Integer
        Dim prev As GDevice.GDeclaration.ERequestStatus
        Dim st As GDevice.GDeclaration.ERequestStatus
        Dim nErr As Short
        prev = -1
        ii = GetTickCount
        Do
            nErr = nErr + 1
            st = GetStatusIER()
            If st <> prev Then
            End If
            prev = st
            If st = GDevice.GDeclaration.ERequestStatus.Eprinting Then
                If GetTickCount - ii > 10000 Then
                    st = GDevice.GDeclaration.ERequestStatus.EProgrammationError
                    Exit Do
                End If
            ElseIf st = GDevice.GDeclaration.ERequestStatus.EProgrammationError Then
                If nErr >= 3 Then
                    Exit Do
                End If
            Else
                Exit Do
            End If
            Sleep(50)
        Loop
        GetStatus = st
    End Function


    ''' <summary>
    ''' Runs each setup step only if the previous one succeeded: device layer, ini file, message
    ''' database, the readable-barcode flag, access control, and finally the serial port. Its result
    ''' tells the caller whether the driver can be used.
    ''' </summary>
    Public Overrides Function Init(ByVal bBatchMode As Boolean, ByRef errorMsg As String) As Boolean
        Dim iniFile As String
        Dim dbMsgFile As String = ""
        Init = True
        Init = GDeviceGDevGlobal_definst.GDev.Init()
        If Init Then
            ' With an active season, the season has its own ini folder. The base GIER512.ini is
            ' copied there the first time, so later edits to the season copy leave the base file
            ' untouched.
            If GBasicGBGlobal_definst.GB.ActiveSeasonCode <> "" Then
                If Dir(GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni" & "\" & GBasicGBGlobal_definst.GB.ActiveSeasonCode, vbDirectory) = "" Then
                    MkDir(GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni" & "\" & GBasicGBGlobal_definst.GB.ActiveSeasonCode)
                End If
                If Dir(GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni" & "\" & GBasicGBGlobal_definst.GB.ActiveSeasonCode & "\GIER512.ini") = "" Then
                    FileCopy(GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\GIER512.ini", GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni" & "\" & GBasicGBGlobal_definst.GB.ActiveSeasonCode & "\GIER512.ini")
                End If
                iniFile = GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni" & "\" & GBasicGBGlobal_definst.GB.ActiveSeasonCode & "\GIER512.ini"
            Else
                iniFile = GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\GIER512.ini"
            End If
            Config.Init(iniFile)
        End If
        If Init Then
            Init = Config.ReadString("Database", "Message", "", dbMsgFile)
            If Not Init Then
                GBasicGBGlobal_definst.GB.ErrorInitMessage(MessageForInit(EInitMessages.EIMCannotInitFromIniFile) & " " & "GIER512.ini", Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
            End If
            If Init Then
                ' The message database file is named in the ini under Database/Message and looked
                ' up in the G7 folder.
                Init = MMessage.Init(GBasicGBGlobal_definst.GB.G7Path & "\" & dbMsgFile)
                If Not Init Then
                    GBasicGBGlobal_definst.GB.ErrorInitMessage(MessageForInit(EInitMessages.EIMessage) & " " & "GIER512", Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
                End If
            End If
        End If

        If Init Then
            Init = Config.ReadBoolean("Param", "TextForSDBarCodeControl", False, bTextForBarCodeControl)
        End If

        If Init Then
            Init = GSDControlGSDGlobal_definst.GGSDC.Init()
        End If

        If Init Then
            Init = PortOpen()
        End If
    End Function

    ''' <summary>
    ''' Port number, settings and a 2048-byte output buffer must be set before the port is opened.
    ''' If opening fails, a message box shows the port number and error text and False is returned.
    ''' </summary>
    Private Function PortOpen() As Boolean
        Dim portNb As Short
        portNb = GetPortNb()
        With MyMsComm
            .CommPort = portNb
            .Settings = GetParam()
            .OutBufferSize = 2048
        End With
        On Error GoTo LErr
        MyMsComm.PortOpen = True
        PortOpen = True
        Exit Function
LErr:
        MsgBox("Erreur Initialisation GIER512 - ouverture du port série COM" & portNb & ":  " & Err.Description)
        PortOpen = False
    End Function

    ''' <summary>
    ''' Writes a ticket command as is; callers frame it first with BuildDataToSend.
    ''' </summary>
    Friend Function Send(ByVal st As String) As Boolean
        MyMsComm.Output = (st)
    End Function
    ''' <summary>
    ''' Closes the serial port only if it is open, so Dispose works even after a failed Init.
    ''' </summary>
    Public Overrides Sub Dispose()
        If MyMsComm.PortOpen Then
            MyMsComm.PortOpen = False
        End If
    End Sub

End Class
