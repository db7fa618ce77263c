' Edits, for the current company, the transmission settings of each cash desk returned by the
' query in LoadList, plus a logo picture path, a floppy disk drive and SMTP mail settings. On
' load, captions are localized, the grid's value items are built, one GTransmissionConfig per cash
' desk is put into the 1-based collection TCs, and its fields are mirrored into the X array bound
' to the grid, so grid row i always matches TCs.Item(i + 1). Every edit raises Modify. OK saves
' the cash desk configs inside a transaction (delete all, then re-add each one), writes the drive
' and picture to configuration, and saves the mail settings. Cancel sets Cal so that the Closing
' handler asks before discarding changes.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Friend Class frmConfig
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each value is a message number passed to MMessage.FindMessage in the EUIDDConfig domain, so
    ''' renumbering a member changes which text a control shows.
    ''' </summary>
    Private Enum ELabel
        'frmConfig
        ETitle = 0
        ELOK = 1
        ELCancel = 2
        ELHelp = 3

        'tabCashDesks
        ELColCashDesk = 4
        ELColNetwork = 5
        ELColCurrent = 7
        ETabCashDesks = 8

        'tabConfigUI
        ETabConfigUI = 9
        EPathPict = 10
        EcmdSearch = 11
        Edt = 12
        ENetworkPathTitle = 13
        ELColUser = 14
        ELColPassword = 15
        EPicture = 17
        EPathFloppyDisk = 18
        EcmdOpen = 19
        Ecmdprint = 20
        ELColFtp = 21

        'tabConfigMail
        ETabConfigMail = 22
        ElblMailSender = 23
        ElblSmtpServer = 24
        ElblSmtpPort = 25
        ElblSmtpLogin = 26
        ElblSmtpPassword = 27

        chkSSL = 28

    End Enum

    ''' <summary>
    ''' Members take implicit values counting up from 0 and are used as message numbers in
    ''' EditReport, so inserting a member shifts the text of every member after it.
    ''' </summary>
    Private Enum EReportConfig
        EReportTitle
        EFRHNow
        EFGHCashDesk
        EFGHNetworkPath
        EFGHModemNum
        EFGHUserModem
        EModem
        ENetwork
        EFGHDirect
        EFYes
        EFNo
        EFGHCurrent
        EFGHFtp
        EMail

    End Enum

    Private MyForm As New GUI.GForm

    ''' <summary>
    ''' Column indexes shared by the grid List and the X array. LoadList sizes X with columns 0 to
    ''' 8, so a new index above 8 also needs the Redim to grow.
    ''' </summary>
    Private Const CCASHDESK As Short = 0
    Private Const CLABEL As Short = 1
    Private Const CPATH As Short = 2
    Private Const CCURRENT As Short = 3
    Private Const CUSER As Short = 5
    Private Const CPASSWORD As Short = 6
    Private Const CFTP As Short = 8

    ''' <summary>
    ''' Holds one config per listed cash desk, in query order. SaveCashDeskConfig writes back every
    ''' entry, whether or not its row was edited.
    ''' </summary>
    Private TCs As New GTransmission.GCollectionGTransmissionConfig
    ''' <summary>
    ''' Row count returned by the query in LoadList. It sets the size of X and the bounds of the
    ''' save loop.
    ''' </summary>
    Private NbrCashDesk As Integer
    Private X As New GUI.GXArray
    ''' <summary>
    ''' Raised by every edit handler. It gates the save in cmdOK_Click and the confirmation in
    ''' frmConfig_Closing, and it is cleared at the end of frmConfig_Load and after a successful
    ''' print.
    ''' </summary>
    Private Modify As Boolean
    ''' <summary>
    ''' True only while a close started by Cancel is in progress, so only that path triggers the
    ''' undo confirmation.
    ''' </summary>
    Private Cal As Boolean
    Private dt As String
    ''' <summary>
    ''' Codes of the export and planning master cash desks, found at load time and used by
    ''' List_FetchCellStyle to colour those rows.
    ''' </summary>
    Private CodeMasterCashDeskAD As String
    Private CodeMasterCashDeskGD As String

    ''' <summary>
    ''' Applies the flat style, greys the code and label columns, and gives the Current column four
    ''' value items. Messages 0 to 3 of EUIDDECurrentConfig are paired in order with the four
    ''' ECurrentTransmission values.
    ''' </summary>
    Private Sub InitList()

        GUI.GTDBGrid.SetFlatStyle(Me.List)

        Dim Visible As Boolean = True

        List.Splits(0).DisplayColumns(CLABEL).Style.BackColor = UpgradeSupport.GUIGUIGlobal_definst.GU.GGrey
        List.Splits(0).DisplayColumns(CCASHDESK).Style.BackColor = UpgradeSupport.GUIGUIGlobal_definst.GU.GGrey
        With List.Columns(CCURRENT).ValueItems

            Dim myValueItem As C1.Win.C1TrueDBGrid.ValueItem

            myValueItem = New C1.Win.C1TrueDBGrid.ValueItem
            myValueItem.Value = GTransmission.GDeclaration.ECurrentTransmission.CTNone
            myValueItem.DisplayValue = MMessage.FindMessage(EUIDataDomain.EUIDDECurrentConfig, 0)
            .Values.Add(myValueItem)

            myValueItem = New C1.Win.C1TrueDBGrid.ValueItem
            myValueItem.Value = GTransmission.GDeclaration.ECurrentTransmission.CTModem
            myValueItem.DisplayValue = MMessage.FindMessage(EUIDataDomain.EUIDDECurrentConfig, 1)
            .Values.Add(myValueItem)

            myValueItem = New C1.Win.C1TrueDBGrid.ValueItem
            myValueItem.Value = GTransmission.GDeclaration.ECurrentTransmission.ENetworkPath
            myValueItem.DisplayValue = MMessage.FindMessage(EUIDataDomain.EUIDDECurrentConfig, 2)
            .Values.Add(myValueItem)

            myValueItem = New C1.Win.C1TrueDBGrid.ValueItem
            myValueItem.Value = GTransmission.GDeclaration.ECurrentTransmission.EMessageExchange
            myValueItem.DisplayValue = MMessage.FindMessage(EUIDataDomain.EUIDDECurrentConfig, 3)
            .Values.Add(myValueItem)

            ' With Translate on, the grid shows each DisplayValue in place of the stored integer
            ' that FillRow writes into CCURRENT.
            .Translate = True
        End With
    End Sub

    Private Sub LoadList()

        Dim SQL As String
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim TC As GTransmission.GTransmissionConfig
        Dim I As Integer
        Dim CashDeskCode As New GBasic.GBString
        Dim Label As String
        Dim Visible As Boolean = True

        SQL = "SELECT Code,Label"
        SQL = SQL & " FROM CashDesk"
        SQL = SQL & " WHERE CompanyCode" & UI.Company.Code.VBtoSQLEgal
        SQL = SQL & " AND Code" & UI.CashDesk.Code.VBtoSQLDiff
        SQL = SQL & " ORDER BY Code"

        ' Fills RS and NbrCashDesk through its arguments. Rows come back ordered by Code, and that
        ' order fixes the row order of both X and TCs.
        Visible = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQL, RS, NbrCashDesk)

        ' Example: 3 cash desks give rows 0 to 2 and columns 0 to 8.
        X.Redim(0, NbrCashDesk - 1, 0, 8)

        Dim Exist As Boolean

        For I = 0 To NbrCashDesk - 1

            CashDeskCode.SQLToVB(RS.rdoColumns("Code"))

            ' The cash desk code is set before the lookup, and FindByCashDeskCode receives TC to
            ' fill when a stored config exists.
            TC = New GTransmission.GTransmissionConfig
            TC.CashDeskCode.Value = CashDeskCode.Value
            Exist = GTransmission.GTransmissionConfig.FindByCashDeskCode(UI.Company.Code, CashDeskCode, TC)

            ' With no stored config, the new TC gets the company and cash desk codes so that
            ' AddNew later stores it under this company.
            If Not Exist Then
                TC.CompanyCode.Value = UI.Company.Code.Value
                TC.CashDeskCode.Value = CashDeskCode.Value
            End If

            ' Adding in loop order keeps TCs.Item(I + 1) aligned with grid row I.
            TCs.Add(TC)

            ' The label is read only here. Later calls to FillRow omit it, and the label already
            ' in X is kept.
            Label = Trim(RS.rdoColumns("Label").Value)
            FillRow(I, Label)

            RS.MoveNext()

        Next

        X.BindToGrid(List)
        List.Refresh()

    End Sub

    ''' <summary>
    ''' Copies the TC at collection index i + 1 into row i of X. The Label argument is optional so
    ''' that a refresh after the detail dialog leaves the label column as it is.
    ''' </summary>
    Private Sub FillRow(ByRef i As Integer, Optional ByRef Label As String = "")
        If Label <> "" Then
            X.Value(i, CLABEL) = Label
        End If
        X.Value(i, CCASHDESK) = TCs.Item(i + 1).CashDeskCode.Value
        X.Value(i, CPATH) = TCs.Item(i + 1).NetworkPath.Value
        ' Stored as an integer so the value matches the value items built in InitList.
        X.Value(i, CCURRENT) = CInt(TCs.Item(i + 1).Current)
        X.Value(i, CUSER) = TCs.Item(i + 1).UserModem.Value
        ' Only an admin cashier sees the password itself. Others see one asterisk per character,
        ' so a 6-character password shows as "******".
        X.Value(i, CPASSWORD) = IIf(UI.Cashier.IsAdmin, TCs.Item(i + 1).Password.Value, New String("*"c, Len(TCs.Item(i + 1).Password.Value)))
        X.Value(i, CFTP) = TCs.Item(i + 1).UseFTP.Value
    End Sub

    ''' <summary>
    ''' Colours the text of the export master row red and of the planning master row magenta. Every
    ''' other row returns early and keeps its default style.
    ''' </summary>
    Private Sub List_FetchCellStyle(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles List.FetchCellStyle
        Dim CashDeskCode As String = X.Value(eventArgs.Row, CCASHDESK)
        Dim Color As Color
        If CashDeskCode = CodeMasterCashDeskAD Then
            Color = Color.Red
        ElseIf CashDeskCode = CodeMasterCashDeskGD Then
            Color = Color.Magenta
        Else
            Exit Sub
        End If
        eventArgs.CellStyle.ForeColor = Color
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Tells frmConfig_Closing that this close came from Cancel, so it may ask to confirm
        ' undoing changes.
        Cal = True
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        MHelp.DisplayTopic(Me.Handle.ToInt32, "GUITransmission_Configuration.htm")
    End Sub

    ''' <summary>
    ''' When nothing was modified, nothing is written and the form simply closes. Only the cash desk
    ''' save result decides whether the form closes or an error is shown.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        Dim SQL As New GBasic.GBString
        Dim Visible As Boolean = True
        Dim Ok As Boolean = True

        If Modify Then

            Cursor = System.Windows.Forms.Cursors.WaitCursor

            Ok = SaveCashDeskConfig()

            ' Floppy drive and picture are written independently. A failed picture write leaves
            ' UI.PictureName unchanged and skips the mail save, but it does not stop the form from
            ' closing.
            Visible = UpgradeSupport.GBasicGBGlobal_definst.GB.Config.WriteString("FloppyDisk", "Drive", mskFloppyDisk.Text)
            If Visible Then UpgradeSupport.GBasicGBGlobal_definst.GB.Drive = Trim(mskFloppyDisk.Text)

            Visible = GGlobal.Config.WriteString("Parameters", "Picture", mskLogo.Text)
            If Visible Then UI.PictureName = Trim(mskLogo.Text)

            If Visible Then Visible = SaveConfigMail()

            ' For non-admin cashiers the main window background is reloaded from the new picture
            ' path. An unreadable file or an empty path leaves no background instead of raising an
            ' error.
            If Not UI.Cashier.IsAdmin Then
                If UI.PictureName <> "" Then
                    Try
                        MDIMainWindow.BackgroundImage = System.Drawing.Image.FromFile(UI.PictureName)
                    Catch
                        MDIMainWindow.BackgroundImage = Nothing
                    End Try
                Else
                    MDIMainWindow.BackgroundImage = Nothing
                End If
            End If

            Cursor = System.Windows.Forms.Cursors.Default

        End If

        If Ok Then
            Me.Close()
        Else
            GUI.GErrorMessage.Display(UpgradeSupport.GTransmissionGTGlobal_definst.GT.Error, True, "")
        End If

    End Sub

    ''' <summary>
    ''' Loads the shared ConfigMail object from GT for the company and copies it into the mail tab.
    ''' A port of 0 or below is replaced by 25 before it is shown.
    ''' </summary>
    Private Sub LoadConfigMail()
        Dim ConfigMail As GTransmission.GConfigMail = UpgradeSupport.GTransmissionGTGlobal_definst.GT.ConfigMail
        ConfigMail.Load(UI.Company.Code.Value)
        txtMailSender.Text = ConfigMail.Sender
        txtSmtpServer.Text = ConfigMail.SmtpServer
        If ConfigMail.SmtpPort <= 0 Then ConfigMail.SmtpPort = 25
        gnumSmtpPort.Text = ConfigMail.SmtpPort.ToString
        txtSmtpLogin.Text = ConfigMail.SmtpLogin
        txtSmtpPassword.Text = ConfigMail.SmtpPassword
        chkSSL.Checked = ConfigMail.UseSSL
        ' This clears only the local reference. The shared object in GT keeps the loaded values.
        ConfigMail = Nothing
    End Sub

    ''' <summary>
    ''' Copies the mail tab into the shared ConfigMail object and returns the result of saving it
    ''' for the company. An empty port is stored as 25.
    ''' </summary>
    Private Function SaveConfigMail() As Boolean
        Dim ConfigMail As GTransmission.GConfigMail = UpgradeSupport.GTransmissionGTGlobal_definst.GT.ConfigMail
        ConfigMail.Sender = txtMailSender.Text
        ConfigMail.SmtpServer = txtSmtpServer.Text
        If gnumSmtpPort.Text <> "" Then
            ' When this is reached through OK, UpdateContext has already required the port text to
            ' be empty or a valid integer.
            ConfigMail.SmtpPort = CInt(gnumSmtpPort.Text)
        Else
            ConfigMail.SmtpPort = 25
        End If
        ConfigMail.SmtpLogin = txtSmtpLogin.Text
        ConfigMail.SmtpPassword = txtSmtpPassword.Text
        ConfigMail.UseSSL = chkSSL.Checked
        SaveConfigMail = ConfigMail.Save(UI.Company.Code.Value)
    End Function

    ''' <summary>
    ''' Replaces the company's stored transmission configs as a whole: it deletes all of them, then
    ''' adds back every entry of TCs from index 1 to NbrCashDesk, stopping at the first failed
    ''' AddNew. EndTransaction receives Ok, so the outcome of the transaction follows that result.
    ''' Nothing is touched when Modify is false, and the function then returns True.
    ''' </summary>
    Private Function SaveCashDeskConfig() As Boolean

        Dim TC As GTransmission.GTransmissionConfig
        Dim I As Short
        Dim Ok As Boolean = True

        If Modify Then

            UpgradeSupport.GTransmissionGTGlobal_definst.GT.BeginTransaction()

            Ok = UpgradeSupport.GTransmissionGTGlobal_definst.GT.DeleteAllTransmissionConfig(UI.Company.Code, False)

            If Ok Then
                For I = 1 To NbrCashDesk
                    TC = TCs.Item(I)
                    Ok = TC.AddNew(False)
                    If Not Ok Then Exit For
                Next I
            End If

            UpgradeSupport.GTransmissionGTGlobal_definst.GT.EndTransaction(Ok)

        End If

        SaveCashDeskConfig = Ok

    End Function

    ''' <summary>
    ''' List.Bookmark is the current grid row, so its TC is at index I + 1. When the detail dialog
    ''' reports GModify, the row is rebuilt from that TC and the label is kept, because FillRow is
    ''' called without one.
    ''' </summary>
    Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
        Dim I As Integer = List.Bookmark
        Dim frmConfigDetail As New frmConfigDetail
        With frmConfigDetail
            .TC = TCs.Item(I + 1)
            .ShowDialog()
            If .GModify Then
                Me.List.Refresh()
                Modify = True
                FillRow(I)
                List.Refresh()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Modify is forced on so that SaveCashDeskConfig does not skip the save, and the stored data
    ''' then matches the grid before the report is built. On success, Modify is cleared, so a later
    ''' Cancel does not prompt.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click

        Dim Ok As Boolean

        Modify = True
        Ok = SaveCashDeskConfig()
        If Ok Then
            Modify = False
            EditReport()
        Else
            GUI.GErrorMessage.Display(UpgradeSupport.GTransmissionGTGlobal_definst.GT.Error, True, "")
        End If

    End Sub

    ''' <summary>
    ''' Fills a report document with a title naming the current cash desk, the company code
    ''' parameter and fourteen localized formula texts. Each text passes through VBtoCR and is then
    ''' wrapped in single quotes.
    ''' </summary>
    Private Sub EditReport()

        Dim Visible As Boolean
        Dim ReportName As String = String.Empty
        Dim wReport As New GUI.GReportDoc
        Dim Conn As String

        Visible = True

        Cursor = System.Windows.Forms.Cursors.WaitCursor

        With wReport

            .Reset()

            .ReportTitle = MMessage.FindMessage(EUIDataDomain.EUIDDReportConfig, EReportConfig.EReportTitle) _
                           & " - " & UI.CashDesk.Label.Value & " (" & UI.CashDesk.Code.Value & ")"
            .WindowTitle = .ReportTitle
            .ParameterFields(0) = "PCompanyCode;" & UI.Company.Code.Value & ";TRUE"

            .Formulas(0) = "FRHNow='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EUIDataDomain.EUIDDReportConfig, EReportConfig.EFRHNow)) & " " & Now & "'"
            .Formulas(1) = "FRHEditComp='" & UI.Company.Name.VBtoCR & " (" & UI.Company.Code.VBtoCR & ")'"
            .Formulas(2) = "FGHCashDesk='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EUIDataDomain.EUIDDReportConfig, EReportConfig.EFGHCashDesk)) & "'"
            .Formulas(3) = "FGHNetworkPath='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EUIDataDomain.EUIDDReportConfig, EReportConfig.EFGHNetworkPath)) & "'"
            .Formulas(4) = "FGHModemNum='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EUIDataDomain.EUIDDReportConfig, EReportConfig.EFGHModemNum)) & "'"
            .Formulas(5) = "FGHUserModem='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EUIDataDomain.EUIDDReportConfig, EReportConfig.EFGHUserModem)) & "'"
            .Formulas(6) = "FModem='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EUIDataDomain.EUIDDReportConfig, EReportConfig.EModem)) & "'"
            .Formulas(7) = "FNetwork='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EUIDataDomain.EUIDDReportConfig, EReportConfig.ENetwork)) & "'"
            .Formulas(8) = "FGHDirect='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EUIDataDomain.EUIDDReportConfig, EReportConfig.EFGHDirect)) & "'"
            .Formulas(9) = "FYes='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EUIDataDomain.EUIDDReportConfig, EReportConfig.EFYes)) & "'"
            .Formulas(10) = "FNo='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EUIDataDomain.EUIDDReportConfig, EReportConfig.EFNo)) & "'"
            .Formulas(11) = "FGHCurrent='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EUIDataDomain.EUIDDReportConfig, EReportConfig.EFGHCurrent)) & "'"
            .Formulas(12) = "FGHFtp='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EUIDataDomain.EUIDDReportConfig, EReportConfig.EFGHFtp)) & "'"
            .Formulas(13) = "FMail='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EUIDataDomain.EUIDDReportConfig, EReportConfig.EMail)) & "'"

            ' The report file name comes from configuration, with DesignReport\TransConfig.rpt as
            ' the default, and is resolved under G7Path.
            Visible = GGlobal.Config.ReadString("Report", "ReportConfig", "DesignReport\TransConfig.rpt", ReportName, False)

            .ReportFileName = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\" & ReportName
            .WindowState = System.Windows.Forms.FormWindowState.Maximized
            .Destination = GUI.GReportViewer.DestinationEnum.CRPEDestinationWindow

            ' SubreportToChange selects which report the next Connect applies to. The CASHDESK
            ' subreport uses the GD DSN, and the main report, selected by the empty name, uses the
            ' GT DSN, so each pair must stay in this order.
            .SubreportToChange = "CASHDESK"
            Conn = "DSN=" & UpgradeSupport.GDataGDGlobal_definst.GD.DSN & ";UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password & ";"
            .Connect = Conn

            .SubreportToChange = ""
            Conn = "DSN=" & UpgradeSupport.GTransmissionGTGlobal_definst.GT.DSN & ";UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password & ";"
            .Connect = Conn

            .Action = 1

        End With

        Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub cmdSearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSearch.Click
        ' Once Modify is true, it stays true whatever the picture browser returns.
        Modify = Modify Or (GUI.GGUI.PicBrowser(mskLogo.Text))
    End Sub

    Private Sub cmdSearchFloppyDisk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSearchFloppyDisk.Click

        Dim ChosenFloppy As String

        ' An empty result means no folder was chosen. Setting the text raises
        ' mskFloppyDisk_TextChanged, which marks the form modified.
        ChosenFloppy = GUI.GGUI.ShowFolders("", Nothing)

        If ChosenFloppy <> "" Then
            mskFloppyDisk.Text = ChosenFloppy
            mskFloppyDisk.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Order matters here. InitList must run before LoadList so the value items exist, and filling
    ''' the text boxes and mail fields fires change handlers that raise Modify, so Modify is cleared
    ''' only after UpdateContext. The master cash desk codes are looked up last.
    ''' </summary>
    Private Sub frmConfig_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim CashDesk As New GData.GCashDesk
        Dim Visible As Boolean

        Cal = False

        ' The form is scaled now: the tab pages lay out (see New).
        For Each page As TabPage In SSTab1.TabPages
            page.ResumeLayout()
        Next
        LoadMessage()

        mskLogo.Text = UI.PictureName
        mskFloppyDisk.Text = UpgradeSupport.GBasicGBGlobal_definst.GB.Drive

        InitList()

        LoadList()

        LoadConfigMail()

        UpdateContext()

        Modify = False

        ' The same CashDesk object is reused for both lookups, so each code is copied out before
        ' the next call overwrites it.
        Visible = UI.CashDesk.FindMaster(CashDesk, GData.GDeclaration.ETransmissionDirection.ETDexport)
        If Visible Then CodeMasterCashDeskAD = CashDesk.Code.Value

        Visible = UI.CashDesk.FindMaster(CashDesk, GData.GDeclaration.ETransmissionDirection.ETDPlanning)
        If Visible Then CodeMasterCashDeskGD = CashDesk.Code.Value

    End Sub

    Private Sub LoadMessage()

        Me.Text = MMessage.FindMessage(EUIDataDomain.EUIDDConfig, ELabel.ETitle)
        cmdOK.Text = MMessage.FindMessage(EUIDataDomain.EUIDDConfig, ELabel.ELOK)
        cmdCancel.Text = MMessage.FindMessage(EUIDataDomain.EUIDDConfig, ELabel.ELCancel)
        cmdHelp.Text = MMessage.FindMessage(EUIDataDomain.EUIDDConfig, ELabel.ELHelp)

        cmdOpen.Text = MMessage.FindMessage(EUIDataDomain.EUIDDConfig, ELabel.EcmdOpen)
        cmdPrint.Text = MMessage.FindMessage(EUIDataDomain.EUIDDConfig, ELabel.Ecmdprint)

        tabCashDesks.Text = MMessage.FindMessage(EUIDataDomain.EUIDDConfig, ELabel.ETabCashDesks)
        tabConfigUI.Text = MMessage.FindMessage(EUIDataDomain.EUIDDConfig, ELabel.ETabConfigUI)
        tabConfigMail.Text = MMessage.FindMessage(EUIDataDomain.EUIDDConfig, ELabel.ETabConfigMail)

        ' The code column gets an empty caption, while the label column carries the cash desk
        ' caption.
        List.Columns(CCASHDESK).Caption = ""
        List.Columns(CLABEL).Caption = MMessage.FindMessage(EUIDataDomain.EUIDDConfig, ELabel.ELColCashDesk)
        List.Columns(CPATH).Caption = MMessage.FindMessage(EUIDataDomain.EUIDDConfig, ELabel.ELColNetwork)
        List.Columns(CUSER).Caption = MMessage.FindMessage(EUIDataDomain.EUIDDConfig, ELabel.ELColUser)
        List.Columns(CPASSWORD).Caption = MMessage.FindMessage(EUIDataDomain.EUIDDConfig, ELabel.ELColPassword)
        List.Columns(CCURRENT).Caption = MMessage.FindMessage(EUIDataDomain.EUIDDConfig, ELabel.ELColCurrent)
        List.Columns(CFTP).Caption = MMessage.FindMessage(EUIDataDomain.EUIDDConfig, ELabel.ELColFtp)

        lblPathPict.Text = MMessage.FindMessage(EUIDataDomain.EUIDDConfig, ELabel.EPathPict)
        cmdSearch.Text = MMessage.FindMessage(EUIDataDomain.EUIDDConfig, ELabel.EcmdSearch) & " ..."
        dt = MMessage.FindMessage(EUIDataDomain.EUIDDConfig, ELabel.Edt) & " ..."

        lblFloppyDisk.Text = MMessage.FindMessage(EUIDataDomain.EUIDDConfig, ELabel.EPathFloppyDisk)
        cmdSearchFloppyDisk.Text = MMessage.FindMessage(EUIDataDomain.EUIDDConfig, ELabel.EcmdSearch) & " ..."

        lblMailSender.Text = MMessage.FindMessage(EUIDataDomain.EUIDDConfig, ELabel.ElblMailSender)
        lblSmtpServer.Text = MMessage.FindMessage(EUIDataDomain.EUIDDConfig, ELabel.ElblSmtpServer)
        lblSmtpPort.Text = MMessage.FindMessage(EUIDataDomain.EUIDDConfig, ELabel.ElblSmtpPort)
        lblSmtpLogin.Text = MMessage.FindMessage(EUIDataDomain.EUIDDConfig, ELabel.ElblSmtpLogin)
        lblSmtpPassword.Text = MMessage.FindMessage(EUIDataDomain.EUIDDConfig, ELabel.ElblSmtpPassword)
        chkSSL.Text = MMessage.FindMessage(EUIDataDomain.EUIDDConfig, ELabel.chkSSL)

    End Sub

    ''' <summary>
    ''' Asks for confirmation only when OK is enabled, something was modified and Cancel started the
    ''' close. Answering No cancels the close and resets Cal, so a later close not started by Cancel
    ''' goes through without asking.
    ''' </summary>
    Private Sub frmConfig_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If cmdOK.Enabled Then
            If Modify And Cal Then

                Dim TypeMessageBox As GUI.GDeclaration.ETypeMessageBox
                TypeMessageBox = GUI.GDeclaration.ETypeMessageBox.EConfirmationUndoChange
                If GUI.GMessageBox.Display(TypeMessageBox) = MsgBoxResult.No Then
                    e.Cancel = True
                    Cal = False
                Else
                End If
            Else
            End If
        Else
        End If
    End Sub

    Private Sub List_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List.DoubleClick
        ' Double-clicking does nothing unless the Open button is enabled.
        If cmdOpen.Enabled Then
            cmdOpen_Click(cmdOpen, New System.EventArgs())
        End If
    End Sub

    Private Sub mskFloppyDisk_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskFloppyDisk.TextChanged
        Modify = True
    End Sub

    Private Sub mskFloppyDisk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskFloppyDisk.Click
        ' Clicking the field alone marks the form modified, even if the text is not changed.
        Modify = True
    End Sub

    Private Sub mskLogo_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLogo.TextChanged
        Modify = True
    End Sub

    Private Sub mskLogo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLogo.Click
        ' As with the floppy field, clicking is enough to mark the form modified.
        Modify = True
    End Sub

    ''' <summary>
    ''' Enables OK only when the cashier has the STConfigurationUpd right and the mail fields are
    ''' consistent. The port must be empty or a valid integer, and once the sender or the server is
    ''' filled, both must be. For example, a sender with an empty server disables OK. And is used
    ''' instead of AndAlso, so every IsFieldValid call runs and each label is checked every time.
    ''' </summary>
    Private Sub UpdateContext()
        Dim Allow As Boolean
        Dim ConfigMail As Boolean
        Allow = UI.Cashier.Allow("STConfigurationUpd")

        Allow = Allow And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(gnumSmtpPort.Text = "" Or UpgradeSupport.GUIGUIGlobal_definst.GU.IsIntegerFieldValid(gnumSmtpPort.Text), lblSmtpPort)
        ConfigMail = (txtMailSender.Text <> "") Or (txtSmtpServer.Text <> "")
        Allow = Allow And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid((Not ConfigMail) Or txtSmtpServer.Text <> "", lblSmtpServer)
        Allow = Allow And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid((Not ConfigMail) Or txtMailSender.Text <> "", lblMailSender)
        cmdOK.Enabled = Allow
    End Sub

    Private Sub txtMailSender_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMailSender.TextChanged
        Modify = True
        UpdateContext()
    End Sub

    Private Sub txtSmtpServer_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSmtpServer.TextChanged
        Modify = True
        UpdateContext()
    End Sub

    Private Sub gnumSmtpPort_Change(ByVal Sender As System.Object, ByVal e As GXNumeric.GNumeric.ChangeEventArgs) Handles gnumSmtpPort.Change
        Modify = True
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Login, password and SSL are not validated, so these handlers only raise Modify and do not
    ''' call UpdateContext.
    ''' </summary>
    Private Sub txtSmtpLogin_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSmtpLogin.TextChanged
        Modify = True
    End Sub

    Private Sub txtSmtpPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSmtpPassword.TextChanged
        Modify = True
    End Sub

    Private Sub chkSSL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSSL.CheckedChanged
        Modify = True
    End Sub

End Class
