' Lets the user pick sale configuration files for the current company and season and send them
' either to a removable disk as one zip archive or to chosen cash desks by network or modem
' transmission. The caller must set TWType, and CDLists for network or modem, before the form
' loads, because Load reads both. Load lays out the window for that mode, fills the cash desk list
' and builds the grid through LoadList, which calls FindSaleConfig to scan the GUISale folders
' into SaleConfigs. Each grid row in X holds a checkbox, a label and the key of its GSaleConfig in
' SaleConfigs. The send button is enabled by UpdateContext only while a row is checked, and routes
' to SendDisk or SendNetwork, which turn the checked keys back into files.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6.Support
Imports GTransmission.GDeclaration

Friend Class frmSendingSC
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Message numbers looked up with MMessage.FindMessage in the EUIDDSendingSaleConfig domain,
	''' for captions, column headers, labels and message boxes.
	''' </summary>
	Private Enum ELabel
		ELTitleDisk = 0
		ELSending = 1
		ELClose = 2
		ELHelp = 3
		ELDestination = 4
		ELDiskette = 5
		ELMessageTitle = 6
		ELMessage = 7
		ECCASE = 8
		ECLABEL = 10
		ECREF = 12
		ETransmission = 13
		ENoTransmission = 14
		ELMessageTitleSending = 15
		ECashDesk = 17
		ECashDeskModel = 18
		EUser = 19
		ELMessageSendingOk = 21
		ELTitleNetwork = 28
		ELTitleModem = 29
	End Enum
	''' <summary>
	''' Folder kind of a configuration file, appended as a digit to each SaleConfigs key so that
	''' files with the same name in different folders get distinct keys.
	''' </summary>
	Private Enum EPathConfi
		EPCSale = 0
		EPCUser = 1
		EPCCashDeskModel = 2
	End Enum
    Const NBSPACE As Short = 21
    ''' <summary>
    ''' One-based collection of cash desk codes, filled by LoadCashDesk in step with lstCashDesk, so
    ''' list item i matches CashDesks(i + 1).
    ''' </summary>
    Dim CashDesks As New GBasic.GCollectionGBString
    ''' <summary>
    ''' Rebuilt by LoadList and keyed by company code &amp; file name &amp; EPathConfi digit; the
    ''' CREF column of X stores the same key.
    ''' </summary>
    Dim SaleConfigs As GCollectionGSaleConfig
	
	''' <summary>
	''' Column positions in X: checkbox, displayed label, and the key that points back into
	''' SaleConfigs.
	''' </summary>
	Private Const CCASE As Short = 0 'Indice case a cocher
	Private Const CLABEL As Short = 1 'Indice Colonne Label
	Private Const CREF As Short = 2 'Indice Colonne Source
    ''' <summary>
    ''' Grid data source bound to List; row i is filled from SaleConfigs(i + 1) in LoadList.
    ''' </summary>
    Dim X As GUI.GXArray
	Dim STransmission As String
	Dim SNoTransmission As String
	Dim Already As Boolean
	''' <summary>
	''' Selects disk, network or modem mode; it must be assigned before the form loads.
	''' </summary>
	Public TWType As ETypeWindow
	''' <summary>
	''' Cash desks offered as destinations; LoadCashDesk keeps only those whose transmission
	''' configuration uses the current TWType.
	''' </summary>
	Public CDLists As New GTransmission.GCollectionGCashDeskList
    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        MHelp.DisplayTopic(Me.Handle.ToInt32, "GUITransmission_SalesConfigurationEmit.htm")
    End Sub
    ''' <summary>
    ''' Gathers the full path of every checked file and, once a removable drive has been chosen,
    ''' zips them all into Sale.zip at the root of that drive. If ShowAndSaveRemovableDiskDrive
    ''' returns False, nothing is written and no message is shown.
    ''' </summary>
    Private Sub SendDisk()
        Dim i As Short
        Dim ConfigKey As String
        Dim FilesCol As New GBasic.GCollectionString
        Dim SaleConfig As GSaleConfig
        Dim Res As Boolean = True
        ' Commits any pending grid edit so that the latest checkbox state is in X before it is
        ' read.
        List.Update()
        Me.Cursor = Cursors.WaitCursor
        ' Walks the rows from last to first, so FilesCol holds the files in reverse grid order;
        ' each file is found by its stored key, not by its row position.
        For i = SaleConfigs.Count - 1 To 0 Step -1
            If X.Value(i, CCASE) Then
                ConfigKey = X.Value(i, CREF)
                SaleConfig = SaleConfigs(ConfigKey)
                FilesCol.Add(SaleConfig.Path & "\" & SaleConfig.Filename)
            End If
        Next i
        If GTrans.ShowAndSaveRemovableDiskDrive Then
            ' Paths are given relative to GLocalPath, the first argument, and the archive goes to
            ' the chosen drive.
            Res = GBasicGBGlobal_definst.GB.ZIPFiles(GBasicGBGlobal_definst.GB.GLocalPath, FilesCol, GBasicGBGlobal_definst.GB.Drive & "Sale.zip")
            MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDSendingSaleConfig, ELabel.ELMessageSendingOk), MsgBoxStyle.OkOnly, MMessage.FindMessage(EUIDataDomain.EUIDDSendingSaleConfig, ELabel.ELMessageTitleSending))
        End If
    End Sub
    ''' <summary>
    ''' Builds one GTransFile per checked configuration file and sends the whole set to every
    ''' selected cash desk in a single SendFilesToMultipleCD call. When no cash desk is selected, it
    ''' returns before any file is prepared.
    ''' </summary>
    Private Sub SendNetwork()
        Dim i, j As Short
        Dim ConfigKey As String
        Dim CaissePre As GBasic.GBString
        Dim caisses As New GBasic.GCollectionGBString
        Dim transFiles As New GCollectionGTransFile
        Dim transFile As GTransFile
        Dim SaleConfig As GSaleConfig
        For i = 0 To Me.lstCashDesk.Items.Count - 1
            ' Relies on CashDesks being filled in the same order as lstCashDesk, offset by one
            ' because the collection is one-based.
            CaissePre = CashDesks(i + 1)
            If lstCashDesk.GetSelected(i) Then caisses.Add(CaissePre)
        Next
        If caisses.Count = 0 Then Exit Sub
        For i = 0 To SaleConfigs.Count - 1
            If X.Value(i, CCASE) Then
                ConfigKey = X.Value(i, CREF)
                SaleConfig = SaleConfigs.Item(ConfigKey)
                transFile = New GTransFile
                With transFile
                    .RemotePathType = GTransmission.GDeclaration.EPathType.EPTRelative
                    .Filename = SaleConfig.Filename
                    .LocalDir = SaleConfig.Path
                    ' Strips the local root and the separator after it to give a path relative to
                    ' GLocalPath; for example, with GLocalPath "C:\G" (length 4) and Path
                    ' "C:\G\LocalIni\S1\GUISale\C1", Mid starts at character 6 and gives
                    ' "LocalIni\S1\GUISale\C1".
                    .RemoteRelDir = Mid(SaleConfig.Path, Len(GBasicGBGlobal_definst.GB.GLocalPath) + 2)
                End With
                transFiles.Add(transFile)
            End If
        Next
        GTrans.SendFilesToMultipleCD(14, caisses, transFiles, True)
    End Sub
    Private Sub cmdSending_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSending.Click
        List.Update()
        Me.Cursor = Cursors.WaitCursor
        ' ETWDisk goes to SendDisk and every other mode goes to SendNetwork; the cursor is reset
        ' here because neither send routine resets it.
        Select Case TWType
            Case ETypeWindow.ETWDisk
                Call SendDisk()
            Case Else
                Call SendNetwork()
        End Select
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Anchors are first fixed at Top and Left, and MinimumSize is cleared, so that moving controls
    ''' and changing the height for the chosen mode does not stretch or block them. The final size
    ''' then becomes the minimum, and the resizing anchors are set at the end.
    ''' </summary>
    Private Sub frmSendingSC_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        GUI.GTDBGrid.SetFlatStyle(List)
        LoadMessage()
        Me.MinimumSize = New System.Drawing.Size(0, 0)
        Me.fraDestination.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left
        Me.lstCashDesk.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left
        Me.List.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left
        Me.cmdSending.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left
        Me.cmdClose.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left
        Me.cmdHelp.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left
        Select Case Me.TWType
            Case ETypeWindow.ETWDisk
                fraDestination.Visible = False
                ' VB6 layout values are in twips and are converted to pixels for the form; disk
                ' mode hides the destination frame and moves the grid and buttons up to use the
                ' freed space.
                List.Top = VB6.TwipsToPixelsY(660)
                cmdSending.Top = VB6.TwipsToPixelsY(4160)
                cmdClose.Top = VB6.TwipsToPixelsY(4160)
                cmdHelp.Top = VB6.TwipsToPixelsY(4160)
                Me.Height = VB6.TwipsToPixelsY(5100)
                Me.picSendingSC.Image = Drawing.Image.FromFile(GBasicGBGlobal_definst.GB.G7Path & "\Picture\Disk.ico")
                Me.Icon = New Drawing.Icon(GBasicGBGlobal_definst.GB.G7Path & "\Picture\TDiskSC.ico")
            Case ETypeWindow.ETWNetwork
                List.Top = VB6.TwipsToPixelsY(2600)
                cmdSending.Top = VB6.TwipsToPixelsY(6100)
                cmdClose.Top = VB6.TwipsToPixelsY(6100)
                cmdHelp.Top = VB6.TwipsToPixelsY(6100)
                Me.Height = VB6.TwipsToPixelsY(7100)
                fraDestination.Visible = True
                LoadCashDesk()
                ' Preselects the first cash desk when any is listed, so a send goes to at least
                ' one destination unless the user clears the selection.
                If lstCashDesk.Items.Count Then
                    lstCashDesk.SetSelected(0, True)
                End If
            Case ETypeWindow.ETWModem
                List.Top = VB6.TwipsToPixelsY(2600)
                cmdSending.Top = VB6.TwipsToPixelsY(6100)
                cmdClose.Top = VB6.TwipsToPixelsY(6100)
                cmdHelp.Top = VB6.TwipsToPixelsY(6100)
                Me.Height = VB6.TwipsToPixelsY(7100)
                fraDestination.Visible = True
                LoadCashDesk()
                If lstCashDesk.Items.Count Then
                    lstCashDesk.SetSelected(0, True)
                End If
                Me.picSendingSC.Image = GBasicCS.Tool.BitmapFromFile(GBasicGBGlobal_definst.GB.G7Path & "\Picture\telecom.ico")
        End Select
        Me.MinimumSize = Me.Size
        Me.fraDestination.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.lstCashDesk.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.List.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.cmdSending.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.cmdClose.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.cmdHelp.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        ' LoadList must run before UpdateContext, since UpdateContext reads X and SaleConfigs,
        ' which LoadList creates.
        LoadList()
        UpdateContext()
    End Sub

    Private Sub frmSendingSC_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Releases the modem picture loaded from file in Load, clearing it from the control before
        ' disposing it.
        If Me.TWType = ETypeWindow.ETWModem AndAlso Me.picSendingSC.Image IsNot Nothing Then
            Dim Img As System.Drawing.Image = Me.picSendingSC.Image
            Me.picSendingSC.Image = Nothing
            Img.Dispose()
        End If
    End Sub
	
	''' <summary>
	''' The window title depends on TWType, so TWType must be set before Load calls this; the two
	''' transmission strings are kept in fields.
	''' </summary>
	Private Sub LoadMessage()
		Select Case TWType
			Case ETypeWindow.ETWDisk
				Text = MMessage.FindMessage(EUIDataDomain.EUIDDSendingSaleConfig, ELabel.ELTitleDisk)
			Case ETypeWindow.ETWNetwork
				Text = MMessage.FindMessage(EUIDataDomain.EUIDDSendingSaleConfig, ELabel.ELTitleNetwork)
			Case ETypeWindow.ETWModem
				Text = MMessage.FindMessage(EUIDataDomain.EUIDDSendingSaleConfig, ELabel.ELTitleModem)
		End Select
		cmdSending.Text = MMessage.FindMessage(EUIDataDomain.EUIDDSendingSaleConfig, ELabel.ELSending)
		cmdClose.Text = MMessage.FindMessage(EUIDataDomain.EUIDDSendingSaleConfig, ELabel.ELClose)
		cmdHelp.Text = MMessage.FindMessage(EUIDataDomain.EUIDDSendingSaleConfig, ELabel.ELHelp)
		lblDestination.Text = MMessage.FindMessage(EUIDataDomain.EUIDDSendingSaleConfig, ELabel.ELDestination)
		List.Columns.Item(0).Caption = MMessage.FindMessage(EUIDataDomain.EUIDDSendingSaleConfig, ELabel.ECCASE)
        List.Columns.Item(1).Caption = MMessage.FindMessage(EUIDataDomain.EUIDDSendingSaleConfig, ELabel.ECLABEL)
		STransmission = MMessage.FindMessage(EUIDataDomain.EUIDDSendingSaleConfig, ELabel.ETransmission)
		SNoTransmission = MMessage.FindMessage(EUIDataDomain.EUIDDSendingSaleConfig, ELabel.ENoTransmission)
	End Sub

    ''' <summary>
    ''' Adds a list entry shaped as "label(code)" and the matching code to CashDesks for each cash
    ''' desk that has a transmission configuration whose Current mode equals TWType. Desks with no
    ''' configuration, or set to another mode, are skipped.
    ''' </summary>
    Private Sub LoadCashDesk()
        Dim cashDesk As GTransmission.GCashDeskList
        Dim Caisse As GBasic.GBString
        Dim trc As New GTransmission.GTransmissionConfig
        Dim s As String
        Dim i As Short
        Dim Exists As Boolean
        For i = 1 To CDLists.Count
            cashDesk = CDLists.Item(i)
            Exists = GTransmission.GTransmissionConfig.FindByCashDeskCode(UI.Company.Code, CDLists.Item(i).CashDeskCode, trc)
            If Exists And trc.Current = TWType Then
                s = cashDesk.CashDeskLabel.Value & "(" & cashDesk.CashDeskCode.Value & ")"
                Caisse = New GBasic.GBString
                Caisse.Value = cashDesk.CashDeskCode.Value
                CashDesks.Add(Caisse)
                lstCashDesk.Items.Add(s)
            End If
        Next i
    End Sub
	''' <summary>
	''' Creates a fresh SaleConfigs and X, then fills one grid row per found file, all unchecked at
	''' first. When the company folder is missing, the grid is left unbound and a message box is
	''' shown.
	''' </summary>
	Private Sub LoadList()
        Dim SaleConfig As GSaleConfig
        Dim typeFin As String
        Dim Exists As Boolean = True
        SaleConfigs = New GCollectionGSaleConfig
        X = New GUI.GXArray
        X.AddColumnsRange(New System.Type() {GetType(Boolean), GetType(String), GetType(String)})
        Exists = FindSaleConfig(UI.Company.Code)
        If Exists Then
            Dim i As Integer
            X.NumberOfRows = SaleConfigs.Count
            For i = 0 To SaleConfigs.Count - 1
                SaleConfig = SaleConfigs(i + 1)
                X.Value(i, CCASE) = False
                ' For every file except GUISale.ini, the last four characters of the label are
                ' dropped; for example "... User a.ini" becomes "... User a".
                If SaleConfig.Filename = "GUISale.ini" Then
                    X.Value(i, CLABEL) = SaleConfig.Label
                Else
                    X.Value(i, CLABEL) = VB.Left(SaleConfig.Label, Len(SaleConfig.Label) - 4)
                End If
                ' Works out the folder kind from the path ending. User paths end in "User\"
                ' (giving "r\") and CashDeskModel paths end in "CashDeskModel\" (giving "l\"); the
                ' company folder path has no trailing separator and falls to EPCSale.
                If VB.Right(SaleConfig.Path, 2) = "r\" Then
                    typeFin = EPathConfi.EPCUser
                ElseIf VB.Right(SaleConfig.Path, 2) = "l\" Then
                    typeFin = EPathConfi.EPCCashDeskModel
                Else
                    typeFin = EPathConfi.EPCSale
                End If
                ' typeFin holds the enum value as text, so the key equals the one FindSaleConfig
                ' used, for example company code & "GUISale.ini" & "0".
                X.Value(i, CREF) = UI.Company.Code.Value + SaleConfig.Filename + typeFin
            Next i
            X.BindToGrid(List)
            List.Refresh()
        Else
            MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDSendingSaleConfig, ELabel.ELMessage), MsgBoxStyle.OkOnly, MMessage.FindMessage(EUIDataDomain.EUIDDSendingSaleConfig, ELabel.ELMessageTitle) & "...")
        End If
    End Sub
    ''' <summary>
    ''' Scans LocalIni\&lt;season&gt;\GUISale\&lt;company&gt; for GUISale.ini, then its
    ''' CashDeskModel and User subfolders for normal files, and adds one GSaleConfig per file to
    ''' SaleConfigs. It returns False only when the company folder cannot be reached; an accessible
    ''' but empty folder still returns True with nothing added.
    ''' </summary>
    Private Function FindSaleConfig(ByRef CompanyCode As GBasic.GBString) As Boolean
        Dim dirName, dirNameGUISale, DirNameUser, dirNameCashDeskModel, fileName As String
        Dim SaleConfig As GSaleConfig
        Dim Res As Boolean = True
        dirName = GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\" & GBasicGBGlobal_definst.GB.ActiveSeasonCode & "\GUISale\"
        dirNameGUISale = dirName & UI.Company.Code.Value
        If GBasicGBGlobal_definst.GB.DirIsAccessible(dirNameGUISale) Then
            fileName = Dir(dirNameGUISale & "\GUISale.ini")
            If fileName <> "" Then
                SaleConfig = New GSaleConfig
                SaleConfig.Path = dirNameGUISale
                SaleConfig.Label = "... " & MMessage.FindMessage(EUIDataDomain.EUIDDSendingSaleConfig, ELabel.ECashDesk)
                SaleConfig.Filename = fileName
                SaleConfigs.Add(SaleConfig, UI.Company.Code.Value & SaleConfig.Filename & EPathConfi.EPCSale)
            End If
            dirNameCashDeskModel = dirNameGUISale & "\CashDeskModel\"
            If GBasicGBGlobal_definst.GB.DirIsAccessible(dirNameCashDeskModel) Then
                ' Dir with a folder path and FileAttribute.Normal starts an enumeration; each
                ' Dir() call without arguments returns the next match and "" when there are no
                ' more.
                fileName = Dir(dirNameCashDeskModel, FileAttribute.Normal)
                If fileName <> "" Then
                    SaleConfig = New GSaleConfig
                    SaleConfig.Path = dirNameCashDeskModel
                    SaleConfig.Label = "... " & MMessage.FindMessage(EUIDataDomain.EUIDDSendingSaleConfig, ELabel.ECashDeskModel) & " " & fileName
                    SaleConfig.Filename = fileName
                    SaleConfigs.Add(SaleConfig, UI.Company.Code.Value & SaleConfig.Filename & EPathConfi.EPCCashDeskModel)
                    fileName = Dir()
                    Do While fileName <> ""
                        SaleConfig = New GSaleConfig
                        SaleConfig.Path = dirNameCashDeskModel
                        SaleConfig.Label = "... " & MMessage.FindMessage(EUIDataDomain.EUIDDSendingSaleConfig, ELabel.ECashDeskModel) & " " & fileName
                        SaleConfig.Filename = fileName
                        SaleConfigs.Add(SaleConfig, UI.Company.Code.Value & SaleConfig.Filename & EPathConfi.EPCCashDeskModel)
                        fileName = Dir()
                    Loop
                End If
            End If
            ' The User scan follows the same first-call-then-loop Dir pattern as CashDeskModel;
            ' the two must not be interleaved, because Dir() continues whichever enumeration was
            ' started last.
            DirNameUser = dirNameGUISale & "\User\"
            If GBasicGBGlobal_definst.GB.DirIsAccessible(DirNameUser) Then
                fileName = Dir(DirNameUser, FileAttribute.Normal)
                If fileName <> "" Then
                    SaleConfig = New GSaleConfig
                    SaleConfig.Path = DirNameUser
                    SaleConfig.Label = "... " & MMessage.FindMessage(EUIDataDomain.EUIDDSendingSaleConfig, ELabel.EUser) & " " & fileName
                    SaleConfig.Filename = fileName
                    SaleConfigs.Add(SaleConfig, UI.Company.Code.Value & SaleConfig.Filename & EPathConfi.EPCUser)
                    fileName = Dir()
                    Do While fileName <> ""
                        SaleConfig = New GSaleConfig
                        SaleConfig.Path = DirNameUser
                        SaleConfig.Label = "... " & MMessage.FindMessage(EUIDataDomain.EUIDDSendingSaleConfig, ELabel.EUser) & " " & fileName
                        SaleConfig.Filename = fileName
                        SaleConfigs.Add(SaleConfig, UI.Company.Code.Value & SaleConfig.Filename & EPathConfi.EPCUser)
                        fileName = Dir()
                    Loop
                End If
            End If
        Else
            Res = False
        End If
        FindSaleConfig = Res
    End Function
	''' <summary>
	''' Only edits in the checkbox column can change whether sending is allowed, so only they
	''' trigger UpdateContext.
	''' </summary>
	Private Sub List_AfterColUpdate(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.ColEventArgs) Handles List.AfterColUpdate
        Dim Col As Short
        Dim Row As Short
        Row = List.Bookmark
        Col = eventArgs.ColIndex
        If Col = CCASE Then Call UpdateContext()
	End Sub
	
	''' <summary>
	''' Enables the send button as soon as one checked row is found and disables it when none is
	''' checked, including when SaleConfigs is empty.
	''' </summary>
	Private Sub UpdateContext()
		Dim i As Short
		For i = 0 To SaleConfigs.Count - 1
			If X.Value(i, CCASE) Then
				cmdSending.Enabled = True
				Exit Sub
			End If
		Next i
		cmdSending.Enabled = False
	End Sub
End Class
