Option Strict Off
Option Explicit On

''' <summary>
''' A login of the web sale site (GSydeLor.ShowWebLogin): its user, password, cash desk, default
''' contract and miles management. OK saves it, as a new login when its user has none yet.
''' </summary>
Friend Class frmWebLogin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The object passed to the constructor. OK writes the edits into this same object, so the
    ''' caller sees them.
    ''' </summary>
    Private WebLogin As DallaBex.GWebLogin

    ''' <summary>
    ''' Load reads WebLogin's fields, so webLog must not be Nothing.
    ''' </summary>
    Public Sub New(ByVal webLog As DallaBex.GWebLogin)
        MyBase.New()
        InitializeComponent()
        WebLogin = webLog
    End Sub

    Private Sub frmWebLogin_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim Domain As Integer = GDeclaration.ESydeLorDomain.EGWGCDLogin

        Text = MMessage.FindMessage(Domain, 0)
        lblUser.Text = MMessage.FindMessage(Domain, 1)
        lblPassword.Text = MMessage.FindMessage(Domain, 2)
        lblCashDesk.Text = MMessage.FindMessage(Domain, 3)
        lblContract.Text = MMessage.FindMessage(Domain, 4)
        chkMiles.Text = MMessage.FindMessage(Domain, 5)
        cmdOK.Text = MMessage.FindMessage(Domain, 6)
        cmdCancel.Text = MMessage.FindMessage(Domain, 7)

        ' A login without a company takes the current one before OK uses the company and user to
        ' look it up.
        If WebLogin.CompanyCode.Value = "" Then WebLogin.CompanyCode.Value = GGC.CompanyCode.Value
        txtUser.Text = WebLogin.User.Value
        ' The user is the login's key: an existing login keeps it.
        txtUser.ReadOnly = WebLogin.User.Value <> ""
        txtPassword.Text = WebLogin.Password.Value
        txtCashDesk.Text = WebLogin.CashDeskNumber.Value
        txtContract.Text = WebLogin.DefaultContractCode.Value
        chkMiles.Checked = WebLogin.MilesManagement.Value
        UpdateContext()
    End Sub

    ''' <summary>
    ''' OK is enabled only when the user, once trimmed, is not blank. IsFieldValid also marks
    ''' lblUser.
    ''' </summary>
    Private Sub UpdateContext()
        cmdOK.Enabled = GU.IsFieldValid(Trim(txtUser.Text) <> "", lblUser)
    End Sub

    Private Sub txtUser_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtUser.TextChanged
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Stored is loaded only to test whether a login already exists for this company and user.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim Stored As New DallaBex.GWebLogin
        Dim bRet As Boolean

        With WebLogin
            .User.Value = Trim(txtUser.Text)
            ' The password is kept as typed, while the other text fields are trimmed.
            .Password.Value = txtPassword.Text
            .CashDeskNumber.Value = Trim(txtCashDesk.Text)
            .DefaultContractCode.Value = Trim(txtContract.Text)
            .MilesManagement.Value = chkMiles.Checked
            ' An existing login is updated and a missing one is added. Both calls pass True.
            If Stored.Load(.CompanyCode.Value, .User.Value) Then
                bRet = .Update(True)
            Else
                bRet = .AddNew(True)
            End If
        End With
        If bRet Then
            Close()
        Else
            ' On failure the form stays open with the edited values, and the error held in
            ' GGC.Error is shown.
            GUI.GErrorMessage.Display(GGC.Error)
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Close()
    End Sub

End Class
