' Provides the window for creating or editing one payment order, whose record lives in the shared
' GGC.PayOrder object. On load it fills the combos and then either prepares a new order with a
' generated code or finds an existing one by PaymentTable and PayOrderCode and copies it into the
' controls. Each edit handler sets the Modify flag and calls UpdateContext, which enables OK only
' while every date field and the pay type are valid. When the amount is in another currency, its
' main-currency equivalent is kept in Amount, and diff holds the rounding difference that the plus
' and minus buttons choose. OK copies the controls back into GGC.PayOrder and adds or updates it,
' while Cancel discards it.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Friend Class mdiPaymentOrder
	Inherits System.Windows.Forms.Form
	
    '   *    The purpose of this module is allow you to creation,modification orpay order info
	'################Les Classes qui servent**********************
	Public frmMain As System.Windows.Forms.Form
	''' <summary>
	''' Currency last found for the currency combo. Amount conversion and the amount display format
	''' both use it.
	''' </summary>
	Private PayCurrency As New GData.GCurrency
	Private Comp As GData.GCompany
	
	'######Les Variables globales utiliser ######
	Public PayOrderCode As New GBasic.GBString
	''' <summary>
	''' Amount in the main currency. It is saved as the order's Amount, while the typed amount is
	''' saved as CurrencyAmount.
	''' </summary>
	Private Amount As New GBasic.GBDouble
	''' <summary>
	''' Rounded main amount minus the exact converted amount. It is set by the plus and minus
	''' buttons and reset to zero whenever the typed amount changes.
	''' </summary>
	Private diff As Double
	''' <summary>
	''' Work table the order belongs to. It picks the title, the table searched on load, whether the
	''' encash date is shown and whether cancel fields are saved.
	''' </summary>
	Public PaymentTable As DallaBex.GDeclaration.EPaymentOrderWorkTable
	''' <summary>
	''' Cashier right to create or update payments, read on load. Without it OK stays disabled.
	''' </summary>
	Private AllowUpd As Boolean
	''' <summary>
	''' Set by the caller before the form loads: True builds a new order, False loads the one named
	''' by PayOrderCode.
	''' </summary>
	Public Create As Boolean
	''' <summary>
	''' Dirty flag set by every edit handler and cleared at the end of load. OK only saves, and
	''' Cancel only asks for confirmation, when it or Create is set.
	''' </summary>
	Private Modify As Boolean
	
	''' <summary>
	''' Each caption is fetched by its ordinal here, so inserting or reordering members changes
	''' which message each control receives.
	''' </summary>
	Private Enum ELabel
		ETitle
		EfraId
		ElblCode
		ElblClient
		EfraPayment
		ElblCreateDate
		ElblPayDate
		ElblEndDate
		ElblEncashDate
		ElblPayType
		ElblCurrency
		ElblExternalRef
		ElblComment
		ElblAmount
		EcmdOK
		EcmdCancel
		EcmdHelp
		EfraCancel
		ElblCancelDate
		ElblReason
		ETitleArchive
		ETitleCancel
		ETitleCurrent
		ETitleEnCash
		ElblB2B
	End Enum
	
	Private Enum EPayOrderStatusLabel
		EPOSLCurrent
		EPOSLCancel
		EPOSLEncash
		EPOSLArchive
	End Enum
	
	
	''' <summary>
	''' Sets the window title from the work table, then every label and button caption, all from the
	''' same message set. A PaymentTable value with no matching case leaves the title unchanged.
	''' </summary>
	Private Sub LoadMessage()
		Select Case PaymentTable
			Case DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTArchive
				Me.Text = GGlobal.MMessage.FindMessage(6, ELabel.ETitleArchive)
			Case DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTCancel
				Me.Text = GGlobal.MMessage.FindMessage(6, ELabel.ETitleCancel)
			Case DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTCurrent
				Me.Text = GGlobal.MMessage.FindMessage(6, ELabel.ETitleCurrent)
			Case DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTEncash
				Me.Text = GGlobal.MMessage.FindMessage(6, ELabel.ETitleEnCash)
		End Select
		Me.fraId.Text = GGlobal.MMessage.FindMessage(6, ELabel.EfraId)
		Me.lblCode.Text = GGlobal.MMessage.FindMessage(6, ELabel.ElblCode)
		Me.lblClient.Text = GGlobal.MMessage.FindMessage(6, ELabel.ElblClient)
		Me.lblB2B.Text = GGlobal.MMessage.FindMessage(6, ELabel.ElblB2B)
		Me.lblCreateDate.Text = GGlobal.MMessage.FindMessage(6, ELabel.ElblCreateDate)
		Me.lblPayDate.Text = GGlobal.MMessage.FindMessage(6, ELabel.ElblPayDate)
		Me.fraCancel.Text = GGlobal.MMessage.FindMessage(6, ELabel.EfraCancel)
		Me.lblCancelDate.Text = GGlobal.MMessage.FindMessage(6, ELabel.ElblCancelDate)
		Me.lblReason.Text = GGlobal.MMessage.FindMessage(6, ELabel.ElblReason)
		Me.lblEndDate.Text = GGlobal.MMessage.FindMessage(6, ELabel.ElblEndDate)
		Me.lblEncashDate.Text = GGlobal.MMessage.FindMessage(6, ELabel.ElblEncashDate)
		Me.lblPayType.Text = GGlobal.MMessage.FindMessage(6, ELabel.ElblPayType)
		Me.lblCurrency.Text = GGlobal.MMessage.FindMessage(6, ELabel.ElblCurrency)
		Me.lblExternalRef.Text = GGlobal.MMessage.FindMessage(6, ELabel.ElblExternalRef)
		Me.lblComment.Text = GGlobal.MMessage.FindMessage(6, ELabel.ElblComment)
		Me.lblAmount.Text = GGlobal.MMessage.FindMessage(6, ELabel.ElblAmount)
		Me.cmdOK.Text = GGlobal.MMessage.FindMessage(6, ELabel.EcmdOK)
		Me.cmdCancel.Text = GGlobal.MMessage.FindMessage(6, ELabel.EcmdCancel)
		Me.cmdHelp.Text = GGlobal.MMessage.FindMessage(6, ELabel.EcmdHelp)
		
	End Sub
	
	''' <summary>
	''' Builds "Name Surname (Code)" from the shared GGC.Client, so the client must be loaded before
	''' this is called.
	''' </summary>
	Private Function GetClientMess() As String
		GetClientMess = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.Client.Name.Value & " " & UpgradeSupport.DallaBexGGCGlobal_definst.GGC.Client.SurName.Value & " (" & UpgradeSupport.DallaBexGGCGlobal_definst.GGC.Client.Code.Value & ")"
	End Function
	
	''' <summary>
	''' Asks before discarding when the order is new or was edited. On any exit it clears the shared
	''' GGC.PayOrder so no half-edited order stays in it.
	''' </summary>
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        If Modify Or Create Then
            If ((mskPayDate.Text <> "") Or (mskPayDate.Text <> UpgradeSupport.GUIGUIGlobal_definst.GU.NODATE)) Then
                If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.EConfirmationUndoChange) = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If
        End If
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder = Nothing
		Me.Close()
	End Sub
	
	''' <summary>
	''' Rounds the main amount down. Example: Amount 13 and diff 0.6 give an exact value of 12.4, so
	''' Amount becomes 12 and diff becomes -0.4. The button is then disabled and plus enabled, so
	''' the two alternate.
	''' </summary>
	Private Sub cmdMinus_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMinus.Click
		Dim DiffCurrency As Double
		' Rebuilds the exact converted amount from the rounded value and its stored difference.
		' Fix then truncates it toward zero.
		DiffCurrency = System.Math.Abs(Amount.Value - diff)
		
		Amount.Value = Fix(DiffCurrency)
		lblAmountMainCur.Text = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurrency((Amount.Value), True)
		diff = Amount.Value - DiffCurrency
		cmdPlus.Enabled = True
		cmdMinus.Enabled = False
		Modify = True
		UpdateContext()
	End Sub
	
	''' <summary>
	''' Saves only for new or edited orders in creation, modification or duplication mode; in other
	''' cases OK just closes. On failure the form stays open and shows the error held in GGC.Error.
	''' </summary>
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim Success As Boolean
		
		Success = True
		If (Modify Or Create) And (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMModification Or _
			GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMDuplication Or _
			GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMCreation) Then
			
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			Success = SavePayOrder
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
		If Success Then
			Me.Close()
		Else
            GUI.GErrorMessage.Display(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.Error, True, "", "", Nothing)
        End If
	End Sub
	
	''' <summary>
	''' Copies every control into GGC.PayOrder and then calls AddNew for a new order or Update for
	''' an existing one. A date field holding a valid date is stored; NODATE or empty stores null;
	''' any other text leaves the loaded value unchanged.
	''' </summary>
	Private Function SavePayOrder() As Boolean
        Dim Success As Boolean

		Success = True
		UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.CompanyCode.Value = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CompanyCode.Value
		UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.Code.Value = Me.lblCodeValue.Text
		UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.Client_Code.Value = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.Client.Code.Value
		If GGlobal.GWGCI.StringIsDate((mskPayDate.Text)) Then
			UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.PaymentDate.Value = CDate(Me.mskPayDate.Text)
		Else
			If Me.mskPayDate.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.NODATE Or Me.mskPayDate.Text = "" Then
				UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.PaymentDate.SetDateNull()
			End If
		End If
		' Cancel date and reason are taken from the form only in the cancel table; elsewhere the
		' reason becomes "*" and the cancel date is nulled.
		If Me.PaymentTable = DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTCancel Then
			If GGlobal.GWGCI.StringIsDate((mskCancelDate.Text)) Then
				UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.CancelDate.Value = CDate(Me.mskCancelDate.Text)
			Else
				If Me.mskCancelDate.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.NODATE Then
					UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.CancelDate.SetDateNull()
				End If
			End If
			' A blank reason, including the space-coded empty row of the reason list, is stored as
			' "*".
			UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.CancelReason_ListCode.Value = CStr(IIf(Trim(GcboReason.BoundText) = "", "*", GcboReason.BoundText))
		Else
			UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.CancelReason_ListCode.Value = "*"
			UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.CancelDate.SetDateTimeNull()
			
		End If
		
		' Both combos return a code plus a company suffix, and each pair is stored together as one
		' reference.
		UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.PaymentTypeCode.Value = GcboPayType.GetSelectedCode
		UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.Payment_CompanyCode.Value = GcboPayType.GetSelectedSuffix
		UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.MainCurrencyCode.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.Code.Value
		UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.MainCurrency_CompanyCode.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.CompanyCode.Value
		UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.CurrencyCode.Value = GcboCurrency.GetSelectedCode
		UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.Currency_CompanyCode.Value = GcboCurrency.GetSelectedSuffix
		If GGlobal.GWGCI.StringIsDate((Me.mskEndDate.Text)) Then
			UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.EndValidityDate.Value = CDate(Me.mskEndDate.Text)
		Else
			If Me.mskEndDate.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.NODATE Or Me.mskEndDate.Text = "" Then
				UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.EndValidityDate.SetDateNull()
			End If
		End If
		If GGlobal.GWGCI.StringIsDate((mskEncashDate.Text)) Then
			UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.EncashDate.Value = CDate(Me.mskEncashDate.Text)
		Else
			If Me.mskEncashDate.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.NODATE Or Me.mskEncashDate.Text = "" Then
				UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.EncashDate.SetDateTimeNull()
			End If
		End If
		If mskAmount.Text <> "" Then
			UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.CurrencyAmount.Value = CDbl(mskAmount.Text)
		Else
			UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.CurrencyAmount.SetNull()
		End If
		' The main-currency amount and its rounding difference come from the form fields, not from
		' the controls.
		UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.Amount.Value = Amount.Value
		UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.Difference.Value = diff
		UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.ExternalRef.Value = mskRef.Text
		UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.Comment.Value = mskComment.Text
		If Success Then
			If Me.Create Then
				Success = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.AddNew(True)
			Else
				Success = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.Update(True)
			End If
		End If
		' The counter is advanced only after a successful insert, so the code GetCode builds next
		' is one higher.
		If Success And Me.Create Then
			UpgradeSupport.DallaBexGGCGlobal_definst.GGC.LastPayOrderCode = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.LastPayOrderCode + 1
		End If
		SavePayOrder = Success
	End Function
	
	''' <summary>
	''' Rounds the main amount up. Example: Amount 12.4 and diff 0 give an exact value of 12.4, so
	''' Amount becomes 13 and diff 0.6. The button is then disabled and minus enabled.
	''' </summary>
	Private Sub cmdPlus_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPlus.Click
		Dim DiffCurrency As Double
		DiffCurrency = System.Math.Abs(Amount.Value - diff)
		
		' Fix(x) + 1 means a whole value such as 12.0 still rounds up to 13.
		Amount.Value = Fix(DiffCurrency) + 1
		lblAmountMainCur.Text = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurrency((Amount.Value), True)
		diff = Amount.Value - DiffCurrency
		cmdPlus.Enabled = False
		cmdMinus.Enabled = True
		Modify = True
		UpdateContext()
	End Sub
	
	''' <summary>
	''' Puts focus on the payment date every time the window is activated, not only the first time.
	''' </summary>
	Private Sub mdiPaymentOrder_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
		mskPayDate.Focus()
	End Sub
	
	''' <summary>
	''' Company lookup runs first because loadCombo builds its pay-type and currency queries from
	''' Comp. A fresh GGC.PayOrder is created for both the new and the existing case.
	''' </summary>
	Private Sub mdiPaymentOrder_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
		Dim Success As Boolean
		Dim PayDate As GBasic.GBDate
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		PayDate = New GBasic.GBDate
		Comp = New GData.GCompany
		Success = UpgradeSupport.GDataGDGlobal_definst.GD.FindCompany(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CompanyCode, Comp)
		UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder = New DallaBex.GPaymentOrder
		PayDate.Value = Now
		AllowUpd = GGlobal.GWGCI.SCashier.Allow("SCRMOMCreateUpdatePayment")
        Me.lblClientValue.ForeColor = System.Drawing.ColorTranslator.FromOle(1807103)
		mskPayDate.BackColor = System.Drawing.ColorTranslator.FromOle(16752639)
		' Every date field starts as NODATE. In the existing-order branch each date is overwritten
		' only when the stored date is not null.
		Me.mskEndDate.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.NODATE
		Me.mskEncashDate.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.NODATE
		Me.mskCancelDate.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.NODATE
		Me.mskPayDate.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.NODATE
		Me.mskAmount.Text = CStr(0)
		Call loadCombo()
		' New order: it takes today as the payment date and a generated code, belongs to the
		' client already held in GGC.Client, and hides the cancel frame.
		If Me.Create Then
			Me.mskPayDate.Text = PayDate.DateFormatString
			Me.lblCodeValue.Text = GetCode
			Me.lblInternalStatus.Text = GGlobal.GWGCI.PayStatusLabel(PaymentTable)
			fraCancel.Visible = False
			' The generated code is also kept in PayOrderCode, which the caller can read.
			PayOrderCode.Value = Me.lblCodeValue.Text
			Me.lblClientValue.Text = GetClientMess
			Me.lblCreateDateValue.Text = PayDate.DateTimeFormatString
			mskAmount.ViewFormat = PayCurrency.GetFormatCurr(True)
			' The contract-customer line is shown only when the client has a contract customer.
			' Its text is filled only if the lookup succeeds.
			If UpgradeSupport.DallaBexGGCGlobal_definst.GGC.Client.ContractCustomer_Code.Value = "" Then
				lblB2B.Visible = False
				lblB2BValue.Visible = False
			Else
				Dim ContractCustomer As GData.GContractCustomer
				ContractCustomer = New GData.GContractCustomer
				Success = UpgradeSupport.GDataGDGlobal_definst.GD.FindContractCustomer(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.Client.ContractCustomer_CompanyCode, UpgradeSupport.DallaBexGGCGlobal_definst.GGC.Client.ContractCustomer_Code, ContractCustomer)
				If Success Then
					Me.lblB2BValue.Text = ContractCustomer.Code.Value & "  " & ContractCustomer.Name.Value
				End If
			End If
		Else
			' Existing order: it is searched in the chosen work table by company and PayOrderCode.
			' If not found, the error is shown and the form closes with Cancel and a cleared
			' PayOrder.
			Success = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.Find(PaymentTable, UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CompanyCode, PayOrderCode)
			If Not Success Then
				Me.Cursor = System.Windows.Forms.Cursors.Default
				GUI.GErrorMessage.Display(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.Error, True, "", "", Nothing)
				Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
				UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder = Nothing
				Me.Close()
				Exit Sub
			End If
			' The shared client is replaced by the order's own client before LoadPayOrder, because
			' GetClientMess reads GGC.Client.
			UpgradeSupport.DallaBexGGCGlobal_definst.GGC.Client = New DallaBex.GClient
			Success = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.FindClient(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CompanyCode, UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.Client_Code, UpgradeSupport.DallaBexGGCGlobal_definst.GGC.Client)
			Call LoadPayOrder()
			' The line is hidden only when neither the order nor its client has a contract
			' customer. If both have one, the order's value is used.
			If UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.ContractCustomer_Code.Value = "" And UpgradeSupport.DallaBexGGCGlobal_definst.GGC.Client.ContractCustomer_Code.Value = "" Then
				lblB2B.Visible = False
				lblB2BValue.Visible = False
			Else
				Dim ContractCustomer As GData.GContractCustomer
				ContractCustomer = New GData.GContractCustomer
				If UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.ContractCustomer_Code.Value <> "" Then
					Success = UpgradeSupport.GDataGDGlobal_definst.GD.FindContractCustomer(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.ContractCustomer_CompanyCode, UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.ContractCustomer_Code, ContractCustomer)
				Else
					Success = UpgradeSupport.GDataGDGlobal_definst.GD.FindContractCustomer(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.Client.ContractCustomer_CompanyCode, UpgradeSupport.DallaBexGGCGlobal_definst.GGC.Client.ContractCustomer_Code, ContractCustomer)
				End If
				If Success Then
					Me.lblB2BValue.Text = ContractCustomer.Code.Value & "  " & ContractCustomer.Name.Value
				End If
			End If
			
			If Not UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.InsertDate.DateIsNull Then
				Me.lblCreateDateValue.Text = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.InsertDate.DateFormatString
			End If
			
			If Not UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.EndValidityDate.DateIsNull Then
				Me.mskEndDate.Text = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.EndValidityDate.DateFormatString
			End If
			
			If Not UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.EncashDate.DateIsNull Then
				Me.mskEncashDate.Text = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.EncashDate.DateFormatString
			End If
			
			' InternalStatus is tested as a bit set, so the cancel frame shows whenever the cancel
			' bit is on, even with other bits set.
			If (UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.InternalStatus And DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTCancel) = DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTCancel Then
				fraCancel.Visible = True
			Else
				fraCancel.Visible = False
			End If
			If Not UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.CancelDate.DateIsNull Then
				Me.mskCancelDate.Text = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.CancelDate.DateFormatString
			End If
		End If
		Call LoadMessage()
		' Cleared after all fields are filled, so changes raised while loading do not count as
		' user edits.
		Modify = False
		Call UpdateContext()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' Copies the found order into the controls. Amount and diff are set last so the stored values
	''' replace anything the amount change handler may have computed when the amount text was
	''' assigned.
	''' </summary>
	Private Sub LoadPayOrder()
		Me.lblCodeValue.Text = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.Code.Value
		Me.lblInternalStatus.Text = GGlobal.GWGCI.PayStatusLabel(PaymentTable)
		Me.lblClientValue.Text = GetClientMess
		
		mskCancelDate.Text = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.CancelDate.DateFormatString
		GcboReason.BoundText = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.CancelReason_ListCode.Value
		GcboPayType.SelectItemByCodeAndSuffix((UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.PaymentTypeCode.Value), (UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.Payment_CompanyCode.Value))
		GcboCurrency.SelectItemByCodeAndSuffix((UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.CurrencyCode.Value), (UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.Currency_CompanyCode.Value))
		Me.lblCreateDateValue.Text = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.InsertDate.DateTimeFormatString
		Me.mskPayDate.Text = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.PaymentDate.DateFormatString
		Me.mskEndDate.Text = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.EndValidityDate.DateFormatString
		mskRef.Text = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.ExternalRef.Value
		mskComment.Text = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.Comment.Value
		mskAmount.ViewFormat = PayCurrency.GetFormatCurr(True)
		' The typed amount shows the stored CurrencyAmount; the main-currency value goes to
		' Amount.
		mskAmount.Text = CStr(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.CurrencyAmount.Value)
		
		Amount.Value = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.Amount.Value
		lblAmountMainCur.Text = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurrency(Amount.Value, True)
		
		diff = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.PayOrder.Difference.Value
	End Sub
	
	''' <summary>
	''' Errors are ignored so that closing always completes even if a combo cannot be released.
	''' </summary>
	Private Sub mdiPaymentOrder_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
        On Error Resume Next
        GcboPayType.Dispose()
        GcboCurrency.Dispose()
        GcboReason.GConnectClose()
        On Error GoTo 0
	End Sub
	
	''' <summary>
	''' Fills the three combos. The reason combo gets a DSN and SQL to run itself, while the
	''' pay-type and currency combos get item lists built from queries restricted by the company's
	''' configuration.
	''' </summary>
	Private Sub loadCombo()
		Dim sSQL As String
		
		sSQL = "SELECT LTRIM(RTRIM(Code)) AS LCode,LTRIM(RTRIM(Label)) AS LLabel"
		sSQL = sSQL & " FROM tmpInfoLabel"
		sSQL = sSQL & " WHERE CompanyCode" & UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CompanyCode.VBtoSQLEgal
		sSQL = sSQL & " AND InfoList_Code" & UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CConfig.OrderCancelReasonList.VBtoSQLEgal
		sSQL = sSQL & " AND InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList
		' Adds a row with code " " and an empty label. Sorting by code places it first, so "no
		' reason" can be selected.
		sSQL = sSQL & " UNION SELECT ' ' as LCode, '' as LLabel"
		sSQL = sSQL & " FROM tmpInfoLabel"
		sSQL = sSQL & " ORDER BY LCode"
		
		GcboReason.DSN = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.DSN
		GcboReason.SQL = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.MakeQueryUnicode(sSQL)
		GcboReason.BoundColumn = "LCode"
		GcboReason.ListField = "LLabel"
		sSQL = " SELECT Code,Label,CompanyCode"
		sSQL = sSQL & " FROM PaymentType "
		' The pay type configured as OrderEndPaymentType is compared with VBtoSQLDiff, the
		' counterpart of the VBtoSQLEgal used in the other filters.
		sSQL = sSQL & " WHERE Code " & UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CConfig.OrderEndPaymentType.VBtoSQLDiff
		sSQL = sSQL & " AND CompanyCode" & Comp.ConfigCodeToSQLEgal(True)
		sSQL = sSQL & " ORDER BY Code,CompanyCode"
		GcboPayType.SetItemList((GData.GGData.MakeItemList(True, Comp.IsOtherConfigSuppliers, sSQL, "Code", "CompanyCode", "Label")))
		
		sSQL = " SELECT Code,Label, CompanyCode"
		sSQL = sSQL & " FROM TCurrency WHERE CompanyCode" & Comp.ConfigCodeToSQLEgal(True)
		sSQL = sSQL & " ORDER BY Code, CompanyCode"
		GcboCurrency.SetItemList((GData.GGData.MakeItemList(True, Comp.IsOtherConfigSuppliers, sSQL, "Code", "CompanyCode", "Label")))
	End Sub
	
	''' <summary>
	''' Recomputes which fields are visible and whether OK is enabled. It runs after load and after
	''' every edit.
	''' </summary>
	Private Sub UpdateContext()
		Dim bOk As Boolean
		
		' The encash date is shown only for orders in the encash table.
		lblEncashDate.Visible = (PaymentTable = DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTEncash)
		Me.mskEncashDate.Visible = (PaymentTable = DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTEncash)
		
		' Starts from the cashier right, then requires each date to be a valid date or NODATE and
		' a pay type to be selected. Each check goes through IsFieldValid together with its label.
		bOk = AllowUpd
		bOk = bOk And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(UpgradeSupport.GUIGUIGlobal_definst.GU.IsDateFieldValid(mskPayDate.Text) Or (mskPayDate.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.NODATE), lblPayDate)
		bOk = bOk And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(UpgradeSupport.GUIGUIGlobal_definst.GU.IsDateFieldValid(Me.mskEndDate.Text) Or (mskEndDate.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.NODATE), lblEndDate)
		bOk = bOk And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(UpgradeSupport.GUIGUIGlobal_definst.GU.IsDateFieldValid(Me.mskCancelDate.Text) Or (mskCancelDate.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.NODATE), lblCancelDate)
		bOk = bOk And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(UpgradeSupport.GUIGUIGlobal_definst.GU.IsDateFieldValid(Me.mskEncashDate.Text) Or (mskEncashDate.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.NODATE), lblEncashDate)
		bOk = bOk And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid((Me.GcboPayType.SelectedIndex <> -1), lblPayType)
		Me.cmdOK.Enabled = bOk
	End Sub
	
	''' <summary>
	''' Builds the next code from the cash desk and the counter. Example: desk 3 and
	''' LastPayOrderCode 41 give "03" &amp; "000000000042" = "03000000000042".
	''' </summary>
	Private Function GetCode() As String
		GetCode = VB6.Format(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CashDeskCode.Value, "0#") & VB6.Format(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.LastPayOrderCode + 1, "00000000000#")
	End Function
	
	''' <summary>
	''' When a currency is selected and found, the typed amount is converted into the main currency
	''' and shown. Plus, minus and the main-currency label are hidden when the chosen currency is
	''' the main one, matched on code and company.
	''' </summary>
	Private Sub GcboCurrency_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcboCurrency.Change
		Dim CurrencyCode As GBasic.GBString
		Dim CompanyCode As GBasic.GBString
		' This local shadows the Amount field, so the field is reached as Me.Amount. The local
		' stays 0 when the text is not numeric.
		Dim Amount As Double
		Dim EquivCurr As Double
		
		If Me.GcboCurrency.SelectedIndex <> -1 Then
			CurrencyCode = New GBasic.GBString
			CompanyCode = New GBasic.GBString
			CurrencyCode.Value = GcboCurrency.GetSelectedCode
			CompanyCode.Value = GcboCurrency.GetSelectedSuffix
			If IsNumeric(mskAmount.Text) Then
				Amount = CDbl(mskAmount.Text)
			End If
			If UpgradeSupport.GDataGDGlobal_definst.GD.FindCurrency(CompanyCode, CurrencyCode, PayCurrency) Then
				PayCurrency.Convert(Amount, UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency, EquivCurr)
				Me.Amount.Value = EquivCurr
				mskAmount.ViewFormat = PayCurrency.GetFormatCurr(True)
				mskAmount.Text = CStr(Amount)
				lblAmountMainCur.Text = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurrency((Me.Amount.Value), True)
				If PayCurrency.Code.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.Code.Value And PayCurrency.CompanyCode.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.CompanyCode.Value Then
					lblAmountMainCur.Visible = False
					cmdPlus.Visible = False
					cmdMinus.Visible = False
				Else
					lblAmountMainCur.Visible = True
					cmdPlus.Visible = True
					cmdMinus.Visible = True
				End If
			End If
		End If
		Modify = True
		UpdateContext()
	End Sub
	
	''' <summary>
	''' Picks the currency implied by the pay type. A principal-currency type forces the main
	''' currency and locks the combo; otherwise its default currency, or the main one if it has
	''' none, is chosen, and the combo is unlocked only if the type allows choosing a currency.
	''' </summary>
	Private Sub GcboPayType_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcboPayType.Change
		Dim PayCode As GBasic.GBString
		Dim CompanyCode As GBasic.GBString
		Dim fPaymentType As GData.GPaymentType
		
		If Me.GcboPayType.SelectedIndex <> -1 Then
			PayCode = New GBasic.GBString
			CompanyCode = New GBasic.GBString
			fPaymentType = New GData.GPaymentType
			
			PayCode.Value = GcboPayType.GetSelectedCode
			CompanyCode.Value = GcboPayType.GetSelectedSuffix
			If UpgradeSupport.GDataGDGlobal_definst.GD.FindPaymentType(CompanyCode, PayCode, fPaymentType) Then
				If fPaymentType.PrincipalCurrency.Value Then
					GcboCurrency.SelectItemByCodeAndSuffix((UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.Code.Value), (UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.CompanyCode.Value))
					GcboCurrency.GEnabled = False
				Else
					If fPaymentType.DefaultCurrency.Value <> "" Then
						GcboCurrency.SelectItemByCodeAndSuffix((fPaymentType.DefaultCurrency.Value), (fPaymentType.DefaultCurrency_CompanyCode.Value))
					Else
						GcboCurrency.SelectItemByCodeAndSuffix((UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.Code.Value), (UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.CompanyCode.Value))
					End If
					GcboCurrency.GEnabled = fPaymentType.SelectCurrency.Value
				End If
			End If
		End If
		Modify = True
		UpdateContext()
	End Sub
	
	''' <summary>
	''' Converts the typed amount into the main currency unless the pay currency has the same code
	''' as the main currency. Plus and minus are enabled only when the result is not whole, e.g.
	''' 12.4 enables them and 12.0 disables them.
	''' </summary>
	Private Sub mskAmount_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles mskAmount.Change
		Dim Amount As Double
		Dim Montant As Double
		On Error GoTo ErrorHandler
		
		' Any earlier rounding choice is dropped on each change of the typed amount.
		diff = 0
		Amount = CDbl(mskAmount.Text)
		
		If PayCurrency.Code.Value <> UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.Code.Value Then
			PayCurrency.Convert(Amount, UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency, Montant)
			Me.Amount.Value = Montant
			
			If CDbl(VB6.Format(Montant, "0")) <> Montant Then
				cmdPlus.Enabled = True
				cmdMinus.Enabled = True
			Else
				cmdPlus.Enabled = False
				cmdMinus.Enabled = False
			End If
			
		Else
			Me.Amount.Value = Amount
		End If
		lblAmountMainCur.Text = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurrency((Me.Amount.Value), True)
		Modify = True
		UpdateContext()
		Exit Sub
' Reached when the text cannot be converted, e.g. empty. The main amount then shows as zero.
ErrorHandler: 
		Me.Amount.Value = 0
		lblAmountMainCur.Text = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurrency(0, True)
		Modify = True
		UpdateContext()
	End Sub
	
	''' <summary>
	''' This handler and each remaining field handler only mark the form edited and re-validate.
	''' </summary>
	Private Sub mskCancelDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCancelDate.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub mskComment_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskComment.TextChanged
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub mskEncashDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskEncashDate.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub mskEndDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskEndDate.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub mskPayDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskPayDate.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub mskRef_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskRef.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub GcboReason_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcboReason.Change
		Modify = True
		UpdateContext()
	End Sub
End Class
