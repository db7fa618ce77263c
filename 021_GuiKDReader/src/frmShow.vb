' Runs a full-window kiosk display that shows a welcome slideshow until a keycard is presented,
' then shows that card's permissions one after another. A timer tick drives everything: DoTimer
' checks for guest data to transfer, retries lost server connections, reads the card and sets the
' show state. OnPaint then redraws the whole window from that state. All text sits in horizontal
' bands given on a 600-pixel-high design layout and scaled to the window by TransformY. Each
' string gets the largest of a fixed set of fonts that fits its band.
Imports GPlApplication
Imports GKDLibCS
Imports GUI.GGUI
Public Class frmShow
    ''' <summary>
    ''' Result of one reader poll; NoKC also covers every read error, and SameKC means the card
    ''' already held in _currentKC is still on the reader.
    ''' </summary>
    Enum EReadKC
        NoKC
        SameKC
        OK
    End Enum
    ''' <summary>
    ''' Time the current card was first read; DoTimer divides the time elapsed since then by
    ''' _PermissionDelay to know which permission to show.
    ''' </summary>
    Dim _dtLastKeycard As Date
    ''' <summary>
    ''' Becomes True once each permission of the current card has had its turn, which is what lets
    ''' the screen go back to the welcome state after the card is removed.
    ''' </summary>
    Dim _allPermissionsShown As Boolean

    Dim _dtLastBackgroundImage As Date
    Enum ShowState
        Welcome
        Message
        Permission
    End Enum
    Dim _dtLastWelcomeMessage As Date
    Dim _currentKC As RFDataCarrier
    ''' <summary>
    ''' Index into _permissions that OnPaint draws while in the Permission state; it is only set
    ''' once a card has at least one permission.
    ''' </summary>
    Dim _selectedPermission As Integer = -1
    Dim _permissions As New List(Of PermissionData)
    ''' <summary>
    ''' Starts at -1 so the first advance in SelectNextbackgroundImage lands on picture 0.
    ''' </summary>
    Dim _indexBackground As Integer = -1
    ''' <summary>
    ''' Starts at -1 so the first SelectNextWelcomeMessage call lands on message 0.
    ''' </summary>
    Dim _indexMessage As Integer = -1
    ''' <summary>
    ''' Ordered from largest to smallest, which ChooseFont relies on to return the biggest font that
    ''' fits.
    ''' </summary>
    Dim _fonts() As Font
    ''' <summary>
    ''' Set at the end of Load so that OnPaint draws nothing before the fonts and the welcome
    ''' rectangle exist.
    ''' </summary>
    Dim _loaded As Boolean
    Dim _dtCheckDG As Date
    Dim _dtCheckServer As Date
    ''' <summary>
    ''' Starts True so that the first loss of connection records when the outage began, rather than
    ''' retrying at once.
    ''' </summary>
    Dim _lastAllConnected As Boolean = True
    ''' <summary>
    ''' Guards against a second tick running DoTimer while one is still in progress.
    ''' </summary>
    Dim _insideTimer As Boolean
    Dim _showState As ShowState
    Dim _messageValue As String
    Dim _messageLocation As PointF
    Dim RcWelcome As RectangleF
    Dim _random As New Random

    ''' <summary>
    ''' Escape asks for confirmation before closing, because the kiosk window has no other visible
    ''' way out.
    ''' </summary>
    Private Sub frmMain_KeyDown(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            If MessageBox.Show(MMessage.FindMessage(0, CInt(EMsgMain.msgQuit)), Me.Text, MessageBoxButtons.YesNo) = DialogResult.Yes Then
                Me.Close()
            End If
            Exit Sub
        End If
    End Sub

    Private Sub frmShow_KeyUp(ByVal sender As Object, ByVal e As Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        ' Print Screen (without Alt) on a permission screen prints the report; with Ctrl or Shift
        ' held it opens the report in a text editor instead.
        If (e.KeyCode = Keys.PrintScreen) And Not e.Alt Then
            If _showState = ShowState.Permission Then PrintPermission(e.Control Or e.Shift)
        End If
    End Sub

    Private Sub frmShow_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Icon = GGPLApplication_definst.GetApplicationIcon(GPLApplication.ApplicationEnum.KDReader)
        Me.Text = GGPLApplication_definst.GetApplicationTitle(GPLApplication.ApplicationEnum.KDReader)

        ' Double buffering with user painting avoids flicker, since the whole window is redrawn on
        ' every tick.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint, True)
        Me.UpdateStyles()

        ' The client size is set before GenerateRectWelcome, because that method and every band
        ' size are scaled from ClientSize.
        If Not GGlobal._FullScreen Then Me.ClientSize = New System.Drawing.Size(GGlobal._WindowWidth, GGlobal._WindowHeight)
        GenerateRectWelcome()
        InitFonts()
        Me.BackgroundImageLayout = ImageLayout.None
        Me.SelectNextbackgroundImage()
        _loaded = True
    End Sub

    Private Sub SelectNextbackgroundImage()
        Dim path As String
        Dim ex As Exception
        If GGlobal._WelcomePictures.Count = 0 Then Exit Sub
        If Me.BackgroundImage Is Nothing OrElse _
            Date.Now.Subtract(_dtLastBackgroundImage).TotalMilliseconds > _PictureTime * 1000 Then
            _indexBackground += 1
            If _indexBackground >= _WelcomePictures.Count Then
                InitWelcomePictureList()
                If _WelcomePictures.Count = 0 Then
                    Exit Sub
                End If
                _indexBackground = 0
            End If
            _dtLastBackgroundImage = Date.Now
            SelectNextWelcomeMessage()
            path = _WelcomePictures.Item(_indexBackground)

            Try
                Dim oldImage As Image = Me.BackgroundImage
                Me.BackgroundImage = GBasicCS.Tool.BitmapFromFile(path)
                If oldImage IsNot Nothing AndAlso oldImage IsNot _BackgroundPicture Then oldImage.Dispose()
            Catch ex
                WriteTrace(GBasicCS.TraceLevel.Error, "Error Setting BackgroundImage <{0}> : {1}", path, ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The timer starts only once the form is visible, so the first DoTimer never runs against a
    ''' window that has not been shown.
    ''' </summary>
    Private Sub frmShow_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Me.tmrMain.Start()
        Me.BackColor = GGlobal._BackgroundColor
        If _FullScreen Then ShowMousePointer(False)
        _showState = ShowState.Welcome
    End Sub

    Private Sub frmShow_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        If _FullScreen Then ShowMousePointer(True)
        ' The card reader object is released when the window closes.
        If bllkd IsNot Nothing Then bllkd.Dispose()
    End Sub

    ''' <summary>
    ''' Invalidate after each pass keeps the clock line and the rotating content current even when
    ''' the state has not changed.
    ''' </summary>
    Private Sub tmrMain_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrMain.Tick
        If _insideTimer Then Exit Sub
        _insideTimer = True
        Try
            DoTimer()
            Me.Invalidate()
        Finally
            _insideTimer = False
        End Try
    End Sub

    ''' <summary>
    ''' One polling pass. It handles, in this order: a guest data transfer (checked at most every 10
    ''' seconds, and it ends the pass), server reconnection, then the card read and the choice of
    ''' what to show.
    ''' </summary>
    Private Sub DoTimer()
        Dim readResult As EReadKC
        Dim num As Integer
        Dim bGuestData As Boolean

        If Date.Now.Subtract(_dtCheckDG).TotalSeconds > 10 Then
            _dtCheckDG = Date.Now
            bGuestData = IsDataToReceiveRemovable()
            ' The transfer blocks the UI thread, so Refresh is used to paint the status message at
            ' once instead of waiting for the next paint.
            If bGuestData OrElse IsDataToReceiveWorktrans() Then
                _currentKC = Nothing
                DisplayMessage(MMessage.FindMessage(0, CInt(MMessage.Texts.TransferingGuestData)))
                Me.Refresh()
                ReceiveData()
                If bGuestData Then
                    DisplayMessage(MMessage.FindMessage(0, CInt(MMessage.Texts.YouCanUnplugKeyholder)))
                    Me.Refresh()
                    WaitDriveIsRemoved(30)
                End If
                _showState = ShowState.Welcome
                Return
            End If
        End If
        If Not AllConnected Then
            ' On the first tick after losing a connection, the outage clock starts, so the
            ' reconnect is first tried _CheckServerDelay seconds later and then again every
            ' _CheckServerDelay seconds.
            If _lastAllConnected Then _dtCheckServer = Date.Now
            If Date.Now.Subtract(_dtCheckServer).TotalSeconds > _CheckServerDelay Then
                ShowMessageImmediate(MMessage.FindMessage(0, CInt(MMessage.Texts.ReconnectingToServer)))
                GGlobal.ReconnectServers()
                _dtCheckServer = Date.Now
                GGlobal.TraceGSaleConnectionStatus()
                GGlobal.TraceGDtaConnectionStatus()
                GGlobal.Trace370ConnectionStatus()
            End If
        End If
        _lastAllConnected = AllConnected
        readResult = ReadKC()
        If readResult = EReadKC.OK Then
            WriteTrace(GBasicCS.TraceLevel.Verbose, "Keycard read OK : {0}", _currentKC.Descriptor.ToStringWithLuhnNumber)

            ' A new card replaces the slideshow picture with the shared background picture, which
            ' must not be disposed because it is reused.
            Dim oldImage As Image = Me.BackgroundImage
            Me.BackgroundImage = _BackgroundPicture
            If oldImage IsNot Nothing AndAlso oldImage IsNot _BackgroundPicture Then oldImage.Dispose()
            _dtLastKeycard = Date.Now
            _allPermissionsShown = False
            _permissions = ReadPermissions(_currentKC)
            ' With no permissions, the message shown depends on the server state: "no permission"
            ' when GDta is skipped or reachable, otherwise a keycard error, since the permissions
            ' could not be checked.
            If _permissions.Count = 0 Then
                If SkipGDta Or IsGDtaConnected Then
                    DisplayMessage(MMessage.FindMessage(0, CInt(MMessage.Texts.NoPermission)))
                Else
                    DisplayMessage(MMessage.FindMessage(0, CInt(MMessage.Texts.ErrorOnKeycard)))
                End If
                Exit Sub
            End If
            _selectedPermission = 0
            _showState = ShowState.Permission
            Exit Sub
        ElseIf readResult = EReadKC.SameKC Or (_currentKC IsNot Nothing And Not _allPermissionsShown) Then
            ' For example, with _PermissionDelay 3 and three permissions, 7 s after the read num =
            ' 2 and the third permission shows; at 10 s num = 3, so all are marked shown and the
            ' display wraps to permission 0.
            num = Math.Floor(Date.Now.Subtract(_dtLastKeycard).TotalMilliseconds / (_PermissionDelay * 1000))
            If _permissions.Count = 0 Then
                ' For a card with no permissions, its message stays for one full _PermissionDelay
                ' period before it counts as shown.
                _allPermissionsShown = (num > 0)
            ElseIf num >= _permissions.Count Then
                _allPermissionsShown = True
                _selectedPermission = num Mod _permissions.Count
            Else
                _selectedPermission = num
            End If
            ' A card still on the reader keeps cycling through its permissions forever. A removed
            ' card only falls through to the welcome screen once every permission has been shown.
            If readResult = EReadKC.SameKC Or Not _allPermissionsShown Then Exit Sub
        End If
        ' Reached when no card is present and nothing is left to show, so the display returns to
        ' the slideshow.
        _currentKC = Nothing
        _showState = ShowState.Welcome
        SelectNextbackgroundImage()
    End Sub

    ''' <summary>
    ''' Reads only the card descriptor. Two reads count as the same card when both the chip id and
    ''' the serial number match. NoKC leaves _currentKC untouched; DoTimer decides when to clear it.
    ''' </summary>
    Private Function ReadKC() As EReadKC
        Dim kc As RFDataCarrier
        Try
            kc = bllkd.ReadDataCarrier(ReadingUnit.Street, ReadFlags.OnlyDescriptor)
        Catch ex As BLLException
            If ex.BllError = BLLExceptionEnum.ReadNoDataCarrier Then
                Return EReadKC.NoKC
            End If
            Return EReadKC.NoKC
        Catch ex2 As Exception
            Return EReadKC.NoKC
        End Try
        If _currentKC IsNot Nothing AndAlso
            (_currentKC.Descriptor.ChipId = kc.Descriptor.ChipId And
            _currentKC.Descriptor.SerialNumber = kc.Descriptor.SerialNumber) Then
            Return EReadKC.SameKC
        Else
            _currentKC = kc
            Return EReadKC.OK
        End If
    End Function

    ''' <summary>
    ''' Refresh paints right away, for use in the middle of a blocking step such as a server
    ''' reconnect.
    ''' </summary>
    Sub ShowMessageImmediate(ByVal msg As String)
        DisplayMessage(msg)
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Each band property is rebuilt on every call from its design Y limits, so it follows the
    ''' current ClientSize.
    ''' </summary>
    Private ReadOnly Property RcCashDesk As RectangleF
        Get
            Return MkRect(YTCashDesk, YBCashDesk)
        End Get
    End Property
    Private ReadOnly Property RcKeycardSerial As RectangleF
        Get
            Return MkRect(YTKeycardSerial, YBKeycardSerial)
        End Get
    End Property
    Private ReadOnly Property RcIssuer As RectangleF
        Get
            Return MkRect(YTIssuer, YBIssuer)
        End Get
    End Property
    Private ReadOnly Property RcTicket As RectangleF
        Get
            Return MkRect(YTicket, YValidity)
        End Get
    End Property
    Private ReadOnly Property RcValidity As RectangleF
        Get
            Return MkRect(YValidity, YLastUsage)
        End Get
    End Property
    Private ReadOnly Property RcLastUsage As RectangleF
        Get
            Return MkRect(YLastUsage, YConso)
        End Get
    End Property
    Private ReadOnly Property RcConso As RectangleF
        Get
            ' The consumption table is indented 20 pixels from the left edge, because its columns
            ' are left-aligned.
            Return MkRectWithXOffset(YConso, YAnnounceOther, 20)
        End Get
    End Property

    Private ReadOnly Property RcAnnounceOther As RectangleF
        Get
            Return MkRect(YAnnounceOther, YDateTime)
        End Get
    End Property
    Private ReadOnly Property RcDateTime As RectangleF
        Get
            Return MkRect(YDateTime, YMaxValue)
        End Get
    End Property
    Private ReadOnly Property RcMessage As RectangleF
        Get
            Return New RectangleF(0,
                                  TransformY(YMessage),
                                  Me.ClientSize.Width,
                                  TransformY(HMessage))
        End Get
    End Property

    ''' <summary>
    ''' Design values refer to a 600-pixel-high client area; for example, on a 768-pixel-high window
    ''' a design value of 100 becomes 128.
    ''' </summary>
    Private Function TransformY(ByVal value As Integer) As Single
        If Me.ClientSize.Height = 600 Then Return value
        Return (value * Me.ClientSize.Height / 600)
    End Function

    Private Function MkRect(ByVal yStart As Integer, ByVal yEnd As Integer) As RectangleF
        Return New RectangleF(0,
                              TransformY(yStart),
                              Me.ClientSize.Width,
                              TransformY(yEnd - yStart))
    End Function
    Private Function MkRectWithXOffset(ByVal yStart As Integer, ByVal yEnd As Integer, ByVal xoffset As Integer) As RectangleF
        Return New RectangleF(xoffset,
                              TransformY(yStart),
                              Me.ClientSize.Width - xoffset,
                              TransformY(yEnd - yStart))
    End Function

    Private Sub InitFonts()
        _fonts = {New Font(GGlobal._FontFace, 36, FontStyle.Bold),
                  New Font(GGlobal._FontFace, 28, FontStyle.Bold),
                  New Font(GGlobal._FontFace, 24, FontStyle.Bold),
                  New Font(GGlobal._FontFace, 20, FontStyle.Bold),
                  New Font(GGlobal._FontFace, 18, FontStyle.Bold),
                  New Font(GGlobal._FontFace, 16, FontStyle.Bold),
                  New Font(GGlobal._FontFace, 12, FontStyle.Bold)}
    End Sub

    Private ReadOnly Property _smallestFont As Font
        Get
            Return _fonts(_fonts.Length - 1)
        End Get
    End Property
    Private ReadOnly Property _biggestFont As Font
        Get
            Return _fonts(0)
        End Get
    End Property
    ''' <summary>
    ''' Walks the fonts from largest to smallest and returns the first one whose measured text fits
    ''' inside rc. A font taller than maxFont is skipped. When nothing fits, or the text is empty,
    ''' the smallest font is returned even if it overflows.
    ''' </summary>
    Private Function ChooseFont(ByVal gr As Graphics, ByVal s As String, ByVal rc As RectangleF, ByVal maxFont As Font) As Font
        If String.IsNullOrEmpty(s) Then Return _smallestFont
        For Each ft As Font In _fonts
            If ft.Height > rc.Height Then Continue For
            If maxFont Is Nothing OrElse ft.Height <= maxFont.Height Then
                Dim siz As SizeF = gr.MeasureString(s, ft)
                If siz.Height <= rc.Height AndAlso siz.Width <= rc.Width Then Return ft
            End If
        Next
        Return _smallestFont
    End Function
    ''' <summary>
    ''' Passes each text through the single-text overload with the result so far as the cap. The
    ''' font only ever shrinks, so the final font fits every text; with no texts, the cap itself is
    ''' returned.
    ''' </summary>
    Private Function ChooseFont(ByVal gr As Graphics, ByVal texts As String(), ByVal rc As RectangleF, ByVal maxFont As Font) As Font
        If maxFont Is Nothing Then maxFont = _biggestFont
        If texts Is Nothing OrElse texts.Length = 0 Then Return maxFont
        For Each s As String In texts
            If String.IsNullOrEmpty(s) Then Continue For
            maxFont = ChooseFont(gr, s, rc, maxFont)
        Next
        Return maxFont
    End Function

    Private ReadOnly Property AlignCenter As StringFormat
        Get
            Return MkStringFormat(StringAlignment.Center, StringAlignment.Center)
        End Get
    End Property

    Private Function MkStringFormat(ByVal alignment As StringAlignment, ByVal lineAlignment As StringAlignment) As StringFormat
        Dim sf As New StringFormat
        sf.Alignment = alignment
        sf.LineAlignment = lineAlignment
        Return sf
    End Function
    ''' <summary>
    ''' Draws the text in the largest font that fits rc on its own.
    ''' </summary>
    Private Sub DrawString(ByVal gr As Graphics, ByVal s As String, ByVal brush As Brush, ByVal rc As RectangleF, ByVal alignment As StringAlignment, ByVal lineAlignment As StringAlignment)
        Dim ft As Font
        If String.IsNullOrEmpty(s) Then Exit Sub
        ft = ChooseFont(gr, s, rc, Nothing)
        DrawString(gr, s, ft, brush, rc, alignment, lineAlignment)
    End Sub

    Private Sub DrawString(ByVal gr As Graphics, ByVal s As String, ByVal ft As Font, ByVal brush As Brush, ByVal rc As RectangleF, ByVal alignment As StringAlignment, ByVal lineAlignment As StringAlignment)
        Dim sf As StringFormat
        If String.IsNullOrEmpty(s) Then Exit Sub
        sf = MkStringFormat(alignment, lineAlignment)
        gr.DrawString(s, ft, brush, rc, sf)
        sf.Dispose()
    End Sub
    ''' <summary>
    ''' The background box is the measured text size centred in rc, whatever the alignment arguments
    ''' are. A Transparent background colour draws no box.
    ''' </summary>
    Private Sub DrawStringWithBackground(ByVal gr As Graphics, ByVal s As String, ByVal foreBrush As Brush, ByVal backColor As Color, ByVal rc As RectangleF, ByVal alignment As StringAlignment, ByVal lineAlignment As StringAlignment)
        Dim ft As Font
        Dim sf As StringFormat
        If String.IsNullOrEmpty(s) Then Exit Sub
        ft = ChooseFont(gr, s, rc, Nothing)
        If backColor <> Color.Transparent Then
            Dim siz As SizeF = gr.MeasureString(s, ft)
            Using backBrush As New SolidBrush(backColor)
                gr.FillRectangle(backBrush,
                                 CenterRectangleF(rc, siz))
            End Using
        End If
        sf = MkStringFormat(alignment, lineAlignment)
        gr.DrawString(s, ft, foreBrush, rc, sf)
        sf.Dispose()
    End Sub

    ''' <summary>
    ''' For example, rc 800 wide and 100 high with text 300 by 40 gives a box starting 250 pixels
    ''' from the left and 30 pixels down.
    ''' </summary>
    Private Function CenterRectangleF(ByVal rc As RectangleF, ByVal siz As SizeF) As RectangleF
        Dim left As Single
        Dim top As Single
        left = (rc.Width - siz.Width) / 2
        top = (rc.Height - siz.Height) / 2
        Return New RectangleF(rc.Left + left,
                              rc.Top + top,
                              siz.Width,
                              siz.Height)
    End Function

    ''' <summary>
    ''' Draws each text on its own line in one shared font, with the block of lines centred
    ''' vertically in rc.
    ''' </summary>
    Private Sub DrawStrings(ByVal gr As Graphics, ByVal texts As String(), ByVal brush As Brush, ByVal rc As RectangleF, ByVal alignment As StringAlignment)
        If texts Is Nothing OrElse texts.Length = 0 Then Exit Sub
        Dim ft As Font
        Dim line1 As Integer
        Dim siz As SizeF
        Dim numLines As Integer
        Dim rcs() As RectangleF
        Dim rc0 As RectangleF

        numLines = texts.Length
        rcs = DivideRectHorizontally(rc, numLines)
        ft = ChooseFont(gr, texts, rcs(0), Nothing)
        ' This only happens when not even the smallest font fits a line. For example, rc 30 high
        ' with three texts and a 19-pixel font gives numLines = 1, and only the first text is
        ' drawn.
        If ft.Height * numLines > rc.Height Then
            numLines = CInt(Math.Floor(rc.Height / ft.Height))
            If numLines = 0 Then numLines = 1
        End If
        siz = New SizeF(rc.Width, ft.Height * numLines)
        rc0 = CenterRectangleF(rc, siz)
        rcs = DivideRectHorizontally(rc0, numLines)
        For line1 = 0 To numLines - 1
            DrawString(gr, texts(line1), ft, brush, rcs(line1), alignment, StringAlignment.Center)
        Next
    End Sub

    Private Sub DrawMainPermission(ByVal gr As Graphics, ByVal pdata As PermissionData)
        Dim brush As Brush
        Dim s As String

        ' The card serial and issuer lines are drawn only when the layout has a ticket band and
        ' those bands have height.
        If YTicket <> 0 And RcKeycardSerial.Height > 0 Then
            DrawString(gr,
                       _currentKC.Descriptor.ToStringWithLuhnNumber,
                       _brushPermission,
                       RcKeycardSerial,
                       StringAlignment.Center,
                       StringAlignment.Center)
        End If
        If Not String.IsNullOrWhiteSpace(pdata.IssuerCompanyLabel) And
            YTicket <> 0 And RcIssuer.Height > 0 Then
            s = MMessage.FindMessage(0, CInt(MMessage.Texts.Issuer)) & " " & pdata.IssuerCompanyLabel
            DrawString(gr,
                       s,
                       _brushPermission,
                       RcIssuer,
                       StringAlignment.Center,
                       StringAlignment.Center)
        End If
        DrawStrings(gr,
                    pdata.MainAndLinkTickets,
                    _brushPermission,
                    RcTicket,
                    StringAlignment.Center)

        ' The validity text is coloured by the permission's validity.
        If pdata.IsValid Then
            brush = _brushValidityOk
        Else
            brush = _brushValidityBad
        End If
        DrawString(gr,
                   pdata.strValidity,
                   brush,
                   RcValidity,
                   StringAlignment.Center,
                   StringAlignment.Center)

        DrawString(gr,
                   pdata.strLastUsage,
                   _brushPermission,
                   RcLastUsage,
                   StringAlignment.Center,
                   StringAlignment.Center)
        Dim rcsplit() As RectangleF
        Dim colNames() As String
        Dim colValues() As String
        Dim iPrestation As Integer

        ' Consumptions are shown only for a valid permission that has any: names in the left three
        ' quarters, values in the right quarter, one line per entry so each value sits beside its
        ' name.
        If pdata.IsValid And pdata.Conso IsNot Nothing AndAlso pdata.Conso.Count > 0 Then
            rcsplit = DivideRectVertically(RcConso, 0.75)
            ReDim colNames(pdata.Conso.Count - 1)
            ReDim colValues(pdata.Conso.Count - 1)
            For iPrestation = 0 To pdata.Conso.Count - 1
                colNames(iPrestation) = pdata.Conso(iPrestation).Name
                colValues(iPrestation) = pdata.Conso(iPrestation).Value
            Next
            DrawStrings(gr, colNames, _brushPermission, rcsplit(0), StringAlignment.Near)
            DrawStrings(gr, colValues, _brushPermission, rcsplit(1), StringAlignment.Near)
        End If
    End Sub

    Private Sub DrawOtherPermissions(ByVal gr As Graphics)
        Dim s As String
        ' The "other permissions" counter appears only when the card has two or more permissions,
        ' and it counts from 1, as in "2 / 3".
        If _permissions Is Nothing OrElse _permissions.Count < 2 Then Exit Sub
        s = MMessage.FindMessage(0, CInt(MMessage.Texts.OtherPermissions)) &
            String.Format(" {0} / {1}", _selectedPermission + 1, _permissions.Count)
        DrawString(gr,
                   s,
                   _brushPermission,
                   RcAnnounceOther,
                   StringAlignment.Center,
                   StringAlignment.Center)
    End Sub

    Private Sub DrawWelcomeMessage(ByVal gr As Graphics)
        Dim s As String
        If _WelcomeMessages.Count = 0 Then Exit Sub
        ' _dtLastWelcomeMessage starts at the earliest date, so the first call always selects
        ' message 0 before _indexMessage is used.
        If Date.Now.Subtract(_dtLastWelcomeMessage).TotalMilliseconds > _WelcomeMessageTime * 1000 Then
            SelectNextWelcomeMessage()
        End If
        s = _WelcomeMessages.Item(_indexMessage)
        DrawStringWithBackground(gr,
                                 s,
                                 _brushWelcomeMessage,
                                 _backColorWelcomeMessage,
                                 RcWelcome,
                                 StringAlignment.Center,
                                 StringAlignment.Center)
    End Sub

    Private Sub SelectNextWelcomeMessage()
        If _WelcomeMessages.Count = 0 Then Exit Sub
        ' Each new message also gets a new random position.
        GenerateRectWelcome()
        _indexMessage = (_indexMessage + 1) Mod _WelcomeMessages.Count
        _dtLastWelcomeMessage = Date.Now
    End Sub


    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim gr As Graphics
        Dim msg As String

        ' Called with Nothing, this method creates its own Graphics and disposes it at the end.
        If Not _loaded Then Exit Sub
        If e IsNot Nothing Then
            gr = e.Graphics
        Else
            gr = Me.CreateGraphics
        End If
        msg = Date.Now.ToString("dddd d MMMM yyyy - HH:mm")
        ' One mark per server, "." when connected and "!" when not, for GSale and, unless GDta is
        ' skipped, for GDta; 370 adds a "!" only when it is down. For example, GSale up with GDta
        ' and 370 down gives ".!!".
        If Not GGlobal.AllConnected Then
            msg = msg & " - " & GGlobal.MMessage.FindMessage(0, CInt(GBasicCS.Tool.MessagesGlobal.Servers)) & " "
            If GGlobal.IsGSaleConnected Then
                msg &= "."
            Else
                msg &= "!"
            End If
            If Not GGlobal.SkipGDta Then
                If GGlobal.IsGDtaConnected Then
                    msg &= "."
                Else
                    msg &= "!"
                End If
                If Not GGlobal.Is370Connected Then
                    msg &= "!"
                End If
            End If
        End If
        DrawStringWithBackground(gr, msg, _brushDateTime, _backColorDateTime, RcDateTime, StringAlignment.Center, StringAlignment.Center)
        ' The cash desk line appears only when a cash desk is set and the layout gives it a band.
        If Not CashDesk Is Nothing And YTicket <> 0 And RcCashDesk.Height > 0 Then
            DrawStringWithBackground(gr, CashDesk.Label.Value, _brushCashDesk, _backColorCashDesk, RcCashDesk, StringAlignment.Center, StringAlignment.Center)
        End If
        Select Case _showState
            Case ShowState.Welcome
                DrawWelcomeMessage(gr)
            Case ShowState.Message
                DrawString(gr, _messageValue, _brushMessage, RcMessage, StringAlignment.Center, StringAlignment.Center)
            Case ShowState.Permission
                ' _selectedPermission is always within range here, because the Permission state is
                ' only entered after the list is checked to be non-empty.
                DrawMainPermission(gr, _permissions.Item(_selectedPermission))
                DrawOtherPermissions(gr)
        End Select
        If e Is Nothing Then gr.Dispose()
    End Sub

    ''' <summary>
    ''' A right click closes the window at once, with no confirmation.
    ''' </summary>
    Private Sub frmShow_MouseClick(sender As Object, e As MouseEventArgs) Handles Me.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Me.Close()
        End If
    End Sub

    Private Sub PrintPermission(ByVal showInNotepad As Boolean)
        Dim txt As String
        Dim tmpfile As String
        ' Keeps the report tied to the card whose permissions are on screen.
        If _showState <> ShowState.Permission Then Exit Sub
        txt = _report.MakeReport(_currentKC, _permissions)
        If showInNotepad Then
            ' Failures to write the temp file or start the text editor (VISUAL where the machine
            ' names one, else Notepad) are swallowed, so the key press then has no effect.
            Try
                tmpfile = System.IO.Path.GetTempFileName
                System.IO.File.WriteAllText(tmpfile, txt)
                System.Diagnostics.Process.Start(If(Environment.GetEnvironmentVariable("VISUAL"), "Notepad"), tmpfile)
            Catch ex As Exception

            End Try
        Else
            ' Without Ctrl or Shift, the same report text is sent to the printer in the report
            ' font.
            PrintText(txt, _FontReport, Nothing, False)
        End If
    End Sub

    ''' <summary>Shows the message in place of the welcome screen or the permissions until the state changes.</summary>
    Private Sub DisplayMessage(ByVal msg As String)
        _messageValue = msg
        _showState = ShowState.Message
    End Sub

    ''' <summary>
    ''' Places the welcome message, HMessage high, at a random height between the cash desk and the
    ''' date lines, so that it moves with each new message.
    ''' </summary>
    Private Sub GenerateRectWelcome()
        Dim top As Single = TransformY(YBCashDesk)
        Dim height As Single = TransformY(HMessage)
        ' Math.Max keeps room at zero when the band is shorter than the message, which then sits
        ' at the top of the band. For example, top 100, height 80 and date line at 560 give room
        ' 380; a draw of 0.5 places the message at 290.
        Dim room As Single = Math.Max(TransformY(YDateTime) - height - top, 0)
        RcWelcome = New RectangleF(0, top + CSng(_random.NextDouble() * room), Me.ClientSize.Width, height)
    End Sub

    ''' <summary>Cuts rc into count lines of equal height, from the top.</summary>
    Private Function DivideRectHorizontally(ByVal rc As RectangleF, ByVal count As Integer) As RectangleF()
        ' With count 3 and rc starting at 100 with height 90, the lines start at 100, 130 and 160,
        ' each 30 high.
        Dim rcs(count - 1) As RectangleF
        For i As Integer = 0 To count - 1
            rcs(i) = New RectangleF(rc.Left, rc.Top + i * rc.Height / count, rc.Width, rc.Height / count)
        Next
        Return rcs
    End Function

    ''' <summary>Cuts rc into two columns, the left one ratio of its width.</summary>
    Private Function DivideRectVertically(ByVal rc As RectangleF, ByVal ratio As Single) As RectangleF()
        ' For example, with ratio 0.75 a width of 780 splits into columns of 585 and 195.
        Dim leftWidth As Single = rc.Width * ratio
        Return {New RectangleF(rc.Left, rc.Top, leftWidth, rc.Height),
                New RectangleF(rc.Left + leftWidth, rc.Top, rc.Width - leftWidth, rc.Height)}
    End Function
End Class
