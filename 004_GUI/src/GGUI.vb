Imports System.Globalization

''' <summary>The GUI library's global object: every program reaches GGUI through GUIGlobal.GU.</summary>
Public Class GUIGlobal
    Private Shared ReadOnly _gu As New GGUI

    Public ReadOnly Property GU() As GGUI
        Get
            Return _gu
        End Get
    End Property
End Class

''' <summary>
''' What the programs' windows share: GUI's translated texts, the checks of the fields that the
''' user types (a field in error shows its label in red), the splash, about, confirmation, day,
''' print-list and folder windows, and mail.
''' </summary>
Public Class GGUI
    ''' <summary>What a masked date field (##/##/####) holds when nothing is typed in it.</summary>
    Public Const NODATE As String = "__/__/____"
    ''' <summary>What a masked time field (##:##:##) holds when nothing is typed in it.</summary>
    Public Const NOHOURMINSEC As String = "__:__:__"

    Private ReadOnly _translator As New GTranslator
    Private _splash As Form

    ''' <summary>Reads GUI's message file, G7Path\Message\GMGUI.mdb (GBasic must be initialised).</summary>
    Public Function Init() As Boolean
        Dim file As String = GBasic.GBGlobal.GB.G7Path & "\Message\GMGUI.mdb"
        If _translator.Messages.Init(file) Then Return True
        GBasic.GBGlobal.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.FileError) & " " & file, "GGUI", "Init")
        Return False
    End Function

    Public ReadOnly Property Translator() As GTranslator
        Get
            Return _translator
        End Get
    End Property

    ''' <summary>The grey of read-only cells.</summary>
    Public ReadOnly Property GGrey() As Color
        Get
            Return Color.FromArgb(224, 224, 224)
        End Get
    End Property

#Region "Field checks"
    ''' <summary>Shows Control (a field's label) in red when Valid is False, as usual otherwise; gives Valid back.</summary>
    Public Function IsFieldValid(ByVal Valid As Boolean, ByVal Control As Control) As Boolean
        Control.ForeColor = If(Valid, SystemColors.ControlText, Color.Red)
        Return Valid
    End Function

    Public Function IsDateFieldValid(ByVal Text As String) As Boolean
        Dim value As Date
        Return Date.TryParse(Text, CultureInfo.CurrentCulture, DateTimeStyles.None, value)
    End Function

    ''' <summary>Both dates valid and the start not after the end; both labels show the result.</summary>
    Public Function IsPeriodFieldValid(ByVal StartDate As String, ByVal EndDate As String, ByVal StartLabel As Control, ByVal EndLabel As Control) As Boolean
        Dim startValid As Boolean = IsFieldValid(IsDateFieldValid(StartDate), StartLabel)
        Dim endValid As Boolean = IsFieldValid(IsDateFieldValid(EndDate), EndLabel)
        If Not (startValid And endValid) Then Return False
        Dim inOrder As Boolean = CDate(StartDate) <= CDate(EndDate)
        IsFieldValid(inOrder, StartLabel)
        Return IsFieldValid(inOrder, EndLabel)
    End Function

    Public Function IsIntegerFieldValid(ByVal Text As String) As Boolean
        Dim value As Integer
        Return Integer.TryParse(Text, value)
    End Function

    Public Function IsDayFieldValid(ByVal Text As String) As Boolean
        Return IsInRange(Text, 1, 31)
    End Function

    Public Function IsMonthFieldValid(ByVal Text As String) As Boolean
        Return IsInRange(Text, 1, 12)
    End Function

    Public Function IsYearFieldValid(ByVal Text As String) As Boolean
        Return IsInRange(Text, 1, 9999)
    End Function

    ''' <summary>A time of day written as Format gives it (e.g. "00:00:00" for hours, minutes and seconds).</summary>
    Public Function IsTimeFieldValid(ByVal Text As String, ByVal Format As String) As Boolean
        Dim value As Date
        Dim pattern As String = If(Format.Split(":"c).Length = 3, "HH:mm:ss", "HH:mm")
        Return Date.TryParseExact(Text, pattern, CultureInfo.InvariantCulture, DateTimeStyles.None, value)
    End Function

    Private Shared Function IsInRange(ByVal Text As String, ByVal Low As Integer, ByVal High As Integer) As Boolean
        Dim value As Integer
        Return Integer.TryParse(Text, value) AndAlso value >= Low AndAlso value <= High
    End Function
#End Region

#Region "Windows"
    ''' <summary>Shows the program's splash window until UnloadSplash.</summary>
    Public Sub ShowSplash(ByVal Application As Object)
        UnloadSplash()
        _splash = New Form With {.FormBorderStyle = FormBorderStyle.FixedSingle, .ControlBox = False, .StartPosition = FormStartPosition.CenterScreen,
                                 .Size = New Size(360, 120), .ShowInTaskbar = False, .Text = ProgramName()}
        _splash.Controls.Add(New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, .Font = New Font(FontFamily.GenericSansSerif, 14),
                                             .Text = ProgramName() & vbCrLf & System.Windows.Forms.Application.ProductVersion})
        _splash.Show()
        _splash.Refresh()
    End Sub

    Public Sub UnloadSplash()
        If _splash Is Nothing Then Return
        _splash.Close()
        _splash = Nothing
    End Sub

    ''' <summary>Prints the text in the font, cut into pages, on the printer named (the default printer when Nothing).</summary>
    Public Shared Sub PrintText(ByVal Text As String, ByVal Font As Font, ByVal PrinterName As String, ByVal Landscape As Boolean)
        Dim lines() As String = Text.Replace(vbCrLf, vbLf).Split(CChar(vbLf))
        Dim nextLine As Integer = 0
        Using document As New Printing.PrintDocument
            If Not String.IsNullOrEmpty(PrinterName) Then document.PrinterSettings.PrinterName = PrinterName
            document.DefaultPageSettings.Landscape = Landscape
            AddHandler document.PrintPage,
                Sub(sender As Object, e As Printing.PrintPageEventArgs)
                    Dim y As Single = e.MarginBounds.Top
                    Do While nextLine < lines.Length AndAlso y + Font.GetHeight(e.Graphics) <= e.MarginBounds.Bottom
                        e.Graphics.DrawString(lines(nextLine), Font, Brushes.Black, e.MarginBounds.Left, y)
                        y += Font.GetHeight(e.Graphics)
                        nextLine += 1
                    Loop
                    e.HasMorePages = nextLine < lines.Length
                End Sub
            document.Print()
        End Using
    End Sub

    Public Sub ShowAbout(ByVal Application As Object)
        MsgBox(ProgramName() & vbCrLf & System.Windows.Forms.Application.ProductVersion & vbCrLf & System.Windows.Forms.Application.CompanyName, MsgBoxStyle.Information, ProgramName())
    End Sub

    ''' <summary>Asks Question with Yes, No and Cancel; Answer is the button pressed.</summary>
    Public Sub ShowConfirm(ByVal Owner As IWin32Window, ByVal Question As String, ByRef Answer As GDeclaration.EButtonOutput)
        Select Case MessageBox.Show(Owner, Question, ProgramName(), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            Case DialogResult.Yes
                Answer = GDeclaration.EButtonOutput.EBOutYes
            Case DialogResult.No
                Answer = GDeclaration.EButtonOutput.EBOutNo
            Case Else
                Answer = GDeclaration.EButtonOutput.EBOutCancel
        End Select
    End Sub

    ''' <summary>A calendar limited to StartDate..EndDate: Day is the day picked, Cancel tells the window was closed without one.</summary>
    Public Sub ShowDay(ByVal StartDate As GBasic.GBDate, ByVal EndDate As GBasic.GBDate, ByRef Day As GBasic.GBDate, ByRef Cancel As GBasic.GBBoolean)
        Using window As New Form With {.FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent, .MinimizeBox = False, .MaximizeBox = False,
                                       .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink, .Text = ProgramName()}
            Dim calendar As New MonthCalendar With {.MaxSelectionCount = 1, .MinDate = StartDate.Value.Date, .MaxDate = EndDate.Value.Date}
            AddHandler calendar.DateSelected, Sub() window.DialogResult = DialogResult.OK
            window.Controls.Add(calendar)
            Dim picked As Boolean = window.ShowDialog() = DialogResult.OK
            If Day Is Nothing Then Day = New GBasic.GBDate
            If Cancel Is Nothing Then Cancel = New GBasic.GBBoolean
            If picked Then Day.Value = calendar.SelectionStart.Date
            Cancel.Value = Not picked
        End Using
    End Sub

    ''' <summary>
    ''' Lists the reports of List to print: Command is the code of the one chosen ("" when the window
    ''' is closed), Destination the screen or the printer.
    ''' </summary>
    Public Sub ShowPrintList(ByVal List As GBasic.GCollectionGMessage, ByRef Destination As GReportViewer.DestinationEnum, ByRef Command As String, ByVal ShowDestination As Boolean, ByVal Title As String)
        Using window As New Form With {.FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent, .MinimizeBox = False, .MaximizeBox = False,
                                       .Size = New Size(380, 300), .Text = If(Title = "", ProgramName(), Title)}
            Dim reports As New ListBox With {.Dock = DockStyle.Fill, .DisplayMember = "Message"}
            For i As Integer = 1 To List.Count
                reports.Items.Add(List(i))
            Next
            If reports.Items.Count > 0 Then reports.SelectedIndex = 0
            Dim bottom As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft}
            Dim ok As New Button With {.Text = _translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGGUIDMOK), .DialogResult = DialogResult.OK}
            Dim cancel As New Button With {.Text = _translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.GCancel), .DialogResult = DialogResult.Cancel}
            Dim toPrinter As New CheckBox With {.Text = "Printer", .AutoSize = True, .Visible = ShowDestination,
                                                .Checked = Destination = GReportViewer.DestinationEnum.CRPEDestinationPrinter}
            bottom.Controls.AddRange(New Control() {cancel, ok, toPrinter})
            window.Controls.Add(reports)
            window.Controls.Add(bottom)
            window.AcceptButton = ok
            window.CancelButton = cancel
            AddHandler reports.DoubleClick, Sub() window.DialogResult = DialogResult.OK
            Command = ""
            If window.ShowDialog() = DialogResult.OK AndAlso reports.SelectedItem IsNot Nothing Then
                Command = CStr(CType(reports.SelectedItem, GBasic.GMessage).Code)
                Destination = If(toPrinter.Checked, GReportViewer.DestinationEnum.CRPEDestinationPrinter, GReportViewer.DestinationEnum.CRPEDestinationWindow)
            End If
        End Using
    End Sub

    ''' <summary>Lets the user pick a folder (Title above the tree, starting at Folder): the folder, or "" when none is picked.</summary>
    Public Shared Function ShowFolders(ByVal Title As String, ByVal Folder As String) As String
        Using dialog As New FolderBrowserDialog With {.Description = Title, .SelectedPath = Folder}
            If dialog.ShowDialog() = DialogResult.OK Then Return dialog.SelectedPath
        End Using
        Return ""
    End Function

    ''' <summary>Lets the user pick a picture file starting at Path: True when Path changed.</summary>
    Public Shared Function PicBrowser(ByRef Path As String) As Boolean
        Using dialog As New OpenFileDialog With {.FileName = Path, .Filter = "Pictures|*.bmp;*.jpg;*.jpeg;*.gif;*.png;*.ico|*.*|*.*"}
            If dialog.ShowDialog() <> DialogResult.OK OrElse dialog.FileName = Path Then Return False
            Path = dialog.FileName
            Return True
        End Using
    End Function

    Private Shared Function ProgramName() As String
        Return System.Windows.Forms.Application.ProductName
    End Function
#End Region

    ''' <summary>
    ''' Sends a mail through the SMTP server that Param names (port, SSL, login when a user is
    ''' given): to, cc and bcc lists separated by ';' or ',', the attachment when its file exists.
    ''' A failure is recorded as GBasic's error; the result tells whether the mail left.
    ''' </summary>
    Public Shared Function SendToEMail(ByVal Param As MSMailParam) As Boolean
        Try
            Using message As New Net.Mail.MailMessage
                message.From = New Net.Mail.MailAddress(Param.MSMail_From)
                AddAddresses(message.To, Param.MSMail_ToList)
                AddAddresses(message.CC, Param.MSMail_ccList)
                AddAddresses(message.Bcc, Param.MSMail_bccList)
                message.Subject = Param.MSMail_Subject
                message.Body = Param.MSMail_Message
                If Not String.IsNullOrEmpty(Param.MSMail_AttachmentName) AndAlso IO.File.Exists(Param.MSMail_AttachmentName) Then
                    message.Attachments.Add(New Net.Mail.Attachment(Param.MSMail_AttachmentName))
                End If
                If Param.MSMail_DeliveryNotification Then
                    message.DeliveryNotificationOptions = Net.Mail.DeliveryNotificationOptions.OnSuccess Or Net.Mail.DeliveryNotificationOptions.OnFailure
                End If
                Using client As New Net.Mail.SmtpClient(Param.MSMail_Server)
                    If Param.MSMail_Port > 0 Then client.Port = Param.MSMail_Port
                    client.EnableSsl = Param.MSMail_SSL
                    If Not String.IsNullOrEmpty(Param.MSMail_User) Then client.Credentials = New Net.NetworkCredential(Param.MSMail_User, Param.MSMail_Password)
                    client.Send(message)
                End Using
            End Using
            Return True
        Catch ex As Exception
            GBasic.GBGlobal.GB.Error.InitWithString(ex.Message, GBasic.GDeclaration.EErrorLevel.ELError, "GGUI", "SendToEMail", Param.MSMail_Server)
            Return False
        End Try
    End Function

    Private Shared Sub AddAddresses(ByVal Addresses As Net.Mail.MailAddressCollection, ByVal List As String)
        If String.IsNullOrEmpty(List) Then Return
        For Each address As String In List.Split(";"c, ","c)
            If address.Trim() <> "" Then Addresses.Add(address.Trim())
        Next
    End Sub

    ''' <summary>GUI's texts, read from its message file.</summary>
    Public Class GTranslator
        Private Const GlobalDomain As Integer = 0
        Private Const DayDomain As Integer = 1
        Private Const MonthDomain As Integer = 2
        Friend ReadOnly Messages As New GBasic.GMMessage

        Public Function GetGlobalMessage(ByVal Message As GDeclaration.EGGUIDglobalMessages) As String
            Return Messages.FindMessage(GlobalDomain, Message)
        End Function

        Public Function GetDayLabel(ByVal Day As GDeclaration.EGUIDaylabel) As String
            Return Messages.FindMessage(DayDomain, Day)
        End Function

        Public Function GetMonthLabel(ByVal Month As GDeclaration.EGUIMonthLabel) As String
            Return Messages.FindMessage(MonthDomain, Month)
        End Function
    End Class
End Class
