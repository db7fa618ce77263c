''' <summary>
''' Edits one cash desk's transmission settings in the caller-supplied TC: a network folder path,
''' mail exchange, or FTP with a login. Load fills the captions and decides whether the desk is
''' locked to the company's FTP settings, which it then writes straight into TC. It copies TC into
''' the controls and calls UpdateContext, which recomputes which controls are enabled and visible,
''' the path caption and whether OK is allowed. Change handlers mark GModify and rerun
''' UpdateContext, but only after bComponentsLoaded is set at the end of Load. OK copies the
''' controls back into TC through GetData, Cancel closes without writing, and Test FTP runs GetData
''' into a throwaway config.
''' </summary>
Friend Class frmConfigDetail
    Inherits System.Windows.Forms.Form
	''' <summary>
	''' Edited in place and read by LoadMessage and Load, so it must be assigned before the form is
	''' shown.
	''' </summary>
	Public TC As GTransmission.GTransmissionConfig
	''' <summary>
	''' Set to True by any user edit after loading and to False by Cancel; OK leaves it as the edits
	''' set it.
	''' </summary>
	Public GModify As Boolean
	''' <summary>
	''' Stays False while Load fills the controls, so those assignments neither count as edits nor
	''' rerun UpdateContext before setup is done.
	''' </summary>
	Private bComponentsLoaded As Boolean

    ''' <summary>
    ''' Each value is a message ID in the EUIDDConfigDetail domain, passed to FindMessage; gaps in
    ''' the numbering are simply not used by this form.
    ''' </summary>
    Private Enum EfrmConfigDetail
        ETitle = 0
        ElblNetworkPath = 1
        EcmdSearch = 2
        EoptNetwork = 4
        ElblUser = 7
        ElblPassword = 8
        EfraCurrent = 11
        ELSourcePathEqualDestPath = 12
        EchkFtp = 13
        ElblComputer = 14
        EcmdTestFtp = 15
        ETestFtpOK = 16
        EFraLogin = 17
        EoptMail = 18
        ElblReceiver = 19
    End Enum

    ''' <summary>
    ''' True only when desk and company both allow FTP and this desk is the company's central desk;
    ''' it locks the form to the company FTP settings.
    ''' </summary>
    Private bUseFTP As Boolean
    ''' <summary>
    ''' Network path stored on the desk record; when it is not blank, it replaces the typed path in
    ''' network mode without FTP.
    ''' </summary>
    Private ForceNetworkPath As String

    Private Sub LoadMessage()
        Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDConfigDetail, EfrmConfigDetail.ETitle) & " " & _
                TC.CashDeskCode.Value
        cmdSearch.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDConfigDetail, EfrmConfigDetail.EcmdSearch) & "..."
        chkFtp.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDConfigDetail, EfrmConfigDetail.EchkFtp)
        optNetwork.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDConfigDetail, EfrmConfigDetail.EoptNetwork)
        optMail.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDConfigDetail, EfrmConfigDetail.EoptMail)
        lblUserModem.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDConfigDetail, EfrmConfigDetail.ElblUser)
        lblPassword.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDConfigDetail, EfrmConfigDetail.ElblPassword)
        fraCurrent.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDConfigDetail, EfrmConfigDetail.EfraCurrent)
        cmdTestFtp.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDConfigDetail, EfrmConfigDetail.EcmdTestFtp)
        fraLogin.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDConfigDetail, EfrmConfigDetail.EFraLogin)
        ' OK and Cancel captions come from the global translator rather than from this form's
        ' message domain.
        cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDMOK)
        cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.GCancel)
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, _
        ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        GModify = False
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, _
        ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        GetData(TC)
        Me.Close()
    End Sub

    Private Sub GetData(ByRef ConfigData As GTransmission.GTransmissionConfig)
        Dim bSelect As Boolean = chkFtp.Checked
        With ConfigData
            .UseFTP.Value = bSelect
            ' Spaces are trimmed first, then any trailing backslashes, so " C:\Out\\ " is stored
            ' as "C:\Out".
            .NetworkPath.Value = txtNetworkPath.Text.Trim.TrimEnd("\"c)
            ' A blank path gives CTNone whatever option is chosen; otherwise the mail option takes
            ' precedence over network.
            If Trim(txtNetworkPath.Text) = "" Then
                .Current = GTransmission.GDeclaration.ECurrentTransmission.CTNone
            Else
                If optMail.Checked Then
                    .Current = GTransmission.GDeclaration.ECurrentTransmission.EMessageExchange
                Else
                    .Current = GTransmission.GDeclaration.ECurrentTransmission.ENetworkPath
                End If
            End If
            ' The login is kept only with FTP checked; otherwise both fields are stored empty.
            If bSelect Then
                .UserModem.Value = txtUserModem.Text
                .Password.Value = txtPassword.Text
            Else
                .UserModem.Value = ""
                .Password.Value = ""
            End If
        End With
    End Sub

    Private Sub cmdSearch_Click(ByVal eventSender As System.Object, _
        ByVal eventArgs As System.EventArgs) Handles cmdSearch.Click
        Dim sResult As String = GUI.GGUI.ShowFolders(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDConfig, 13), Nothing)
        ' An empty result leaves the path untouched; a single trailing backslash is removed, so
        ' "D:\" becomes "D:".
        If sResult <> "" Then
            If Microsoft.VisualBasic.Right(sResult, 1) = "\" Then
                sResult = Microsoft.VisualBasic.Left(sResult, Len(sResult) - 1)
            End If
            ' Setting the text raises TextChanged, which marks the form modified and reruns
            ' UpdateContext.
            txtNetworkPath.Text = sResult
        End If
    End Sub

    Private Sub cmdTestFtp_Click(ByVal eventSender As System.Object, _
        ByVal eventArgs As System.EventArgs) Handles cmdTestFtp.Click
        Me.Cursor = Windows.Forms.Cursors.WaitCursor
        ' Testing works on a fresh config so TC is not changed until OK.
        Dim TempTransConfig As GTransmission.GTransmissionConfig
        TempTransConfig = New GTransmission.GTransmissionConfig()
        GetData(TempTransConfig)
        ' On success, the session opened by SelectDestination is closed before the message
        ' appears; both branches restore the cursor before showing any dialog.
        If UpgradeSupport.GTransmissionGTGlobal_definst.GT.TransNet.SelectDestination(TempTransConfig, GGlobal.UI.CashDesk) Then
            UpgradeSupport.GTransmissionGTGlobal_definst.GT.TransNet.CloseSession()
            Me.Cursor = Windows.Forms.Cursors.Default
            MsgBox(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDConfigDetail, EfrmConfigDetail.ETestFtpOK), MsgBoxStyle.OkOnly, GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDConfigDetail, EfrmConfigDetail.ETitle))
        Else
            Me.Cursor = Windows.Forms.Cursors.Default
            GUI.GErrorMessage.Display(UpgradeSupport.GTransmissionGTGlobal_definst.GT.Error, True, "")
        End If
    End Sub

    Private Sub frmConfigDetail_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        LoadMessage()

        ' Both desk and company must allow FTP; then FindCentral must succeed and the central desk
        ' code must match this desk, otherwise bUseFTP keeps its default of False.
        If GGlobal.UI.CashDesk.UseFtp AndAlso GGlobal.UI.Company.FtpEnabled Then
            Dim obj As GData.GCashDesk = New GData.GCashDesk
            bUseFTP = UpgradeSupport.GDataGDGlobal_definst.GD.FindCentral(GGlobal.UI.Company.Code, obj) AndAlso obj.Code.Value = TC.CashDeskCode.Value
        End If
        If bUseFTP Then
            optMail.Enabled = False
            chkFtp.Enabled = False
            txtNetworkPath.Enabled = False
            txtUserModem.Enabled = False
            txtPassword.Enabled = False
            ' The company FTP values go into TC at once so that the control assignments below show
            ' them.
            TC.Current = GTransmission.GDeclaration.ECurrentTransmission.ENetworkPath
            TC.NetworkPath.Value = GGlobal.UI.Company.FtpHost
            TC.UserModem.Value = GGlobal.UI.Company.FtpUser
            TC.Password.Value = GGlobal.UI.Company.FtpPassword
            TC.UseFTP.Value = True
        Else
            ' Mail exchange can be chosen only when the mail configuration reports itself valid.
            optMail.Enabled = UpgradeSupport.GTransmissionGTGlobal_definst.GT.ConfigMail.IsValid()
            ' If no desk record is found, ForceNetworkPath stays Nothing, which IsNullOrWhiteSpace
            ' treats as blank.
            Dim cd As GData.GCashDesk = GData.GDataProxy.GetCashDesk(TC.CompanyCode, TC.CashDeskCode)
            If cd IsNot Nothing Then
                ForceNetworkPath = cd.NetworkPath.Value
            End If
        End If

        txtNetworkPath.Text = TC.NetworkPath.Value
        chkFtp.Checked = TC.UseFTP.Value
        ' Any value other than EMessageExchange, CTNone included, shows the network option.
        Select Case TC.Current
            Case GTransmission.GDeclaration.ECurrentTransmission.EMessageExchange
                optMail.Checked = True
            Case Else
                optNetwork.Checked = True
        End Select
        txtUserModem.Text = TC.UserModem.Value
        txtPassword.Text = TC.Password.Value
        ' Cashiers who are not admins see the password masked with asterisks.
        txtPassword.PasswordChar = CChar(IIf(GGlobal.UI.Cashier.IsAdmin(), "", "*"))
        ' Called before bComponentsLoaded is set, so control changes made inside it during Load do
        ' not reach the change handlers.
        UpdateContext()

        bComponentsLoaded = True
    End Sub

    Private Sub UpdateContext()
        Dim bUseMail As Boolean = optMail.Checked
        ' When locked to company FTP, the enabled states set in Load are left as they are.
        If Not bUseFTP Then

            ' Mail mode forces FTP off; after loading, unchecking chkFtp raises its handler, which
            ' runs UpdateContext again.
            If bUseMail Then
                chkFtp.Enabled = False
                chkFtp.Checked = False
                txtNetworkPath.Enabled = True
            Else
                chkFtp.Enabled = True
                txtNetworkPath.Enabled = True
                ' The forced path applies only in network mode without FTP: it overwrites whatever
                ' was typed and locks the box.
                If Not String.IsNullOrWhiteSpace(ForceNetworkPath) And Not chkFtp.Checked Then
                    txtNetworkPath.Text = ForceNetworkPath
                    txtNetworkPath.Enabled = False
                End If
            End If
        End If

        Dim bFtpChecked As Boolean = chkFtp.Checked
        Dim bUseNetwork As Boolean = optNetwork.Checked

        ' Folder browsing is offered only for a plain network path, and it follows the path box's
        ' enabled state.
        cmdSearch.Visible = bUseNetwork And Not bFtpChecked
        cmdSearch.Enabled = txtNetworkPath.Enabled
        cmdTestFtp.Visible = bFtpChecked
        fraLogin.Enabled = bFtpChecked


        ' Caption priority is mail, then FTP, then network path.
        Dim iLabel As EfrmConfigDetail
        If bUseMail Then
            iLabel = EfrmConfigDetail.ElblReceiver
        ElseIf bFtpChecked Then
            iLabel = EfrmConfigDetail.ElblComputer
        Else
            iLabel = EfrmConfigDetail.ElblNetworkPath
        End If
        lblNetworkPath.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDConfigDetail, CInt(iLabel))

        ' OK needs a non-blank path, and with FTP also a non-blank user and password. For example,
        ' with FTP checked and an empty password, both OK and Test stay disabled.
        Dim bEnabled As Boolean = UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Not String.IsNullOrWhiteSpace(txtNetworkPath.Text), lblNetworkPath)
        If bFtpChecked Then
            bEnabled = bEnabled And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Not String.IsNullOrWhiteSpace(txtUserModem.Text), lblUserModem)
            bEnabled = bEnabled And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Not String.IsNullOrWhiteSpace(txtPassword.Text), lblPassword)
        Else
            ' With FTP off, the login labels are passed True so they count as valid.
            UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(True, lblUserModem)
            UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(True, lblPassword)
        End If
        cmdOK.Enabled = bEnabled
        cmdTestFtp.Enabled = bEnabled And bFtpChecked
    End Sub

    Private Sub txtNetworkPath_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtNetworkPath.TextChanged
        If Not bComponentsLoaded Then Exit Sub
        GModify = True
        UpdateContext()
    End Sub

    Private Sub chkDirect_CheckedChanged(ByVal eventSender As System.Object, _
        ByVal eventArgs As System.EventArgs)
        If Not bComponentsLoaded Then Exit Sub
        GModify = True
        UpdateContext()
    End Sub

    Private Sub chkFtp_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkFtp.CheckedChanged
        If Not bComponentsLoaded Then Exit Sub
        GModify = True
        UpdateContext()
    End Sub

    Private Sub txtPassword_TextChanged(ByVal eventSender As System.Object, _
        ByVal eventArgs As System.EventArgs) Handles txtPassword.TextChanged
        If Not bComponentsLoaded Then Exit Sub
        GModify = True
        UpdateContext()
    End Sub

    Private Sub txtUserModem_TextChanged(ByVal eventSender As System.Object, _
        ByVal eventArgs As System.EventArgs) Handles txtUserModem.TextChanged
        If Not bComponentsLoaded Then Exit Sub
        GModify = True
        UpdateContext()
    End Sub

    Private Sub cmbModemNum_TextChanged(ByVal eventSender As System.Object, _
        ByVal eventArgs As System.EventArgs)
        If Not bComponentsLoaded Then Exit Sub
        GModify = True
        UpdateContext()
    End Sub

    Private Sub cmbModemNum_SelectedIndexChanged(ByVal eventSender As System.Object, _
        ByVal eventArgs As System.EventArgs)
        If Not bComponentsLoaded Then Exit Sub
        GModify = True
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Both options share this handler; the static flag blocks re-entry, because unchecking the
    ''' other button here raises its own CheckedChanged.
    ''' </summary>
    Private Sub optCurrent_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optMail.CheckedChanged, optNetwork.CheckedChanged
        If Not bComponentsLoaded Then Exit Sub
        Static bAlreadyUpdating As Boolean
        If bAlreadyUpdating Then Exit Sub
        bAlreadyUpdating = True

        Dim rButton As RadioButton = CType(eventSender, RadioButton)
        Dim rButtons() As RadioButton = {optNetwork, optMail}
        ' Only the button that became checked acts. Clicking optMail unchecks optNetwork, and the
        ' event that raises is ignored by the flag.
        If rButton.Checked Then
            For Each r As RadioButton In rButtons
                If r IsNot rButton Then r.Checked = False
            Next
            GModify = True
            UpdateContext()
        End If

        ' Clearing the flag lets the next user click through.
        bAlreadyUpdating = False
    End Sub
End Class
