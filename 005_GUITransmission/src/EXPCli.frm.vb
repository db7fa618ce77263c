' Exports clients changed within a date range, with their badge history, sales, sale details and
' photos, into a zip that goes to a removable disk or to other cash desks. The form's load step
' reads the stored client transmission date for the current company, or creates one from the
' configured start date, and uses it as the default start; the end defaults to now. Send parses
' both masked fields into the shared SD and ED fields and then runs EXPcli. EXPcli builds the
' export database and photo set, zips them, and on success stores ED as the new transmission date,
' so the next load starts where this export ended.
#If Not ModeClassic = "1" Then
Option Strict Off
Option Explicit On

Friend Class FrmPartialDate
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Chosen by the caller before the form is shown; EXPcli uses it to pick the disk branch or the
	''' modem/network branch, and any other value skips delivery entirely.
	''' </summary>
	Public MediaType As GDeclaration.ETypeWindow
	
	''' <summary>
	''' Start and end of the export window, shared by the load handler, the Send handler and EXPcli;
	''' EXPcli moves ED forward a day before querying.
	''' </summary>
	Dim SD As New GBasic.GBDate
	Dim ED As New GBasic.GBDate
	
	''' <summary>
	''' Message keys looked up with FindMessage in the partial-date domain, for captions, progress
	''' labels and error texts.
	''' </summary>
	Private Enum ELabel
		ELFrmPartialDate = 1
		ELFrameDate = 5
		ELblPrepare = 8
		ELblSelection = 9
		ELblSelPhoto = 10
		ELblZipFiles = 11
		ETransDKOK = 12
		EZipErr = 13
		EErrPhoto = 14
		EErrSales = 15
		EErrBadges = 16
		EErrClients = 17
		EGDNoConfig = 18
		EBadDate = 19
	End Enum
	
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	
	''' <summary>
	''' load labels for this form
	''' </summary>
    Private Sub LoadMessage()
        With Me
            ' Captions specific to this form come from the partial-date message domain, while
            ' button and date-label captions come from the global translator.
            .Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDPartDate, ELabel.ELFrmPartialDate)
            .CmdClose.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDClose)
            .CmdSend.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDSend)
            .FrameDate.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDPartDate, ELabel.ELFrameDate)
            .LblStartDate.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUIDStartDateLabel)
            .LblEndDate.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUIDEndDateLabel)
        End With
    End Sub
	
    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClose.Click
        Close()
    End Sub
	
    Private Sub cmdSend_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSend.Click
        SD.Value = CDate(GMskStartDate.Text)
        ED.Value = CDate(GMskEndDate.Text)
        ' When IsSupTo holds for SD against ED, only the bad-date message is shown and the form
        ' stays open for correction.
        If SD.IsSupTo(ED) Then
            MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDPartDate, ELabel.EBadDate), MsgBoxStyle.OkOnly, MMessage.FindMessage(EUIDataDomain.EUIDDPartDate, ELabel.ELFrmPartialDate) & "...")
        Else
            EXPcli()
            Close()
        End If
    End Sub
	
    Private Sub FrmPartialDate_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim IsFound As Boolean
        Dim PartialTransDate As New GTransmission.GPartialTransDate

        Call LoadMessage()

        ' Looks up the stored client transmission record for this company, so each export can
        ' start from the previous one's end.
        IsFound = UpgradeSupport.GTransmissionGTGlobal_definst.GT.FindPartialTransDate(GGlobal.UI.Company.Code, GTransmission.GDeclaration.ETypeOfTransmission.TPClient, PartialTransDate)
        If IsFound Then
            SD.Value = PartialTransDate.TransmissionDate.Value
        Else
            SD.Value = UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.StartDate.Value
            PartialTransDate.CompanyCode.Value = GGlobal.UI.Company.Code.Value
            PartialTransDate.TFunction = GTransmission.GDeclaration.ETypeOfTransmission.TPClient
            PartialTransDate.TransmissionDate.Value = UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.StartDate.Value
            PartialTransDate.AddNew(True)
        End If

        ED.Value = Now

        ' The masked fields show the dates in display format; Send later parses this text back
        ' with CDate.
        GMskStartDate.Text = SD.DateFormatString
        GMskEndDate.Text = ED.DateFormatString
    End Sub
    ''' <summary>
    ''' Builds expcli\cli.mdb from the model database, fills it by SELECT INTO from the dallabex
    ''' database, copies the photos, then zips and sends. Any failed step shows its message and
    ''' returns, leaving the stored transmission date unchanged.
    ''' </summary>
    Public Sub EXPcli()

        Dim DBPathSrc As String
        Dim DBPathDst As String
        Dim CliPhotoPath As String
        Dim PhotoPath As String
        Dim FileName As String
        Dim StrQry As String
        Dim Datab As GBasic.GMDBDAO
        Dim IsData As Boolean
        Dim RecordSet As DAO.Recordset
        Dim RecordCount As Integer
        Dim ClientList As New GBasic.GCollectionString
        Dim PartialTransDate As New GTransmission.GPartialTransDate
        Dim Dsn As New GBasic.GDsn
        Dim Driver As GBasic.GDeclaration.EDBDriverType
        Dim Found As Boolean

        'Init variables
        ED.Value = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, ED.Value) ' pour avoir 23heures 59minutes
        ' The record is found or created again here, so EXPcli can be called without the load
        ' handler having run first.
        IsData = UpgradeSupport.GTransmissionGTGlobal_definst.GT.FindPartialTransDate(GGlobal.UI.Company.Code, GTransmission.GDeclaration.ETypeOfTransmission.TPClient, PartialTransDate)
        If Not IsData Then
            PartialTransDate.CompanyCode.Value = GGlobal.UI.Company.Code.Value
            PartialTransDate.TFunction = GTransmission.GDeclaration.ETypeOfTransmission.TPClient
            PartialTransDate.TransmissionDate.Value = UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.StartDate.Value
            PartialTransDate.AddNew(True)
        End If

        'Create direktory if not exist
        LblClient.Text = MMessage.FindMessage(EUIDataDomain.EUIDDPartDate, ELabel.ELblPrepare)
        Refresh()
        ' The expcli folder under the application path is the staging area; it is emptied first so
        ' the zip only holds files from this run.
        CliPhotoPath = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\expcli"
        If Not System.IO.Directory.Exists(CliPhotoPath) Then
            MkDir(CliPhotoPath)
        End If

        'Delete file
        UpgradeSupport.GBasicGBGlobal_definst.GB.DeleteFilesInDirectory(CliPhotoPath, "*.*")

        'Copy Database
        CliPhotoPath = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\expcli" & "\cli.mdb"
        ' ClientList collects every file to be zipped, beginning with the copied database and
        ' later each copied photo.
        ClientList.Add(CliPhotoPath)
        DBPathSrc = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\modeldb\GImportExport.mdb"
        ' The empty model database is copied as the export target; the SELECT INTO statements
        ' create their tables inside it.
        UpgradeSupport.GBasicGBGlobal_definst.GB.CopyFile(DBPathSrc, CliPhotoPath, True)

        'Open Access database
        Driver = 0
        ' The source data is located through the "dallabex" DSN; only an ADO Access driver is
        ' accepted because the DAO wrapper opens the file named by its DBQ.
        Found = Dsn.Find("dallabex", Driver)
        If Found And Driver = GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess Then
            CliPhotoPath = Dsn.AccessDBQ
        Else
            MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDPartDate, ELabel.EErrSales), MsgBoxStyle.OkOnly, MMessage.FindMessage(EUIDataDomain.EUIDDPartDate, ELabel.ELFrmPartialDate) & "...")
            Return
        End If
        Datab = New GBasic.GMDBDAO
        IsData = Datab.Init(CliPhotoPath)
        If Not IsData Then
            MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDPartDate, ELabel.EErrClients), MsgBoxStyle.OkOnly, MMessage.FindMessage(EUIDataDomain.EUIDDPartDate, ELabel.ELFrmPartialDate) & "...")
            Return
        End If

        'Copy from DataBase
        LblClient.Text = MMessage.FindMessage(EUIDataDomain.EUIDDPartDate, ELabel.ELblSelection)
        Refresh()

        '*** the Table client
        CliPhotoPath = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\expcli" & "\cli.mdb"
        ' Jet's "SELECT INTO table IN 'file'" writes the result into a new table in the external
        ' export database while reading from the open source. AND binds tighter than OR, so rows
        ' match when inserted inside the window, or when inserted at or before SD and updated
        ' after SD and before ED.
        StrQry = "SELECT * into GClient in '" & CliPhotoPath
        StrQry = StrQry & "' FROM Client WHERE (InsertDate >" & SD.DateTimeVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess)
        StrQry = StrQry & " AND InsertDate <" & ED.DateTimeVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess)
        StrQry = StrQry & " OR ( InsertDate <=" & SD.DateTimeVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess)
        StrQry = StrQry & " AND UpdateDate >" & SD.DateTimeVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess)
        StrQry = StrQry & ")AND UpdateDate <" & ED.DateTimeVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess)
        StrQry = StrQry & ")"
        IsData = Datab.ExecuteQuery(StrQry)
        If Not IsData Then
            MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDPartDate, ELabel.EErrClients), MsgBoxStyle.OkOnly, MMessage.FindMessage(EUIDataDomain.EUIDDPartDate, ELabel.ELFrmPartialDate) & "...")
            Return
        End If

        '*** the Table badge histo
        StrQry = "SELECT BadgeHisto.* into GBadgeHisto in '" & CliPhotoPath
        StrQry = StrQry & "' FROM BadgeHisto,Client WHERE BadgeHisto.Client_Code = Client.Code"
        StrQry = StrQry & " AND(Client.InsertDate >" & SD.DateTimeVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess)
        StrQry = StrQry & " AND Client.InsertDate <" & ED.DateTimeVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess)
        StrQry = StrQry & " OR ( Client.InsertDate <=" & SD.DateTimeVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess)
        StrQry = StrQry & " AND Client.UpdateDate >" & SD.DateTimeVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess)
        StrQry = StrQry & ")AND UpdateDate <" & ED.DateTimeVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess)
        StrQry = StrQry & ")"
        IsData = Datab.ExecuteQuery(StrQry)
        If Not IsData Then
            MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDPartDate, ELabel.EErrBadges), MsgBoxStyle.OkOnly, MMessage.FindMessage(EUIDataDomain.EUIDDPartDate, ELabel.ELFrmPartialDate) & "...")
            Return
        End If

        '*** the Table client sale operation
        StrQry = "SELECT * into GClientSaleOperation in '" & CliPhotoPath
        ' Sales use AccountingDate; the lower bound is built as a date only, while the upper bound
        ' keeps ED's time.
        StrQry = StrQry & "' FROM ClientSaleOperation WHERE AccountingDate >=" & SD.DateVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess)
        StrQry = StrQry & " AND AccountingDate <" & ED.DateTimeVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess)
        IsData = Datab.ExecuteQuery(StrQry)
        If Not IsData Then
            MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDPartDate, ELabel.EErrSales), MsgBoxStyle.OkOnly, MMessage.FindMessage(EUIDataDomain.EUIDDPartDate, ELabel.ELFrmPartialDate) & "...")
            Return
        End If

        '*** the Table client sale More Info
        StrQry = "SELECT ClientSaleMoreInfo.* into GClientSaleMoreInfo in '" & CliPhotoPath
        ' Extra sale details are matched to their operation on internal ref, cash-state ref and
        ' company code, then limited by the operation's accounting date.
        StrQry = StrQry & "' FROM ClientSaleMoreInfo INNER JOIN ClientSaleOperation ON (ClientSaleOperation.InternalRef = ClientSaleMoreInfo.ClientSaleOperation_InternalRef)"
        StrQry = StrQry & " AND (ClientSaleOperation.CashState_InternalRef = ClientSaleMoreInfo.ClientSaleOperation_CashStateRef)"
        StrQry = StrQry & " AND (ClientSaleOperation.CompanyCode = ClientSaleMoreInfo.ClientSaleOperation_CompanyCode)"
        StrQry = StrQry & " WHERE ClientSaleOperation.AccountingDate >=" & SD.DateVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess)
        StrQry = StrQry & " AND ClientSaleOperation.AccountingDate <" & ED.DateTimeVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess)
        IsData = Datab.ExecuteQuery(StrQry)
        If Not IsData Then
            MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDPartDate, ELabel.EErrSales), MsgBoxStyle.OkOnly, MMessage.FindMessage(EUIDataDomain.EUIDDPartDate, ELabel.ELFrmPartialDate) & "...")
            Return
        End If

        'Copy photo
        LblClient.Text = MMessage.FindMessage(EUIDataDomain.EUIDDPartDate, ELabel.ELblSelPhoto)
        Refresh()

        ' The client filter is repeated to get the codes whose photos must travel with the data.
        StrQry = "SELECT Code FROM Client WHERE (InsertDate >" & SD.DateTimeVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess)
        StrQry = StrQry & " AND InsertDate <" & ED.DateTimeVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess)
        StrQry = StrQry & " OR ( InsertDate <=" & SD.DateTimeVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess)
        StrQry = StrQry & " AND UpdateDate >" & SD.DateTimeVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess)
        StrQry = StrQry & ")AND UpdateDate <" & ED.DateTimeVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess)
        StrQry = StrQry & ")"
        IsData = Datab.ExecuteQueryWithResult(StrQry, RecordSet, RecordCount)
        If IsData Then
            While Not RecordSet.EOF
                ' Photos are named by the trimmed client code with a .jpg extension; Dir returns
                ' an empty string when the file is missing, so clients without a photo are
                ' skipped.
                PhotoPath = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PathPhoto & "\" & Trim(RecordSet.Fields("Code").Value) & ".jpg"
                CliPhotoPath = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\expcli" & "\" & Trim(RecordSet.Fields("Code").Value) & ".jpg"
                FileName = Dir(PhotoPath, FileAttribute.Normal)
                If FileName <> "" Then
                    ClientList.Add(CliPhotoPath)
                    UpgradeSupport.GBasicGBGlobal_definst.GB.CopyFile(PhotoPath, CliPhotoPath, True)
                End If
                RecordSet.MoveNext()
            End While
        Else
            MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDPartDate, ELabel.EErrPhoto), MsgBoxStyle.OkOnly, MMessage.FindMessage(EUIDataDomain.EUIDDPartDate, ELabel.ELFrmPartialDate) & "...")
            Return
        End If

        ' The source connection is released once all queries and photo copies are done, before
        ' zipping.
        Datab.Dispose()

        LblClient.Text = MMessage.FindMessage(EUIDataDomain.EUIDDPartDate, ELabel.ELblZipFiles)
        Refresh()
        'zip Files
        Select Case MediaType
            Case GDeclaration.ETypeWindow.ETWDisk
                CliPhotoPath = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\expcli"

                ' When the user does not confirm a removable drive, the branch is left with IsData
                ' still true from the photo query, so no zip error is shown.
                If Not GTrans.ShowAndSaveRemovableDiskDrive() Then
                   Exit Select
                End If

                ' The zip is written straight to the selected drive; on success the stored date
                ' advances to ED, a confirmation is shown, and the method returns.
                IsData = UpgradeSupport.GBasicGBGlobal_definst.GB.ZIPFiles(CliPhotoPath, ClientList, UpgradeSupport.GBasicGBGlobal_definst.GB.Drive & "client.zip", True, True)

                If IsData Then
                    PartialTransDate.TransmissionDate.Value = ED.Value
                    PartialTransDate.Update(True)
                    MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDPartDate, ELabel.ETransDKOK), MsgBoxStyle.OkOnly, MMessage.FindMessage(EUIDataDomain.EUIDDPartDate, ELabel.ELFrmPartialDate) & "...")
                    Return
                End If
            ' Both remote media first zip into the staging folder; FrmSendPartCust then handles
            ' the actual sending.
            Case GDeclaration.ETypeWindow.ETWModem, GDeclaration.ETypeWindow.ETWNetwork

                CliPhotoPath = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\expcli"
                DBPathDst = CliPhotoPath & "\client.zip"
                IsData = UpgradeSupport.GBasicGBGlobal_definst.GB.ZIPFiles(CliPhotoPath, ClientList, DBPathDst, False, True)

                If IsData Then
                    'Internet
                    'Open cash desk list
                    Dim dlg As New FrmSendPartCust
                    ' The cash desk list for the send dialog is filled for this company and cash
                    ' desk; when none is found, a configuration message is shown and nothing is
                    ' sent.
                    IsData = UpgradeSupport.GTransmissionGTGlobal_definst.GT.GetGDCashDesks(GGlobal.UI.Company.Code, GGlobal.UI.CashDesk.Code, dlg.CsDkLists)
                    If IsData Then
                        ' The transmission date advances to ED before the send dialog opens,
                        ' whatever happens in that dialog.
                        PartialTransDate.TransmissionDate.Value = ED.Value
                        PartialTransDate.Update(True)
                        With dlg
                            .SubMediaType = MediaType
                            .ShowDialog()
                        End With
                    Else
                        MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDPartDate, ELabel.EGDNoConfig), MsgBoxStyle.Exclamation, MMessage.FindMessage(EUIDataDomain.EUIDDPartDate, ELabel.ELFrmPartialDate) & "...")
                        Return
                    End If
                End If
            Case Else
        End Select

        ' Reached with IsData false when zipping fails in either branch, and with it true after a
        ' declined disk choice, an unmatched media type or a shown send dialog.
        If Not IsData Then
            MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDPartDate, ELabel.EZipErr), MsgBoxStyle.OkOnly, MMessage.FindMessage(EUIDataDomain.EUIDDPartDate, ELabel.ELFrmPartialDate) & "...")
        Else
        End If

    End Sub
	
	Private Sub UpdateContext()
		
		' Send is enabled only while the shared period check accepts both masked texts; that check
		' is also given the two labels.
		CmdSend.Enabled = UpgradeSupport.GUIGUIGlobal_definst.GU.IsPeriodFieldValid(GMskStartDate.Text, GMskEndDate.Text, LblStartDate, LblEndDate)
		
	End Sub
	
    Private Sub GMskEndDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMskEndDate.Change
        ' Each edit of either date field re-checks the period, so Send cannot be used while a date
        ' is invalid.
        UpdateContext()
    End Sub
	
    Private Sub GMskStartDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMskStartDate.Change
        UpdateContext()
    End Sub
End Class
#End If
