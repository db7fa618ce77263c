' Starts the reader display program and holds the state its screen shares. Main runs the library
' Init calls in a fixed order, then reads the GUIKDReader.ini settings into the public fields:
' layout numbers, delays, fonts, colours, brushes, welcome texts and pictures. It then finds and
' connects the local reader device, tries the GDta and 370 connections, and runs frmShow until
' that form closes. During startup, failures go through ShowError, which clears the splash, traces
' the message and may show a box. Afterwards, ReconnectServers and the Trace…ConnectionStatus
' methods rely on InitGDtaAnd370Ok and SkipGDta, which ConnectGDtaAnd370 sets.
Imports System
Imports System.Globalization
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports UpgradeSupport
Imports GBasic
Imports GData
Imports GDta
Imports GSale
Imports GKDLibCS
Imports GPLApplication
Imports TorvoZo.Oss.Devices
Imports GSDControl
Imports GDevice
Imports GBasicCS
Imports Torvozo.Internationalization

Module GGlobal

    ''' <summary>
    ''' Net count of show calls minus hide calls, starting at 0, so ShowCursor can return a counter
    ''' in the way user32 does.
    ''' </summary>
    Private _cursorCount As Integer

    ''' <summary>user32's ShowCursor, mended here with Windows Forms' cursor: the display counter after the call.</summary>
    Private Function ShowCursor(ByVal bShow As Integer) As Integer
        If bShow <> 0 Then Cursor.Show() Else Cursor.Hide()
        ' The counter is never clamped: two hides give -2, and a show after that gives -1.
        _cursorCount += If(bShow <> 0, 1, -1)
        Return _cursorCount
    End Function

    Public _frmShow As frmShow
    Public _DisplayTicketCode As Boolean

    Public _FullScreen As Boolean

    ''' <summary>
    ''' These Short fields are filled through Config.ReadInteger in Main, which also replaces
    ''' non-positive delays with their defaults.
    ''' </summary>
    Public _CheckServerDelay As Short
    Public _PermissionDelay As Short
    Public _PicturePath As String
    Public _PictureTime As Short
    Public _WelcomeMessageTime As Short

    Public _BackgroundPicture As Image
    Public _FontFace As String
    Public _FontReport As Font
    Public _BackgroundColor As Color

    Public _brushDateTime As Brush
    Public _backColorDateTime As Color
    Public _brushCashDesk As Brush
    Public _backColorCashDesk As Color
    Public _brushMessage As Brush
    Public _brushWelcomeMessage As Brush
    Public _backColorWelcomeMessage As Color
    Public _brushPermission As Brush
    Public _brushValidityOk As Brush
    Public _brushValidityBad As Brush

    ''' <summary>
    ''' Layout numbers read from the Param section in Main, each with its own default (for example
    ''' YTCashDesk 0, YBCashDesk 15, YValidity 230).
    ''' </summary>
    Public YTCashDesk As Integer
    Public YBCashDesk As Integer

    Public YTKeycardSerial As Integer
    Public YBKeycardSerial As Integer
    Public YTIssuer As Integer
    Public YBIssuer As Integer
    Public YTicket As Integer
    Public YValidity As Integer
    Public YLastUsage As Integer
    Public YConso As Integer
    Public YAnnounceOther As Integer
    Public YDateTime As Integer
    Public YMaxValue As Integer
    Public YMessage As Integer
    Public HMessage As Integer

    ''' <summary>
    ''' Stays Nothing until LoadSavePools runs; from then on it is a list, possibly empty, that
    ''' IsPoolToSave searches.
    ''' </summary>
    Public SavePools As List(Of Integer)

    ''' <summary>
    ''' Values are implicit positions (0, 1, 2) passed as message numbers to MMessage.FindMessage
    ''' under EDomInit, so inserting or reordering members changes which text is found.
    ''' </summary>
    Private Enum EMsgInit
        EKDNotFound
        EOpenPort
        EKDNotConnected
    End Enum

    ''' <summary>
    ''' As with EMsgInit, each member's number is its position, so new members belong at the end.
    ''' </summary>
    Public Enum EMsgMain
        EBonjour
        ENoSkiPassOrReservation
        EShowKC
        ERemainingPoints
        ERemainingDays
        ERemainingHours
        ECreditSki
        ECreditInsurance
        EWithoutInsurance
        ELastUsage
        EOtherValidUntil
        EDays
        EPassages
        EValidToday
        EValidTodayFromHour
        EValidTodayToHour
        EUsedToday
        EUsedTodayValidFromHour
        EUsedTodayValidToHour
        EChipEconomyUsed
        msgReceiveData
        msgRemoveUsbKey
        msgPermission
        msgReservationPending
        msgReservationValidFrom
        ENoSkiPassReservationNotAvailable
        msgCheckingReservation
        ENetworkDown
        msgQuit
        EIssuer
        msgCheckingServer
    End Enum

    Public Enum EMsgValid
        Valid
        Expired
        NotValidYet
    End Enum

    Public MMessage As New GMMessage

    ''' <summary>
    ''' Starts True so that errors raised before the INI is read still show a message box.
    ''' </summary>
    Private _ShowErrors As Boolean = True

    ''' <summary>
    ''' Defaults that Main replaces with the WindowWidth and WindowHeight INI values.
    ''' </summary>
    Public _WindowWidth As Integer = 800
    Public _WindowHeight As Integer = 600

    Public _WelcomePictures As New List(Of String)
    Public _WelcomeMessages As New List(Of String)

    Public bllkd As BLLDevice
    Public CashDesk As GCashDesk

    Public _trace As GTrace

    Public Enum EUIDomain
        EDomMain
        EDomValid
        EDomInit
    End Enum

    Public _report As ReportBuilder

    ''' <summary>
    ''' Set from ConnectGDtaAnd370; while it is False, ReconnectServers and the GDta and 370 trace
    ''' methods leave those two connections alone.
    ''' </summary>
    Public InitGDtaAnd370Ok As Boolean
    ''' <summary>
    ''' True only when the GDta DSN is missing or is not SQL Server, which lets AllConnected ignore
    ''' GDta and 370.
    ''' </summary>
    Public SkipGDta As Boolean

    Private Config As GBasic.GConfig
    Private _splashShown As Boolean

    Public ReadOnly Property AllConnected() As Boolean
        Get
            ' Or and And do not short-circuit, so all three connection properties are queried on
            ' every call. With SkipGDta True, the result is just IsGSaleConnected.
            Return (SkipGDta Or (IsGDtaConnected And Is370Connected)) And IsGSaleConnected
        End Get
    End Property

    Public ReadOnly Property IsGDtaConnected() As Boolean
        Get
            Return GGDta.IsConnected
        End Get
    End Property

    Public ReadOnly Property Is370Connected() As Boolean
        Get
            Return GGSD370.IsConnected
        End Get
    End Property

    Public ReadOnly Property IsGSaleConnected() As Boolean
        Get
            Return GSL.IsConnected
        End Get
    End Property

    Public Sub ShowMessageImmediate(ByVal msg As String)
        ' Calls made before Main creates the form are dropped.
        If _frmShow Is Nothing Then
            Exit Sub
        End If

        _frmShow.ShowMessageImmediate(msg)
    End Sub

    Public Sub Main()
        Dim sPort As String
        Dim WelcomeMessage As String

        Try
            ' Installed first so the later startup steps run under it.
            HandleException.ActivateExceptionHandler()

            ' GetProcessesByName includes this process, so an upper bound above 0 means a second
            ' instance exists. _trace is still Nothing here, so only the message box reports it.
            If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
                ShowError("Program is already running")
                Exit Sub
            End If

            _trace = New GTrace(TraceSourceEnum.GuiKDReader)
            WriteTrace(GBasicCS.TraceLevel.Info, "GuiKDReader: Start")

            ' From here, library failures are reported through GB.Error, which ExitError shows.
            GB.SetNoMsgBoxForError()

            ' Each Init depends on the ones before it; any False jumps to ExitError, and the
            ' Finally block runs on the way out.
            If Not GB.Init Then GoTo ExitError

            If Not GGPLApplication_definst.Init Then GoTo ExitError

            If Not GU.Init Then GoTo ExitError

            GU.ShowSplash(ApplicationEnum.Misc)

            _splashShown = True

            ' Read early only for ShowErrors, so the errors that follow respect that setting.
            Config = New GBasic.GConfig(GB.GPath & "\Ini\GUIKDReader.ini", NormalTrace:=True)

            Config.ReadBoolean("Param", "ShowErrors", True, _ShowErrors)

            If Not GD.Init Then GoTo ExitError

            If Not GDev.Init Then GoTo ExitError

            If Not GGSDC.Init() Then GoTo ExitError

            If Not GSL.Init Then GoTo ExitError
            ' The empty database path is set before ConnectDB so that ConnectDB uses it.
            GSL.DBPath = GSL.EmptyDBPath

            If Not GSL.ConnectDB Then GoTo ExitError

            TraceGSaleConnectionStatus()

            GGSale.SetManageOfflineMode(True)

            ' This failure goes to ExitProg rather than ExitError, because ShowError has already
            ' reported it and GB.Error would add nothing.
            If GAccessControl.CurrentAccessControl Is Nothing Then
                ShowError("No Access Control defined in Inventory!")

                GoTo ExitProg
            End If

            CashDesk = GCashDesk.GetCurrentCashDesk
            ' Reopened on the same file; all later settings come from this instance.
            Config = New GBasic.GConfig(GB.GPath & "\Ini\GUIKDReader.ini", NormalTrace:=True)

            Config.ReadBoolean("Param", "FullScreen", True, _FullScreen)

            Config.ReadLong("Param", "WindowWidth", 800, _WindowWidth)
            Config.ReadLong("Param", "WindowHeight", 600, _WindowHeight)

            Dim DatabasePath As String = Nothing

            Config.ReadString("Database", "Message", "Message\GMGUIKDReader.mdb", DatabasePath)

            ' The configured message database path is relative to GB.G7Path.
            Dim dbpath As String = GB.G7Path & "\" & DatabasePath
            If Not MMessage.Init(dbpath) Then
                ShowError(String.Format("Cannot open message database : {0}", dbpath))
                GoTo ExitProg
            End If


            Dim ReportName As String = Nothing

            Config.ReadString("Param", "Report", "DesignReport\GuiKDReader\GuiKDReaderReport.txt", ReportName)
            _report = New ReportBuilder(ReportName.Trim)

            Dim strSavePools As String = String.Empty
            Config.ReadString("Param", "SavePools", String.Empty, strSavePools)
            LoadSavePools(strSavePools)

            Config.ReadLong("Param", "YTCashDesk", 0, YTCashDesk)
            Config.ReadLong("Param", "YBCashDesk", 15, YBCashDesk)

            Config.ReadLong("Param", "YTKeycardSerial", 20, YTKeycardSerial)
            Config.ReadLong("Param", "YBKeycardSerial", 40, YBKeycardSerial)
            Config.ReadLong("Param", "YTIssuer", 40, YTIssuer)
            Config.ReadLong("Param", "YBIssuer", 60, YBIssuer)
            Config.ReadLong("Param", "YTicket", 60, YTicket)
            Config.ReadLong("Param", "YValidity", 230, YValidity)
            Config.ReadLong("Param", "YLastUsage", 270, YLastUsage)


            Config.ReadLong("Param", "YConso", 300, YConso)
            Config.ReadLong("Param", "YAnnounceOther", 530, YAnnounceOther)
            Config.ReadLong("Param", "YDateTime", 580, YDateTime)
            Config.ReadLong("Param", "YMaxValue", 600, YMaxValue)

            Config.ReadLong("Param", "YMessage", 250, YMessage)
            Config.ReadLong("Param", "HMessage", 100, HMessage)

            Dim Welcome1 As String = Nothing, Welcome2 As String = Nothing, Welcome3 As String = Nothing, Welcome4 As String = Nothing, Welcome5 As String = Nothing

            ' The default for Welcome1 comes from the message database, so MMessage.Init must
            ' succeed first.
            Config.ReadString("Param", "Welcome1", MMessage.FindMessage(EMsgMain.EBonjour, 2), Welcome1)
            Config.ReadString("Param", "Welcome2", "", Welcome2)
            Config.ReadString("Param", "Welcome3", "", Welcome3)
            Config.ReadString("Param", "Welcome4", "", Welcome4)
            Config.ReadString("Param", "Welcome5", "", Welcome5)

            ' Blank and whitespace-only entries are dropped and the others trimmed: Welcome1
            ' "Hello" and Welcome3 "  Hi " give the list ["Hello", "Hi"].
            For Each s As String In New String() {Welcome1, Welcome2, Welcome3, Welcome4, Welcome5}
                WelcomeMessage = s

                WelcomeMessage = WelcomeMessage.Trim

                If Not String.IsNullOrEmpty(WelcomeMessage) Then
                    _WelcomeMessages.Add(WelcomeMessage)
                End If
            Next s

            Config.ReadInteger("Param", "WelcomeMessageTime", 5, _WelcomeMessageTime)

            Config.ReadBoolean("Param", "FullScreen", True, _FullScreen)

            Config.ReadString("Param", "PicturePath", "", _PicturePath)
            ' Spaces are removed first, then any backslashes at either end: " C:\Pics\ " becomes
            ' "C:\Pics".
            _PicturePath = _PicturePath.Trim.Trim("\"c)

            Config.ReadInteger("Param", "PictureTime", 5, _PictureTime)

            'Delay of permission OK screen before return to starting screen
            Config.ReadInteger("Param", "PermissionDelay", 5, _PermissionDelay)

            ' Zero or negative values fall back to the default instead of being used.
            If _PermissionDelay <= 0 Then
                _PermissionDelay = 5
            End If

            'Delay of network checking before going to start screen (just after a valid ticket code)
            Config.ReadInteger("Param", "CheckServerDelay", 600, _CheckServerDelay)
            If _CheckServerDelay <= 0 Then
                _CheckServerDelay = 600
            End If


            Config.ReadString("Param", "FontFace", "Arial", _FontFace)
            _FontFace = _FontFace.Trim()

            Dim ReportFontFace As String = Nothing
            Dim ReportFontSize As Integer
            Dim ReportFontStyle As String = Nothing

            Config.ReadString("Param", "ReportFontFace", "Arial", ReportFontFace)
            Config.ReadLong("Param", "ReportFontSize", 14, ReportFontSize)
            Config.ReadString("Param", "ReportFontStyle", "Bold", ReportFontStyle)

            ' Enum.TryParse resets style to its default value, FontStyle.Regular, when the text
            ' does not parse, so an unknown style gives a regular font rather than bold. Text such
            ' as "Bold, Italic" combines both flags.
            Dim style As FontStyle = FontStyle.Bold
            [Enum].TryParse(ReportFontStyle, style)

            _FontReport = New Font(ReportFontFace.Trim, ReportFontSize, style)


            ' With alpha False the top byte is forced to FF, so "0F0F00" gives the opaque colour
            ' FF0F0F00.
            _BackgroundColor = ReadColor("BackgroundColor", "0F0F00", False)

            _brushDateTime = ReadBrush("DateTimeForeColor", Color.Yellow)
            ' With alpha True the configured top byte is kept, so "10000000" gives black with
            ' alpha 0x10 out of 0xFF.
            _backColorDateTime = ReadColor("DateTimeBackColor", "10000000", True)

            _brushCashDesk = ReadBrush("CashDeskForeColor", Color.Yellow)
            _backColorCashDesk = ReadColor("CashDeskBackColor", "10000000", True)

            _brushWelcomeMessage = ReadBrush("WelcomeForeColor", Color.White)
            _backColorWelcomeMessage = ReadColor("WelcomeBackColor", Color.Transparent, True)

            _brushMessage = ReadBrush("MessageForeColor", Color.White)
            _brushPermission = ReadBrush("PermissionForeColor", Color.White)

            _brushValidityOk = ReadBrush("ValidityOkForeColor", Color.Green)
            _brushValidityBad = ReadBrush("ValidityBadForeColor", Color.Red)

            Config.ReadBoolean("Param", "DisplayTicketCode", False, _DisplayTicketCode)

            Dim strPicture As String = Nothing

            Config.ReadString("Param", "BackgroundPicture", "", strPicture)
            strPicture = strPicture.Trim()

            ' A picture that fails to load is only traced; startup continues without a background
            ' picture.
            If Not String.IsNullOrEmpty(strPicture) Then
                Try
                    _BackgroundPicture = GBasicCS.Tool.BitmapFromFile(strPicture)
                Catch e As Exception
                    WriteTrace(GBasicCS.TraceLevel.Error, "Error loading Background Picture <{0}> : {1}", strPicture, e.Message)
                End Try
            End If

            ' Must run after _PicturePath has been read and trimmed above.
            InitWelcomePictureList()

            If Not SavePools Is Nothing Then
                If Not ReaderLogManager.Init() Then GoTo ExitError
            End If

            ' Finds the first local device whose type is one of the four reader types in
            ' FindKeyDetector.
            Dim KeyDetector As GPrinter = FindKeyDetector()

            If KeyDetector Is Nothing Then
                ShowError(MMessage.FindMessage(EUIDomain.EDomInit, EMsgInit.EKDNotFound))
                GoTo ExitProg
            End If

            ' The port is the text before the first comma in the device's Param.
            sPort = KeyDetector.Param.Split(","c)(0)

            ' The three TorvoZo reader types are driven through BLLSIO; any other type, meaning
            ' the key detector, goes through BLLKDLib.
            If KeyDetector.PrinterType.Code = _
                GDevice.GDeclaration.EPrinterType.EPrinterTorvoZoReader Or _
                KeyDetector.PrinterType.Code = _
                GDevice.GDeclaration.EPrinterType.EPrinterTorvoZoReaderV2 Or _
                KeyDetector.PrinterType.Code = _
                GDevice.GDeclaration.EPrinterType.EPrinterTorvoZoReaderV3 Then

                Dim fam As GKDLibCS.TicketReaderFamilyEnum
                Select Case KeyDetector.PrinterType.Code
                    Case GDevice.GDeclaration.EPrinterType.EPrinterTorvoZoReader
                        fam = TicketReaderFamilyEnum.TR_Std
                    Case GDevice.GDeclaration.EPrinterType.EPrinterTorvoZoReaderV2
                        fam = TicketReaderFamilyEnum.TR_BG
                    Case Else
                        fam = TicketReaderFamilyEnum.TR_V3
                End Select

                Dim kdlibdevice As TorvoZo.Oss.Devices.TicketReaderFamily
                kdlibdevice = BLLSIO.CreateTicketReaderFamilyDevice(sPort, fam)

                Try
                    kdlibdevice.Connect()
                Catch e As Exception
                    ShowError(MMessage.FindMessage(EUIDomain.EDomInit, EMsgInit.EOpenPort) & " - " & sPort & " : " & e.ToString)
                    GoTo ExitProg
                End Try

                bllkd = New BLLSIO(kdlibdevice.Communication)
            Else

                Dim iPort As Integer
                ' Only the fourth character is read: "COM3" gives 3 and then KDLibPort value 2,
                ' while "COM12" gives 1. A non-digit makes CInt throw, which the outer Catch
                ' reports.
                iPort = CInt(Mid$(sPort, 4, 1))

                Dim kdlibdevice As BLLKDLib = New BLLKDLib(CType(iPort - 1, KDLibPort), 19200)

                Try
                    kdlibdevice.Connect()
                Catch e As Exception
                    ShowError(MMessage.FindMessage(EUIDomain.EDomInit, EMsgInit.EOpenPort) & " - COM" & CStr(iPort) & " : " & e.ToString)
                    GoTo ExitProg
                End Try
                bllkd = kdlibdevice
            End If


            Try
                ' Chip types and authorizations are sent once at startup; a failure here is
                ' reported as the device not being connected.
                bllkd.EnableChips(GSupportedChipType.Proxy.GetAllForAllCompanies)
                bllkd.SendAllAuthorizations()
            Catch e As Exception
                ShowError(MMessage.FindMessage(EUIDomain.EDomInit, EMsgInit.EKDNotConnected) & " - " & sPort & " : " & e.Message)
                GoTo ExitProg
            End Try


            ' A failure here is not fatal: the form still runs, and AllConnected depends on
            ' SkipGDta.
            InitGDtaAnd370Ok = ConnectGDtaAnd370()

            If InitGDtaAnd370Ok Then
                TraceGDtaConnectionStatus()
                Trace370ConnectionStatus()
            End If

            ' Cleared before unloading so that a later ShowError does not unload the splash a
            ' second time.
            _splashShown = False
            GU.UnloadSplash()

            _frmShow = New frmShow()

            If Not _FullScreen Then
                _frmShow.WindowState = FormWindowState.Normal
                _frmShow.FormBorderStyle = FormBorderStyle.Sizable
            End If

            ' Blocks until the form closes; Exit Sub then passes through Finally.
            Application.Run(_frmShow)
            Exit Sub

        Catch e As Exception
            If _splashShown Then
                GU.UnloadSplash()
            End If

            ShowError(e.ToString)
        Finally
            WriteTrace(GBasicCS.TraceLevel.Info, "GuiKDReader: End")

            ResourceFileManager.MyInstance.Dispose()
        End Try

        Exit Sub

ExitError:
        ' Falls through to ExitProg. ShowError has already cleared _splashShown, so the check
        ' there does nothing after this path.
        ShowError(GB.Error.ToString())

ExitProg:
        If _splashShown Then
            GU.UnloadSplash()
        End If
    End Sub

    ''' <summary>
    ''' Always replaces SavePools with a new list. "3, x,5,,0" gives [3, 5, 0], because
    ''' Integer.TryParse accepts surrounding spaces and skips text that is not a number.
    ''' </summary>
    Private Sub LoadSavePools(ByVal strSavePools As String)
        SavePools = New List(Of Integer)
        If String.IsNullOrWhiteSpace(strSavePools) Then
            Exit Sub
        End If

        Dim pool As Integer
        For Each s As String In strSavePools.Split(","c)
            If Not String.IsNullOrWhiteSpace(s) AndAlso Integer.TryParse(s, pool) Then
                SavePools.Add(pool)
            End If
        Next
    End Sub

    ''' <summary>
    ''' With SavePools [3, 5], pool 5 returns True while 0 or -1 returns False even if stored. Or
    ''' does not short-circuit, but neither side can throw.
    ''' </summary>
    Public Function IsPoolToSave(ByVal pool As Integer) As Boolean
        If SavePools Is Nothing Or pool <= 0 Then
            Return False
        Else
            Return SavePools.IndexOf(pool) >= 0
        End If
    End Function

    ''' <summary>
    ''' Steps run in order: DSN check, GGDta.Init, offline mode, then InitSD370. Only the DSN case
    ''' sets SkipGDta; the other failures leave it False, so AllConnected stays False.
    ''' </summary>
    Private Function ConnectGDtaAnd370() As Boolean
        Dim dsn As GDsn = GGDta.GetDatabaseConfigurator.GetDSN(GD.CompanyCode.Value)

        'Setup does not start service before GBS has been run once.
        'So if GDTA DSN not found, skip GDta
        If dsn Is Nothing OrElse dsn.Type <> GBasic.GDeclaration.EDBDriverType.EDBSQLServer Then
            WriteTrace(GBasicCS.TraceLevel.Info, "Skip Internet Sales Database (GDTA) init (DSN not found or not SQL Server)")
            SkipGDta = True
            Return False
        End If

        If Not GGDta.Init Then
            WriteTrace(GBasicCS.TraceLevel.Error, "Init Internet Sales Database (GDTA) connection error : " & GB.Error.ToString)
            Return False
        End If

        GGDta.SetManageOfflineMode(True)

        If Not GGSD370.InitSD370(GD.CompanyCode.Value) Then
            WriteTrace(GBasicCS.TraceLevel.Error, "Init Access Control Database (SD350) connection error : " & GB.Error.ToString)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' A bad format string such as "{0" is not thrown back to the caller; the raw format plus the
    ''' exception text is shown instead.
    ''' </summary>
    Public Sub ShowError(ByVal format As String, ByVal ParamArray args() As Object)
        Dim msg As String

        Try
            msg = String.Format(format, args)
        Catch e As Exception
            msg = format & " " & e.Message
        End Try

        ShowError(msg)
    End Sub

    ''' <summary>
    ''' The splash is cleared at most once, the message is always traced when tracing exists, and
    ''' the box appears only when ShowErrors is set.
    ''' </summary>
    Public Sub ShowError(ByVal msg As String)
        If _splashShown Then
            _splashShown = False
            GU.UnloadSplash()
        End If

        WriteTrace(GBasicCS.TraceLevel.Error, msg)

        If _ShowErrors Then
            MsgBox(msg, MsgBoxStyle.Critical)
        End If

    End Sub

    Public Sub WriteTrace(ByVal level As GBasicCS.TraceLevel, ByVal msg As String)
        ' Silently does nothing until Main creates _trace, as in the already-running check.
        If _trace Is Nothing Then Exit Sub
        _trace.Print(level, msg)
    End Sub

    ''' <summary>
    ''' Same fallback for a bad format string as the formatting ShowError.
    ''' </summary>
    Public Sub WriteTrace(ByVal level As GBasicCS.TraceLevel, ByVal format As String, ByVal ParamArray args() As Object)
        If _trace Is Nothing Then Exit Sub

        Dim msg As String

        Try
            msg = String.Format(format, args)
        Catch e As Exception
            msg = format & " " & e.Message
        End Try

        WriteTrace(level, msg)
    End Sub

    ''' <summary>
    ''' Nothing means the status has never been traced, so the first call always writes a line and
    ''' later calls write only on a change.
    ''' </summary>
    Private _lastConnectionStatusGSale As Boolean?
    Private _lastConnectionStatusGDta As Boolean?
    Private _lastConnectionStatus370 As Boolean?

    Public Sub TraceGSaleConnectionStatus()
        Dim isConnected As Boolean = IsGSaleConnected

        'If status unchanged since last time, don't trace
        If (Not _lastConnectionStatusGSale.HasValue OrElse isConnected <> _lastConnectionStatusGSale) Then
            WriteTrace(GBasicCS.TraceLevel.Info, "Shared database (GSale) connection : {0}", IIf(isConnected, "Up", "Down"))
            _lastConnectionStatusGSale = isConnected
        End If
    End Sub

    Public Sub TraceGDtaConnectionStatus()
        ' Nothing to report when the GDta and 370 setup failed or was skipped.
        If Not InitGDtaAnd370Ok Then
            Exit Sub
        End If

        Dim isConnected As Boolean = IsGDtaConnected

        'If status unchanged since last time, don't trace
        If (Not _lastConnectionStatusGDta.HasValue OrElse isConnected <> _lastConnectionStatusGDta) Then
            WriteTrace(GBasicCS.TraceLevel.Info, "Internet Sales Database (GDTA):  : {0}", IIf(isConnected, "Up", "Down"))
            _lastConnectionStatusGDta = isConnected
        End If
    End Sub

    Public Sub Trace370ConnectionStatus()
        If Not InitGDtaAnd370Ok Then
            Exit Sub
        End If

        Dim isConnected As Boolean = Is370Connected

        If (Not _lastConnectionStatus370.HasValue OrElse isConnected <> _lastConnectionStatus370) Then
            WriteTrace(GBasicCS.TraceLevel.Info, "Access Control Database (SD350) : {0}", IIf(isConnected, "Up", "Down"))
            _lastConnectionStatus370 = isConnected
        End If
    End Sub


    ''' <summary>
    ''' Stops at the first connection that fails to come back; the later connections wait for the
    ''' next call.
    ''' </summary>
    Public Sub ReconnectServers()
        If InitGDtaAnd370Ok Then
            If Not IsGDtaConnected Then
                If Not GGDta.ConnectDB Then
                    Exit Sub
                End If
            End If

            If Not Is370Connected Then
                If Not GGSD370.ConnectSD370 Then
                    Exit Sub
                End If
            End If
        End If

        'Reconnect GSale last since reconnection of GDTA is needed to access GSAle (read/save ticket reserved)
        If Not IsGSaleConnected Then
            If Not GSL.ConnectDB Then
                Exit Sub
            End If

            ' Retries pending reader log work only after GSale has just reconnected.
            ReaderLogManager.RetryPending()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the list on each call. A file path gives one entry; a folder gives its top-level
    ''' files grouped by extension in the listed order. A three-letter pattern such as "*.tif" also
    ''' matches ".tiff".
    ''' </summary>
    Public Sub InitWelcomePictureList()
        _WelcomePictures = New List(Of String)

        If String.IsNullOrEmpty(_PicturePath) Then
            Exit Sub
        End If

        If IO.File.Exists(_PicturePath) Then
            _WelcomePictures.Add(_PicturePath)
        ElseIf IO.Directory.Exists(_PicturePath) Then
            For Each extension As String In New String() {"jpg", "png", "gif", "bmp", "tif"}
                _WelcomePictures.AddRange(IO.Directory.GetFiles(_PicturePath, "*." & extension))
            Next
        End If

    End Sub

    ''' <summary>
    ''' The string default is parsed as opaque, falling back to white when it is not hex.
    ''' </summary>
    Private Function ReadBrush(ByVal key As String, ByVal defaultColor As String) As Brush
        Return ReadBrush(key, MakeColorFromString(defaultColor, False, Color.White))
    End Function

    Private Function ReadBrush(ByVal key As String, ByVal defaultColor As Color) As Brush
        Dim c As Color = ReadColor(key, defaultColor, False)

        ' ReadColor is called with alpha False, so a parsed INI value is always opaque; only a
        ' Color.Transparent default reaches the transparent brush.
        If c = Color.Transparent Then
            Return Brushes.Transparent
        End If

        Return New SolidBrush(c)
    End Function

    Private Function ReadColor(ByVal key As String, ByVal defaultColor As String, ByVal alpha As Boolean) As Color
        Return ReadColor(key, MakeColorFromString(defaultColor, alpha, Color.White), alpha)
    End Function

    Private Function ReadColor(ByVal key As String, ByVal defaultColor As Color, ByVal alpha As Boolean) As Color
        Dim scolor As String = ""

        ' A missing or empty key yields "", which fails to parse and returns the default colour.
        Config.ReadString("Param", key, "", scolor)

        Return MakeColorFromString(scolor, alpha, defaultColor)
    End Function

    Private Function MakeColorFromString(ByVal scolor As String, ByVal alpha As Boolean, ByVal defaultColor As Color) As Color
        Dim argb As UInt32

        ' Plain hex digits only: "#FF0000" or "0x..." fail to parse and return the default colour.
        If [UInt32].TryParse(scolor, NumberStyles.HexNumber, CultureInfo.CurrentCulture, argb) Then
            If Not alpha Then
                argb = argb Or &HFF000000UI
            End If

            Dim c As Int32
            ' Maps the unsigned value to the signed integer with the same bits: FF0F0F00 gives
            ' -(FFFFFFFF - FF0F0F00) - 1 = -15790336.
            If argb > Int32.MaxValue Then
                c = -(UInt32.MaxValue - argb) - 1
            Else
                c = CType(argb, Int32)
            End If

            Return Color.FromArgb(c)
        End If

        Return defaultColor
    End Function

    Private Function FindKeyDetector() As GPrinter
        Dim printer As GPrinter

        ' Returns the first match in GetAllPrinters order, ignoring devices that are not local.
        For Each printer In GPrinter.GetAllPrinters

            If printer.IsLocal Then
                Select Case printer.PrinterTypeCode
                    Case GDevice.GDeclaration.EPrinterType.EPrinterKeyDetector,
                        GDevice.GDeclaration.EPrinterType.EPrinterTorvoZoReader,
                        GDevice.GDeclaration.EPrinterType.EPrinterTorvoZoReaderV2,
                        GDevice.GDeclaration.EPrinterType.EPrinterTorvoZoReaderV3
                        Return printer
                End Select
            End If
        Next printer

        Return Nothing
    End Function

    Public Sub ShowMousePointer(ByVal bShow As Boolean)
        ' IIf returns an Object, so the 1 or 0 is converted back to Integer for ShowCursor.
        ShowCursor(CType(IIf(bShow = True, 1, 0), Integer))
    End Sub

    Public Function GetLocLabel(ByVal ticket As GData.GTicket) As String
        ' Looks up the French label and turns each "|" into a space, so "Day|Pass" becomes "Day
        ' Pass".
        Dim label As GLabelView = GTicket.FindBestLabel(ticket, GData.GDeclaration.EListLanguage.fr)

        Return label.Label.Replace("|", " ")
    End Function

End Module
