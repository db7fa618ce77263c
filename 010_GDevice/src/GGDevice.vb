''' <summary>
''' The device layer of the workstation (GDevGlobal.GDev). Init reads GDevice.ini
''' (GLocalPath\LocalIni[\season]\GDevice.ini): printers, readers, the company/support mappings,
''' the cash drawer and the camera; ConnectDB opens GDevice.MDB (DSN [Database] DSN, by default
''' GDevice, made as an Access DSN to GPath\DB\GDevice.MDB when missing). Save writes the mappings,
''' the cash drawer and the camera back.
''' </summary>
Public Class GGDevice
    Friend Shared ReadOnly DBLock As New Object

    Private _config As GBasic.GConfig
    Private _camera As GCamera
    Friend MDB As GBasic.GMDB

    Public ReadOnly Property Config() As GBasic.GConfig
        Get
            Return _config
        End Get
    End Property

#Region "Start"
    ''' <summary>Reads the settings once; the later calls only say that it was done.</summary>
    Public Function Init() As Boolean
        If _config IsNot Nothing Then Return True
        Dim gb As GBasic.GGBasic = GBasic.GBGlobal.GB
        If Not gb.Init(False) Then Return False
        Dim folder As String = gb.ConcatDirectoryFile(gb.GLocalPath, "LocalIni")
        If gb.ActiveSeasonCode <> "" Then folder = gb.ConcatDirectoryFile(folder, gb.ActiveSeasonCode)
        Dim config As New GBasic.GConfig(gb.ConcatDirectoryFile(folder, "GDevice.ini"))
        _config = config
        If Not ConnectDB() Then
            _config = Nothing
            Return False
        End If

        GPrinter.LoadPrinters(config, GPrinterType.GetAllPrinterTypes(False))
        GReader.LoadReaders(config)
        GDSupport.Reset()
        GDSupport.LoadSupports(config, GDeclaration.SupportTypeEnum.EPrintSupport)
        GDSupport.LoadSupports(config, GDeclaration.SupportTypeEnum.ECancelSupport)
        GDSupportView.Reset()
        GDSupportView.LoadViewSupports(config)
        GCashDrawer.LoadCashDrawer()
        LoadCamera()
        Return True
    End Function

    Public Function ConnectDB() As Boolean
        SyncLock DBLock
            If MDB IsNot Nothing Then Return True
            If _config Is Nothing Then Return False
            Dim dsnName As String = ""
            _config.ReadString("Database", "DSN", "GDevice", dsnName)
            Dim dsn As New GBasic.GDsn
            If Not dsn.Find(dsnName) Then
                Dim gb As GBasic.GGBasic = GBasic.GBGlobal.GB
                dsn.InitAccess(dsnName, gb.ConcatDirectoryFile(gb.GPath, "DB\GDevice.MDB"))
                If Not dsn.AddNew(False) Then Return False
            End If
            Dim db As New GBasic.GMDB
            If Not db.Init(dsnName) Then Return False
            MDB = db
            Return True
        End SyncLock
    End Function

    Public Sub DisconnectDB()
        SyncLock DBLock
            If MDB IsNot Nothing Then MDB.Dispose()
            MDB = Nothing
        End SyncLock
    End Sub
#End Region

#Region "Camera ([Camera] Exist, NumDriver, DirectShow)"
    Private Sub LoadCamera()
        Dim exist As Boolean
        Dim numDriver As Short
        Dim directShow As Boolean
        _config.ReadBoolean("Camera", "Exist", False, exist)
        _config.ReadInteger("Camera", "NumDriver", 0S, numDriver)
        _config.ReadBoolean("Camera", "DirectShow", False, directShow)
        _camera = If(exist, New GCamera(numDriver, directShow), Nothing)
    End Sub

    ''' <summary>Copies the workstation's camera into Camera (made when Nothing); False when it has none.</summary>
    Public Function FindCamera(ByRef Camera As GCamera) As Boolean
        If _camera Is Nothing Then Return False
        If Camera Is Nothing Then Camera = New GCamera
        _camera.CloneTo(Camera)
        Return True
    End Function

    Public Sub AddNewCamera(ByVal NumDriver As Integer, ByVal DirectShow As Boolean)
        _camera = New GCamera(NumDriver, DirectShow)
    End Sub

    Public Sub DeleteCamera()
        _camera = Nothing
    End Sub
#End Region

#Region "Save"
    ''' <summary>
    ''' Writes the print, cancel and view supports (one Company&lt;n&gt;, CancelCompany&lt;n&gt;
    ''' and ViewCompany&lt;n&gt; section per company, key Company first), the cash drawer and the
    ''' camera to GDevice.ini.
    ''' </summary>
    Public Function Save() As Boolean
        If _config Is Nothing Then Return False
        Dim ok As Boolean = True
        Dim companies As Specialized.StringCollection = GDSupport.GetCompanies()
        For Each view As GDSupportView In GDSupportView.GetAll()
            If Not companies.Contains(view.CompanyCode) Then companies.Add(view.CompanyCode)
        Next
        Dim oldCount As Short
        _config.ReadInteger("Device", "NumberOfCompany", 0S, oldCount)
        For n As Integer = 1 To Math.Max(CInt(oldCount), companies.Count)
            For Each prefix As String In {"Company", "CancelCompany", "ViewCompany"}
                ok = _config.DeleteSection(prefix & n) AndAlso ok
            Next
            If n > companies.Count Then Continue For
            Dim company As String = companies(n - 1)
            ok = _config.WriteString("Company" & n, "Company", company) AndAlso ok
            For Each support As GDSupport In GDSupport.GetAll(GDeclaration.SupportTypeEnum.EPrintSupport)
                If support.CompanyCode = company Then ok = _config.WriteString("Company" & n, support.SupportCode, support.PrinterCode & "," & CInt(support.PaperSource)) AndAlso ok
            Next
            ok = _config.WriteString("CancelCompany" & n, "Company", company) AndAlso ok
            For Each support As GDSupport In GDSupport.GetAll(GDeclaration.SupportTypeEnum.ECancelSupport)
                If support.CompanyCode = company Then ok = _config.WriteString("CancelCompany" & n, support.SupportCode, support.PrinterCode & "," & CInt(support.PaperSource)) AndAlso ok
            Next
            ok = _config.WriteString("ViewCompany" & n, "Company", company) AndAlso ok
            For Each view As GDSupportView In GDSupportView.GetAll()
                If view.CompanyCode = company Then ok = _config.WriteString("ViewCompany" & n, view.SupportCode, view.ReaderCode & "," & CInt(view.PaperSource)) AndAlso ok
            Next
        Next
        ok = _config.WriteInteger("Device", "NumberOfCompany", CShort(companies.Count)) AndAlso ok
        If GCashDrawer.CashDrawer IsNot Nothing Then ok = WriteSectionText(GCashDrawer.SaveCashDrawer()) AndAlso ok
        ok = _config.WriteString("Camera", "Exist", If(_camera Is Nothing, "0", "1")) AndAlso ok
        If _camera IsNot Nothing Then
            ok = _config.WriteInteger("Camera", "NumDriver", CShort(_camera.NumDriver)) AndAlso ok
            ok = _config.WriteString("Camera", "DirectShow", If(_camera.DirectShow, "1", "0")) AndAlso ok
        End If
        Return ok
    End Function

    ''' <summary>Writes ini text ("[Section]" and "Key=Value" lines) key by key.</summary>
    Private Function WriteSectionText(ByVal text As String) As Boolean
        Dim ok As Boolean = True
        Dim section As String = ""
        For Each line As String In text.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            If line.StartsWith("[") Then
                section = line.Trim("["c, "]"c)
            ElseIf line.Contains("=") Then
                ok = _config.WriteString(section, line.Substring(0, line.IndexOf("="c)), line.Substring(line.IndexOf("="c) + 1)) AndAlso ok
            End If
        Next
        Return ok
    End Function
#End Region

#Region "Requests and papers"
    ''' <summary>Reads back into r the queued request of that cash desk, code and printer; False when there is none.</summary>
    Public Function FindRequestInProcess(ByVal CashDeskCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal LocalPrinterCode As Short,
                                         ByVal DistantPrinterCode As Short, ByRef r As GRequest) As Boolean
        For Each status As GDeclaration.ERequestStatus In [Enum].GetValues(GetType(GDeclaration.ERequestStatus))
            For Each request As GRequest In GRequest.FindAll(status)
                If request.CashDeskCode.Value = CashDeskCode.Value AndAlso request.Code.Value = Code.Value AndAlso
                   request.LocalPrinterCode = LocalPrinterCode AndAlso request.DistantPrinterCode = DistantPrinterCode Then
                    r = request
                    Return True
                End If
            Next
        Next
        Return False
    End Function

    ''' <summary>
    ''' The paper loaded for Key, a company code followed by the number of a paper source (as GData
    ''' builds it), among the printer's papers; False when none is.
    ''' </summary>
    Public Function FindPapers(ByVal Key As String, ByVal Papers As GCollectionGDevPaper, ByRef DevPaper As GDevPaper) As Boolean
        For Each paper As GDevPaper In Papers
            If paper.CompanyCode.Value & CInt(paper.PaperSourceCode) = Key Then
                DevPaper = paper
                Return True
            End If
        Next
        Return False
    End Function
#End Region

    Public Function GetWaitForTicketModeLabel(ByVal Mode As GDeclaration.WaitForTicketModeEnum) As String
        Select Case Mode
            Case GDeclaration.WaitForTicketModeEnum.PutKeycard
                Return "Put the keycard on the reader"
            Case GDeclaration.WaitForTicketModeEnum.InsertTicket
                Return "Insert the ticket"
        End Select
        Return ""
    End Function

#Region "Pictures"
    ''' <summary>
    ''' The picture file Source, scaled to Width x Height pixels (its own size when 0) and dithered
    ''' to black and white, written to Destination in the printer's format: PCX, 1 bit a pixel, run
    ''' length encoded, as the thermal ticket printers take it (014 GGIER512). False on failure.
    ''' </summary>
    Public Shared Function ConvertPicture(ByVal Source As String, ByVal Destination As String, ByVal Format As GDeclaration.EPictureFormat,
                                          ByVal Width As Integer, ByVal Height As Integer) As Boolean
        Try
            Using picture As Drawing.Bitmap = GBasicCS.Tool.BitmapFromFile(Source)
                If Width <= 0 Then Width = picture.Width
                If Height <= 0 Then Height = picture.Height
                Using scaled As New Drawing.Bitmap(picture, Width, Height)
                    GBasicCS.BitmapDither.FloydSteinbergDither(scaled, 1)
                    Dim bytesPerLine As Integer = ((Width + 15) \ 16) * 2
                    Dim header(127) As Byte
                    header(0) = &HA : header(1) = 5 : header(2) = 1 : header(3) = 1
                    BitConverter.GetBytes(CUShort(Width - 1)).CopyTo(header, 8)
                    BitConverter.GetBytes(CUShort(Height - 1)).CopyTo(header, 10)
                    BitConverter.GetBytes(CUShort(200)).CopyTo(header, 12)
                    BitConverter.GetBytes(CUShort(200)).CopyTo(header, 14)
                    header(19) = 255 : header(20) = 255 : header(21) = 255 ' palette: 0 black, 1 white
                    header(65) = 1
                    BitConverter.GetBytes(CUShort(bytesPerLine)).CopyTo(header, 66)
                    header(68) = 1
                    Using output As New IO.FileStream(Destination, IO.FileMode.Create)
                        output.Write(header, 0, header.Length)
                        For y As Integer = 0 To Height - 1
                            Dim line(bytesPerLine - 1) As Byte
                            For x As Integer = 0 To Width - 1
                                If scaled.GetPixel(x, y).R >= 128 Then line(x \ 8) = line(x \ 8) Or CByte(&H80 >> (x Mod 8))
                            Next
                            Dim i As Integer = 0
                            Do While i < bytesPerLine
                                Dim run As Integer = 1
                                Do While i + run < bytesPerLine AndAlso run < 63 AndAlso line(i + run) = line(i)
                                    run += 1
                                Loop
                                If run > 1 OrElse line(i) >= &HC0 Then output.WriteByte(CByte(&HC0 Or run))
                                output.WriteByte(line(i))
                                i += run
                            Loop
                        Next
                    End Using
                End Using
            End Using
            Return True
        Catch ex As Exception
            GBasic.GBGlobal.GB.Error.InitWithString(ex.Message, GBasic.GDeclaration.EErrorLevel.ELError, "GGDevice", "ConvertPicture", Source)
            Return False
        End Try
    End Function
#End Region

#Region "Serial numbers"
    ''' <summary>
    ''' The full serial number of a card or ticket: chip id, serial number and the Luhn check digit
    ''' of the two (GBasicCS.Tool.LuhnCheck), joined by "-": 1 and "0010000042" give "1-0010000042-k".
    ''' </summary>
    Public Shared Function MakeSerialNumberWithCheckDigit(ByVal ChipId As GDeclaration.EChipType, ByVal SerialNumber As String) As String
        Return CInt(ChipId) & "-" & SerialNumber & "-" & GBasicCS.Tool.LuhnCheck(CInt(ChipId).ToString(), SerialNumber)
    End Function

    ''' <summary>
    ''' The chip id and the serial number of a full serial number ("chip-serial" or
    ''' "chip-serial-check"). False when it has no numeric chip id and serial number, or when its
    ''' check digit is wrong.
    ''' </summary>
    Public Shared Function ExtractChipIdAndSerialNumber(ByVal SerialNumberFull As String, ByRef ChipId As GDeclaration.EChipType,
                                                        ByRef SerialNumber As String) As Boolean
        Dim parts() As String = If(SerialNumberFull, "").Split("-"c)
        Dim chip As Integer
        If parts.Length < 2 OrElse Not Integer.TryParse(parts(0), chip) OrElse parts(1) = "" OrElse Not parts(1).All(AddressOf Char.IsDigit) Then Return False
        ChipId = chip
        SerialNumber = parts(1)
        If parts.Length > 2 Then Return parts(2) = GBasicCS.Tool.LuhnCheck(parts(0), parts(1)).ToString()
        Return True
    End Function
#End Region
End Class
