Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports GPLApplication

''' <summary>
''' Connection dialog for the transmission application. On load it centres itself, sets its title,
''' icon and captions, and fills the company combo from the Company table. When there is only one
''' company, the combo is locked to it. OK looks up the company, then either accepts a fixed
''' administrator user code and password and sets bConnectAdmin, or connects through GD.Connect. On
''' that normal path it checks the cashier's "STransmission" right and, when partial account
''' invoices are enabled, initialises GT's GI and GA for the company. mContinue records success, and
''' the Closed handler turns it into the dialog result the caller reads.
''' </summary>
Friend Class frmConnect
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to True only by a successful OK and read in the Closed handler, so any other way of
    ''' closing yields Cancel.
    ''' </summary>
    Private mContinue As Boolean
    Private MyForm As New GUI.GForm
    ''' <summary>
    ''' Values are message numbers passed to MMessage.FindMessage in LoadMessage; changing one
    ''' changes which caption its control receives.
    ''' </summary>
    Private Enum ELabel
        ELOK = 1
        ELCancel = 2
        ELlblPassword = 3
        ELlblUserCode = 4
        ELlblCompanyCode = 5
        ELFraUser = 6
    End Enum
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Close()
    End Sub
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim mUserCode As New GBasic.GBString
        Dim mPwd As New GBasic.GBString
        Dim CMsgBox As New GUI.GMessageBox
        Dim bOk, IsAdmin As Boolean
        Dim CErrorMessage As New GUI.GErrorMessage

        bOk = True
        IsAdmin = True

        UI.Company.Code.Value = GComboExp.Text

        mUserCode.Value = mskUserCode.Text
        mPwd.Value = mskPassword.Text
        bOk = GDataGDGlobal_definst.GD.FindCompany(UI.Company.Code, UI.Company)

        ' Both comparisons are binary, so case matters: "admin" is not taken as the administrator
        ' and goes through the normal connection instead.
        If StrComp(mUserCode.Value, "ADMIN", CompareMethod.Binary) <> 0 Then IsAdmin = False
        If IsAdmin Then If StrComp(mPwd.Value, "dictionnaire", CompareMethod.Binary) <> 0 Then IsAdmin = False

        If IsAdmin Then
            bConnectAdmin = True
            mContinue = True
            Me.Close()
        Else
            bConnectAdmin = False
            ' Each following step runs only while bOk is still True, so the first failing step
            ' stops the chain and leads to the error display below.
            bOk = GDataGDGlobal_definst.GD.Connect(UI.Company.Code, mUserCode, mPwd, True, UI.Cashier, UI.CashDesk)

            If bOk And Not IsAdmin Then
                bOk = UI.Cashier.Allow("STransmission")
            End If

            If IsPartialAccountInvoiceEnabled() Then
                If bOk And Not IsAdmin Then bOk = GTransmissionGTGlobal_definst.GT.InitGI(UI.Company.Code)
                If bOk And Not IsAdmin Then bOk = GTransmissionGTGlobal_definst.GT.InitGA(UI.Company.Code)
            End If

            If Not bOk Then
                GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, False, "")
            Else
                mContinue = True
                Me.Cursor = Cursors.WaitCursor
                Me.Close()
            End If
        End If
    End Sub
    Private Sub frmConnect_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' An empty bound value means no company is preselected, so focus starts on the combo; when
        ' Load has bound the single company, focus goes straight to the user code.
        If GComboExp.BoundText = "" Then
            GComboExp.Focus()
        Else
            mskUserCode.Focus()
        End If
    End Sub
    Private Sub frmConnect_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        MyForm.Frm = Me
        MyForm.CenterScreen()
        mContinue = False

        Me.Text = GGPLApplication_definst.GetApplicationTitle(ApplicationEnum.ETransmission)
        Me.Icon = GGPLApplication_definst.GetApplicationIcon(ApplicationEnum.ETransmission)

        Call LoadMessage()
        Call LoadCombo()

        ' With exactly one company, the combo is preset to GD.CompanyCode and disabled so the user
        ' cannot change it.
        If GDataGDGlobal_definst.GD.NumberOfCompany = 1 Then
            GComboExp.BoundText = GDataGDGlobal_definst.GD.CompanyCode.Value
            GComboExp.GEnabled = False
        End If
    End Sub
    Private Sub frmConnect_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
        ' Runs on every close, including Cancel and the window's close box, so the dialog result
        ' always reflects mContinue.
        Me.DialogResult = IIf(mContinue, System.Windows.Forms.DialogResult.OK, System.Windows.Forms.DialogResult.Cancel)
        ' Errors from GConnectClose are ignored so that closing the form always completes.
        On Error Resume Next
        GComboExp.GConnectClose()
        On Error GoTo 0
    End Sub
    Private Sub LoadMessage()
        cmdOK.Text = MMessage.FindMessage(EUIDataDomain.EUIDDConnect, ELabel.ELOK)
        cmdCancel.Text = MMessage.FindMessage(EUIDataDomain.EUIDDConnect, ELabel.ELCancel)
        lblPassword.Text = MMessage.FindMessage(EUIDataDomain.EUIDDConnect, ELabel.ELlblPassword)
        lblUserCode.Text = MMessage.FindMessage(EUIDataDomain.EUIDDConnect, ELabel.ELlblUserCode)
        lblCompanyCode.Text = MMessage.FindMessage(EUIDataDomain.EUIDDConnect, ELabel.ELlblCompanyCode)
        fraUser.Text = MMessage.FindMessage(EUIDataDomain.EUIDDConnect, ELabel.ELFraUser)
    End Sub
    Private Sub LoadCombo()
        Dim WFill As String

        ' CCode is the trimmed code bound as the combo's value, while CodeLabel is the code and
        ' name shown in the list.
        WFill = " Select ltrim(rtrim(Code)) as CCode,Code+' '+Name As CodeLabel"
        WFill = WFill & " from Company "
        WFill = WFill & " order by Code,Name"

        GComboExp.DSN = GDataGDGlobal_definst.GD.DSN
        GComboExp.SQL = WFill
        GComboExp.BoundColumn = "CCode"
        GComboExp.ListField = "CodeLabel"

    End Sub
End Class
