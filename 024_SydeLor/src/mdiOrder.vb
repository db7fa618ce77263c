' Edits one order in a dialog: Load either builds a new order with the next code or finds an
' existing one by WorkTable and OrderCode, copies its fields into the controls, and SaveOrder
' later copies them back into the shared GGC.Order before AddNew or Update. Most change handlers
' set Modify and call UpdateContext, which shows the address page while home delivery is ticked
' and enables OK only with the update right and valid or NODATE dates. The Tickets page lists the
' order's lines in a grid whose query, line count and totals all share the FROM and WHERE built by
' WhereClause. Create, WorkTable, OrderCode and bShowTabPageTicket are read by Load, so they must
' be set before the form is shown.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Friend Class mdiOrder
    Inherits System.Windows.Forms.Form
    Public frmMain As System.Windows.Forms.Form

    '----------------------------------------------------------------------
    ' Custom Variables
    '----------------------------------------------------------------------
    Private TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    ''' <summary>
    ''' Wraps TList: initTList binds its columns by DataField, and every refresh first replaces Req
    ''' with a query from makeReqTList and then calls Refresh.
    ''' </summary>
    Private MyTList As New GUI.GTDBGrid
    '----------------------------------------------------------------------
    ' Constant Variables
    '----------------------------------------------------------------------
    Private Const CTPRINT As Short = 0
    ''' <summary>
    ''' Grid column indices; initTList binds each one to a field by name. TList_DblClick reads index
    ''' 1 (CTNUM) and TList_FormatText tests 7, 8 and 9 (CTPRI, CTTAX, CTAMO) as literals, so
    ''' renumbering these also means changing those handlers.
    ''' </summary>
    Private Const CTNUM As Short = 1
    Private Const CTDATE As Short = 2
    Private Const CTQTE As Short = 3
    Private Const CTCODE As Short = 4
    Private Const CTLABEL As Short = 5
    Private Const CTPG As Short = 6
    Private Const CTPRI As Short = 7
    Private Const CTTAX As Short = 8
    Private Const CTAMO As Short = 9

    '----------------------------------------------------------------------
    ' Private ariables
    '----------------------------------------------------------------------
    Private ColOrder As Byte
    ''' <summary>
    ''' With ColOrder, the grid sort: makeReqTList appends DESC when this is True. TList_HeadClick
    ''' flips it on a second click of the same header and clears it when another header is clicked;
    ''' initTList resets both to date ascending.
    ''' </summary>
    Private DescOrder As Boolean
    ''' <summary>
    ''' AllowUpd is the cashier's right, read once in Load, and gates OK, Modify and Payment. Modify
    ''' turns True on edits; cmdCancel asks for confirmation and cmdOK and cmdModify save only when
    ''' it or Create is set, and Load clears it once the controls are filled.
    ''' </summary>
    Private AllowUpd, Modify As Boolean
    ''' <summary>
    ''' Sum of Amount over the lines passing the current Tickets filter, recomputed from zero by
    ''' each UpdateAmount.
    ''' </summary>
    Private TotalAmount As New GBasic.GBDouble
    ''' <summary>
    ''' Chooses the table searched in Load and WhereClause (through GetTableName), whether the edit
    ''' date is shown and saved, and whether SaveOrder keeps the cancel date and reason.
    ''' </summary>
    Public WorkTable As DallaBex.GDeclaration.EOrderWorkTable
    ''' <summary>
    ''' Code of the order shown: set by the caller to find an existing order, or filled from GetCode
    ''' in Load when creating. WhereClause filters the ticket lines by it, and cmdModify hands it to
    ''' GWGCI.WorderCode.
    ''' </summary>
    Public OrderCode As New GBasic.GBString
    ''' <summary>
    ''' True to build a new order: Load fills in a fresh code and today's date, and SaveOrder calls
    ''' AddNew instead of Update and then advances LastOrderCode.
    ''' </summary>
    Public Create As Boolean
    ''' <summary>
    ''' When True, Load ends by selecting the Tickets page, after UpdateContext may have re-added
    ''' the address page.
    ''' </summary>
    Public bShowTabPageTicket As Boolean
    ''' <summary>
    ''' Set only by cmdModify_Click, just before it closes the form.
    ''' </summary>
    Public bCloseOrderList As Boolean
    Private bComponentsLoaded As Boolean ' if components are already loaded


    ''' <summary>
    ''' Message numbers passed to FindMessage with the EGWGCDmdiOrder domain; each value picks a
    ''' text, so changing a value changes which caption a control gets. The eCT* values caption grid
    ''' columns in loadMessTList, and the ETitle* values give the form title in Load.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
        EfraId = 1
        ElblCode = 2
        ElblClient = 3
        ESSTab0 = 4
        ESSTab1 = 5
        ESSTab2 = 6
        ElblStatus = 7
        ElblSource = 8
        EfraOrder = 9
        ElblOrderDate = 10
        ElblCreateDate = 11
        ElblEditDate = 12
        EfraCancel = 13
        ElblCancelDate = 14
        ElblReason = 15
        ElblExternalRef = 16
        ElblComment = 17
        EfraSale = 18
        ElblSaleDate = 19
        ElblSaleCDM = 20
        EchkSend = 21
        EfraAddress = 22
        ElblPostCode = 23
        ElblCity = 24
        ElblCountry = 25
        eCTDATE = 26
        eCTQTE = 27
        eCTCODE = 28
        eCTLABEL = 29
        eCTPG = 30
        eCTPRI = 31
        eCTTAX = 32
        eCTAMO = 33
        ElblHT = 34
        ElblTVA = 35
        ElblTTC = 36
        EcmdOK = 37
        EcmdCancel = 38
        EcmdHelp = 39
        EcmdModify = 40
        EcmdList = 41
        EcmdClean = 42
        EcmdPayment = 43
        ETitleArchive = 44
        ETitleCancel = 45
        ETitleCurrent = 46
        ETitleEdit = 47
        ElblB2B = 48
    End Enum

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Mono scales the form as it loads, before Load. Its TabControl then gives its pages their new
        ' width at once, and their right-anchored controls would follow it before being scaled
        ' themselves, so they would end past the page's right edge: the pages lay out after the scaling.
        For Each page As TabPage In SSTab1.TabPages
            page.SuspendLayout()
        Next
    End Sub

#Region "Check Non Modify"
    ''' <summary>
    ''' Ticking or clearing home delivery runs UpdateContext, which adds or removes the address page
    ''' at once.
    ''' </summary>
    Private Sub chkSend_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSend.CheckStateChanged
        Modify = True
        UpdateContext()
    End Sub
#End Region

    ''' <summary>
    ''' Builds the client caption from GGC.Client as name, surname and the code in brackets; for
    ''' example name N, surname S and code 42 give "N S (42)".
    ''' </summary>
    Private Function GetClientMess() As String
        GetClientMess = DallaBexGGCGlobal_definst.GGC.Client.Name.Value & " " & DallaBexGGCGlobal_definst.GGC.Client.SurName.Value & " (" & DallaBexGGCGlobal_definst.GGC.Client.Code.Value & ")"
    End Function

#Region "Button Management"
    ''' <summary>
    ''' When the sheet has changes or is a new order, the undo confirmation is asked first and No
    ''' keeps the form open. Otherwise the result is Cancel and GGC.Order is cleared before closing,
    ''' so the half-edited order does not stay in the shared context.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        If (Modify Or Create) AndAlso (mskOrderDate.Text <> "" Or mskOrderDate.Text <> GUIGUIGlobal_definst.GU.NODATE) Then
            If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.EConfirmationUndoChange) = MsgBoxResult.No Then Exit Sub
        End If

        DialogResult = Windows.Forms.DialogResult.Cancel
        DallaBexGGCGlobal_definst.GGC.Order = Nothing
        Me.Close()
    End Sub
    ''' <summary>
    ''' Resets both criteria to REIgnored, the start date to NODATE and the tax to blank, which
    ''' WhereClause treats as no filter, then reruns the list through cmdList_Click.
    ''' </summary>
    Private Sub cmdClean_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClean.Click
        GEcboStartCrit.BoundText = CStr(GBasic.GRelation.REIgnored)
        mskStartDate.Text = GUIGUIGlobal_definst.GU.NODATE
        GEcboTaxCrit.BoundText = CStr(GBasic.GRelation.REIgnored)
        GcboTax.BoundText = ""
        cmdList_Click(cmdList, New System.EventArgs())
    End Sub
    Private Sub cmdList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdList.Click
        Cursor = Windows.Forms.Cursors.WaitCursor
        ' Always sorts by date in the current DescOrder direction; the ColOrder field is left as
        ' it was. The totals and button states are refreshed after the grid so they match the new
        ' filter.
        MyTList.Req = makeReqTList(CTDATE)
        MyTList.Refresh()
        UpdateAmount()
        UpdateContext()
        updateContextTicket()
        Cursor = Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Saves only in ECMSale mode, and only when something changed or the order is new. After a
    ''' successful save, or when none was needed, the code goes to GWGCI.WorderCode and the form
    ''' closes with bCloseOrderList set; a failed save shows GGC.Error and keeps the form open.
    ''' </summary>
    Private Sub cmdModify_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdModify.Click
        Dim Success As Boolean = True
        If (Modify Or Create) And (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMSale) Then
            Cursor = Windows.Forms.Cursors.WaitCursor
            Success = True
            Success = SaveOrder()
            Cursor = Windows.Forms.Cursors.Default
        End If

        If Success Then GGlobal.GWGCI.WorderCode = OrderCode.Value

        If Success Or (Not Modify And Not Create) Then
            bCloseOrderList = True
            Me.Close()
        Else
            GUI.GErrorMessage.Display(DallaBexGGCGlobal_definst.GGC.Error, True, "", "", Nothing)
        End If

    End Sub
    ''' <summary>
    ''' Saves in ECMCancel or ECMSale mode when something changed or the order is new. In any other
    ''' mode, or with nothing changed, it just closes; a failed save shows GGC.Error and keeps the
    ''' form open.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim Success As Boolean = True
        If (Modify Or Create) And (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMCancel Or GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMSale) Then
            Cursor = Windows.Forms.Cursors.WaitCursor
            Success = SaveOrder()
            Cursor = Windows.Forms.Cursors.Default
        End If

        If Success Then
            Me.Close()
        Else
            GUI.GErrorMessage.Display(DallaBexGGCGlobal_definst.GGC.Error, True, "", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Copies the controls into GGC.Order and writes it, with AddNew when creating and Update
    ''' otherwise. A date takes the text when it is a valid date and becomes null for NODATE (or for
    ''' empty text, on the sale and edit dates); any other text keeps the value GGC.Order already
    ''' holds. Returns False without writing when CalculateTotalAmount fails.
    ''' </summary>
    Private Function SaveOrder() As Boolean
        Dim Success As Boolean = True

        ' Company, code and client come from the context and the code label, not from editable
        ' fields.
        DallaBexGGCGlobal_definst.GGC.Order.CompanyCode.Value = DallaBexGGCGlobal_definst.GGC.CompanyCode.Value
        DallaBexGGCGlobal_definst.GGC.Order.Code.Value = lblCodeValue.Text
        DallaBexGGCGlobal_definst.GGC.Order.Client_Code.Value = DallaBexGGCGlobal_definst.GGC.Client.Code.Value

        If GGlobal.GWGCI.StringIsDate(mskOrderDate.Text) Then
            DallaBexGGCGlobal_definst.GGC.Order.OrderDate.Value = mskOrderDate.Text
        ElseIf mskOrderDate.Text = GUIGUIGlobal_definst.GU.NODATE Then
            DallaBexGGCGlobal_definst.GGC.Order.OrderDate.SetDateNull()
        End If

        ' Trim maps both an empty bound text and the combo's single-space blank row (see
        ' loadCombo) to "*".
        DallaBexGGCGlobal_definst.GGC.Order.OrderSource_ListCode.Value = CStr(IIf(Trim(GcboSource.BoundText) = "", "*", GcboSource.BoundText))
        DallaBexGGCGlobal_definst.GGC.Order.SendToHome.Value = CBool(IIf(chkSend.CheckState = System.Windows.Forms.CheckState.Checked, True, False))
        DallaBexGGCGlobal_definst.GGC.Order.SaleCashDeskModel.Value = GcboSaleCDM.BoundText
        DallaBexGGCGlobal_definst.GGC.Order.Address1.Value = mskAdd1.Text
        DallaBexGGCGlobal_definst.GGC.Order.Address2.Value = mskAdd2.Text
        DallaBexGGCGlobal_definst.GGC.Order.Address3.Value = mskAdd3.Text
        DallaBexGGCGlobal_definst.GGC.Order.PostCode.Value = mskPostCode.Text
        DallaBexGGCGlobal_definst.GGC.Order.Town.Value = mskCity.Text
        DallaBexGGCGlobal_definst.GGC.Order.Country_ListCode.Value = CStr(IIf(Trim(GcboCountry.BoundText) = "", "*", GcboCountry.BoundText))

        If GGlobal.GWGCI.StringIsDate(mskSaleDate.Text) Then
            DallaBexGGCGlobal_definst.GGC.Order.ExpectedSaleDate.Value = mskSaleDate.Text
        ElseIf mskSaleDate.Text = GUIGUIGlobal_definst.GU.NODATE Or mskSaleDate.Text = "" Then
            DallaBexGGCGlobal_definst.GGC.Order.ExpectedSaleDate.SetDateNull()
        End If

        ' The edit date is kept only for orders in the edit table; for every other table it is
        ' stored as null.
        If WorkTable = DallaBex.GDeclaration.EOrderWorkTable.EOWTEdit Then
            If GGlobal.GWGCI.StringIsDate(lblEditDateValue.Text) Then
                DallaBexGGCGlobal_definst.GGC.Order.EditionDate.Value = lblEditDateValue.Text
            ElseIf lblEditDateValue.Text = GUIGUIGlobal_definst.GU.NODATE Or lblEditDateValue.Text = "" Then
                DallaBexGGCGlobal_definst.GGC.Order.EditionDate.SetDateTimeNull()
            End If
        Else
            DallaBexGGCGlobal_definst.GGC.Order.EditionDate.SetDateTimeNull()
        End If

        ' Cancel date and reason are kept only in the cancel table; elsewhere the reason becomes
        ' "*" and the date null, so an order saved from any other table carries no cancel data.
        If WorkTable = DallaBex.GDeclaration.EOrderWorkTable.EOWTCancel Then
            If GGlobal.GWGCI.StringIsDate(mskCancelDate.Text) Then
                DallaBexGGCGlobal_definst.GGC.Order.CancelDate.Value = mskCancelDate.Text
            ElseIf mskCancelDate.Text = GUIGUIGlobal_definst.GU.NODATE Then
                DallaBexGGCGlobal_definst.GGC.Order.CancelDate.SetDateNull()
            End If

            DallaBexGGCGlobal_definst.GGC.Order.CancelReason_ListCode.Value = CStr(IIf(Trim(GcboReason.BoundText) = "", "*", GcboReason.BoundText))
        Else
            DallaBexGGCGlobal_definst.GGC.Order.CancelReason_ListCode.Value = "*"
            DallaBexGGCGlobal_definst.GGC.Order.CancelDate.SetDateTimeNull()
        End If

        ' The stored total is the sum of all the order's lines, whatever the Tickets tab filters
        ' (start date, tax) show.
        Success = DallaBexGGCGlobal_definst.GGC.Order.CalculateTotalAmount(DallaBexGGCGlobal_definst.GGC.Order.TotalAmount)
        DallaBexGGCGlobal_definst.GGC.Order.ExternalRef.Value = mskExternalRef.Text
        DallaBexGGCGlobal_definst.GGC.Order.Comment.Value = mskComment.Text
        DallaBexGGCGlobal_definst.GGC.Order.Status_ListCode.Value = CStr(IIf(Trim(GcboStatus.BoundText) = "", "*", GcboStatus.BoundText))

        If Success Then
            If Create Then
                Success = DallaBexGGCGlobal_definst.GGC.Order.AddNew(True)
            Else
                Success = DallaBexGGCGlobal_definst.GGC.Order.Update(True)
            End If
        End If

        ' Only a successful creation advances LastOrderCode. With LastOrderCode 41 the new order
        ' showed code ...042; after saving it is 42, so the next GetCode gives ...043, while a
        ' failed AddNew leaves 41 and the code is offered again.
        If Success And Create Then DallaBexGGCGlobal_definst.GGC.LastOrderCode += 1

        SaveOrder = Success
    End Function

    Private Sub cmdPayment_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPayment.Click
        ' The payment list runs in ECMCancel; the sheet's mode comes back once it closes, so
        ' cmdModify_Click still saves.
        Dim SheetMode As DallaBex.GDeclaration.ECallMode = GGlobal.WindowMode
        GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMCancel

        Dim FormPaymentOrderList As frmPaymentOrderList = New frmPaymentOrderList

        ' Without a client, the payment list opens with its ClientCode left as constructed.
        If Not (DallaBexGGCGlobal_definst.GGC.Client Is Nothing) Then
            FormPaymentOrderList.ClientCode.Value = DallaBexGGCGlobal_definst.GGC.Client.Code.Value
        End If
        FormPaymentOrderList.ShowDialog()
        GGlobal.WindowMode = SheetMode
    End Sub
#End Region

#Region "MDI Management"

    Private Sub mdiOrder_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' Static keeps this flag per form instance across activations, so only the first
        ' activation moves focus to the order date and later ones leave the user's focus alone.
        Static bFocusDone As Boolean = True
        If bFocusDone Then
            bFocusDone = False
            mskOrderDate.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The order of steps matters. Captions need all three tab pages, so LoadMessage runs before
    ''' the address page is removed, and bComponentsLoaded is set only afterwards so the removal
    ''' cannot build the ticket grid. Then the order is built or found, the controls filled, Modify
    ''' cleared and UpdateContext run before Tickets is selected.
    ''' </summary>
    Private Sub mdiOrder_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim MyDate As New GBasic.GBDate
        Dim i As Boolean

        Cursor = Windows.Forms.Cursors.WaitCursor

        ' The form is scaled now: the tab pages lay out (see New).
        For Each page As TabPage In SSTab1.TabPages
            page.ResumeLayout()
        Next
        ' Runs while Address is still the second page, since LoadMessage captions
        ' TabPages.Item(0), Item(1) and Item(2) by index.
        LoadMessage()
        ' Address is present in the designer, so this call always removes it and selects index 0.
        ' The form therefore opens on the first page unless bShowTabPageTicket selects Tickets
        ' below. Mono selects Tickets while Address is removed, before any order is loaded, so
        ' the tab handler is let run only after.
        ShowTabPageAdress(False)
        bComponentsLoaded = True

        ' A fresh order object in the shared context; for an existing order, Find fills it below.
        DallaBexGGCGlobal_definst.GGC.Order = New DallaBex.GOrder
        ' Load time, used for a new order's date and its creation stamp.
        MyDate.Value = Now
        ' Give Access Right To Create & Update Ticket
        AllowUpd = GGlobal.GWGCI.SCashier.Allow("SCRMOMCreateUpdateTicket")
        ' Set Change Display
        BackColorControl()
        ' to avoid system date
        mskSaleDate.Text = GUIGUIGlobal_definst.GU.NODATE
        mskCancelDate.Text = GUIGUIGlobal_definst.GU.NODATE
        mskOrderDate.Text = GUIGUIGlobal_definst.GU.NODATE

        ' Runs before loadOrder assigns BoundText values to these combos.
        loadCombo()
        If Create Then
            ' Today's date replaces NODATE and the code is the next one from GetCode; OrderCode
            ' takes it too, so the Tickets query filters on this new code.
            mskOrderDate.Text = MyDate.DateFormatString
            lblCodeValue.Text = GetCode()
            With DallaBexGGCGlobal_definst.GGC.Order
                lblInternalStatus.Text = GGlobal.GWGCI.OrderStatusLabel(.InternalStatus)
            End With
            OrderCode.Value = lblCodeValue.Text
            lblClientValue.Text = GetClientMess()
            fraCancel.Visible = False
            lblCreateDateValue.Text = MyDate.DateTimeFormatString
            lblEditDateValue.Text = GUIGUIGlobal_definst.GU.NODATE
            mskCancelDate.Text = GUIGUIGlobal_definst.GU.NODATE
            ' The B2B line shows the client's contract customer as code, two spaces and name. It
            ' is hidden when the client has none and keeps its designer text when the lookup
            ' fails.
            If DallaBexGGCGlobal_definst.GGC.Client.ContractCustomer_Code.Value = "" Then
                lblB2B.Visible = False
                lblB2BValue.Visible = False
            Else
                Dim CContractCustomer As New GData.GContractCustomer
                i = GDataGDGlobal_definst.GD.FindContractCustomer(DallaBexGGCGlobal_definst.GGC.Client.ContractCustomer_CompanyCode, DallaBexGGCGlobal_definst.GGC.Client.ContractCustomer_Code, CContractCustomer)
                If i Then lblB2BValue.Text = CContractCustomer.Code.Value & "  " & CContractCustomer.Name.Value
            End If
        Else
            ' The client is reloaded from the found order's Client_Code. An order that is not
            ' found closes the sheet; the result of FindClient is not checked.
            i = DallaBexGGCGlobal_definst.GGC.Order.Find(WorkTable, DallaBexGGCGlobal_definst.GGC.CompanyCode, OrderCode)
            ' The cursor is restored before the message, and GGC.Order is cleared as in
            ' cmdCancel_Click before closing.
            If Not i Then
                Cursor = Windows.Forms.Cursors.Default
                GUI.GErrorMessage.Display(DallaBexGGCGlobal_definst.GGC.Error, True, "", "", Nothing)
                DialogResult = Windows.Forms.DialogResult.Cancel
                DallaBexGGCGlobal_definst.GGC.Order = Nothing
                Me.Close()
                Exit Sub
            End If
            ' A new client object replaces the shared one and is filled from the order's
            ' Client_Code, so GetClientMess in loadOrder shows the order's client rather than the
            ' one previously in context.
            DallaBexGGCGlobal_definst.GGC.Client = New DallaBex.GClient
            i = DallaBexGGCGlobal_definst.GGC.FindClient(DallaBexGGCGlobal_definst.GGC.CompanyCode, DallaBexGGCGlobal_definst.GGC.Order.Client_Code, DallaBexGGCGlobal_definst.GGC.Client)
            loadOrder()
            ' The order's own contract customer is preferred to the client's; the label is hidden
            ' only when both codes are empty.
            If DallaBexGGCGlobal_definst.GGC.Order.ContractCustomer_Code.Value = "" And DallaBexGGCGlobal_definst.GGC.Client.ContractCustomer_Code.Value = "" Then
                lblB2B.Visible = False
                lblB2BValue.Visible = False
            Else
                Dim CContractCustomer As New GData.GContractCustomer
                If DallaBexGGCGlobal_definst.GGC.Order.ContractCustomer_Code.Value <> "" Then
                    i = GDataGDGlobal_definst.GD.FindContractCustomer(DallaBexGGCGlobal_definst.GGC.Order.ContractCustomer_CompanyCode, DallaBexGGCGlobal_definst.GGC.Order.ContractCustomer_Code, CContractCustomer)
                Else
                    i = GDataGDGlobal_definst.GD.FindContractCustomer(DallaBexGGCGlobal_definst.GGC.Client.ContractCustomer_CompanyCode, DallaBexGGCGlobal_definst.GGC.Client.ContractCustomer_Code, CContractCustomer)
                End If
                If i Then lblB2BValue.Text = CContractCustomer.Code.Value & "  " & CContractCustomer.Name.Value
            End If
            ' Null dates are shown as NODATE, replacing whatever DateFormatString gave them in
            ' loadOrder.
            If DallaBexGGCGlobal_definst.GGC.Order.CancelDate.DateIsNull Then mskCancelDate.Text = GUIGUIGlobal_definst.GU.NODATE
            If DallaBexGGCGlobal_definst.GGC.Order.InsertDate.DateIsNull Then lblCreateDateValue.Text = GUIGUIGlobal_definst.GU.NODATE
            If DallaBexGGCGlobal_definst.GGC.Order.EditionDate.DateIsNull Then lblEditDateValue.Text = GUIGUIGlobal_definst.GU.NODATE
            If DallaBexGGCGlobal_definst.GGC.Order.ExpectedSaleDate.DateIsNull Then mskSaleDate.Text = GUIGUIGlobal_definst.GU.NODATE
            ' InternalStatus is tested as a bit set: the cancel frame shows when its EOWTCancel
            ' bit is set, whatever other bits are set too.
            If (DallaBexGGCGlobal_definst.GGC.Order.InternalStatus And DallaBex.GDeclaration.EOrderWorkTable.EOWTCancel) = DallaBex.GDeclaration.EOrderWorkTable.EOWTCancel Then
                fraCancel.Visible = True
            Else
                fraCancel.Visible = False
            End If
        End If

        ' The title follows GGC.Order.WorkTable; a value outside these four leaves the designer
        ' title.
        Select Case DallaBexGGCGlobal_definst.GGC.Order.WorkTable

            Case DallaBex.GDeclaration.EOrderWorkTable.EOWTCancel
                Me.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.ETitleCancel)


            Case DallaBex.GDeclaration.EOrderWorkTable.EOWTArchive
                Me.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.ETitleArchive)

            Case DallaBex.GDeclaration.EOrderWorkTable.EOWTCurrent
                Me.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.ETitleCurrent)


            Case DallaBex.GDeclaration.EOrderWorkTable.EOWTEdit
                Me.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.ETitleEdit)


        End Select

        ' Clears any Modify set while the controls were filled, so a freshly opened order counts
        ' as unchanged.
        Modify = False
        UpdateContext()

        ' Selected after UpdateContext because, when home delivery is ticked, UpdateContext
        ' re-adds the address page and that resets SelectedIndex to 0.
        If bShowTabPageTicket Then SSTab1.SelectedTab = _SSTab1_TabPage2

        Cursor = Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Each criteria combo shares its colour with its input (start date, tax), and initTList copies
    ''' the start-date and tax colours into the headers of the grid columns they filter.
    ''' </summary>
    Private Sub BackColorControl()
        lblClientValue.ForeColor = System.Drawing.ColorTranslator.FromOle(&H1B92FF)
        GcboSource.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFB7B7)
        GcboStatus.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFB7B7)
        mskOrderDate.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFB7B7)
        mskSaleDate.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
        GcboSaleCDM.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
        GEcboStartCrit.BackColor = System.Drawing.ColorTranslator.FromOle(&HFF9FFF)
        mskStartDate.BackColor = System.Drawing.ColorTranslator.FromOle(&HFF9FFF)
        GEcboTaxCrit.BackColor = System.Drawing.ColorTranslator.FromOle(&HF1CB58)
        GcboTax.BackColor = System.Drawing.ColorTranslator.FromOle(&HF1CB58)
    End Sub

    ''' <summary>
    ''' Copies GGC.Order into the controls, the reverse of SaveOrder; Load then overwrites null
    ''' dates with NODATE and clears Modify.
    ''' </summary>
    Private Sub loadOrder()
        lblCodeValue.Text = DallaBexGGCGlobal_definst.GGC.Order.Code.Value

        With DallaBexGGCGlobal_definst.GGC.Order
            lblInternalStatus.Text = GGlobal.GWGCI.OrderStatusLabel(.InternalStatus)
        End With

        lblClientValue.Text = GetClientMess()
        GcboStatus.BoundText = DallaBexGGCGlobal_definst.GGC.Order.Status_ListCode.Value
        GcboSource.BoundText = DallaBexGGCGlobal_definst.GGC.Order.OrderSource_ListCode.Value
        mskOrderDate.Text = DallaBexGGCGlobal_definst.GGC.Order.OrderDate.DateFormatString
        lblCreateDateValue.Text = DallaBexGGCGlobal_definst.GGC.Order.InsertDate.DateTimeFormatString
        lblEditDateValue.Text = DallaBexGGCGlobal_definst.GGC.Order.EditionDate.DateTimeFormatString
        mskCancelDate.Text = DallaBexGGCGlobal_definst.GGC.Order.CancelDate.DateFormatString
        GcboReason.BoundText = DallaBexGGCGlobal_definst.GGC.Order.CancelReason_ListCode.Value
        mskExternalRef.Text = DallaBexGGCGlobal_definst.GGC.Order.ExternalRef.Value
        mskComment.Text = DallaBexGGCGlobal_definst.GGC.Order.Comment.Value
        mskSaleDate.Text = DallaBexGGCGlobal_definst.GGC.Order.ExpectedSaleDate.DateFormatString
        GcboSaleCDM.BoundText = DallaBexGGCGlobal_definst.GGC.Order.SaleCashDeskModel.Value
        ' True maps to 1 and False to 0, the values of CheckState.Checked and
        ' CheckState.Unchecked.
        chkSend.CheckState = CType(IIf(DallaBexGGCGlobal_definst.GGC.Order.SendToHome.Value, 1, 0), System.Windows.Forms.CheckState)
        mskAdd1.Text = DallaBexGGCGlobal_definst.GGC.Order.Address1.Value
        mskAdd2.Text = DallaBexGGCGlobal_definst.GGC.Order.Address2.Value
        mskAdd3.Text = DallaBexGGCGlobal_definst.GGC.Order.Address3.Value
        mskPostCode.Text = DallaBexGGCGlobal_definst.GGC.Order.PostCode.Value
        mskCity.Text = DallaBexGGCGlobal_definst.GGC.Order.Town.Value
        GcboCountry.BoundText = DallaBexGGCGlobal_definst.GGC.Order.Country_ListCode.Value
    End Sub

    Private Sub mdiOrder_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        ' On Error Resume Next lets every GConnectClose run even when an earlier one raises, so
        ' one failing combo does not leave the rest open.
        On Error Resume Next
        GcboSource.GConnectClose()
        GcboStatus.GConnectClose()
        GcboReason.GConnectClose()
        GcboSaleCDM.GConnectClose()
        GcboCountry.GConnectClose()
        GcboTax.GConnectClose()
        GEcboStartCrit.GConnectClose()
        GEcboTaxCrit.GConnectClose()
        On Error GoTo 0
    End Sub

#End Region

#Region "Init Variable"

    ''' <summary>
    ''' Captions come from FindMessage by ELabel number. Page captions are set by index, so all
    ''' three pages must still be in TabPages when this runs.
    ''' </summary>
    Private Sub LoadMessage()

        fraId.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.EfraId)
        lblCode.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.ElblCode)
        lblClient.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.ElblClient)
        lblB2B.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.ElblB2B)

        SSTab1.TabPages.Item(0).Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.ESSTab0)
        lblStatus.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.ElblStatus)
        lblSource.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.ElblSource)
        fraOrder.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.EfraOrder)
        lblOrderDate.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.ElblOrderDate)
        lblCreateDate.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.ElblCreateDate)
        lblEditDate.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.ElblEditDate)
        fraCancel.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.EfraCancel)
        lblCancelDate.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.ElblCancelDate)
        lblReason.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.ElblReason)
        lblExternaRef.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.ElblExternalRef)
        lblComment.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.ElblComment)
        fraSale.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.EfraSale)
        lblSaleDate.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.ElblSaleDate)
        lblSaleCDM.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.ElblSaleCDM)
        chkSend.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.EchkSend)

        SSTab1.TabPages.Item(1).Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.ESSTab1)
        fraAddress.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.EfraAddress)
        lblPostCode.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.ElblPostCode)
        lblCity.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.ElblCity)
        lblCountry.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.ElblCountry)

        SSTab1.TabPages.Item(2).Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.ESSTab2)
        lblHT.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.ElblHT)
        lblTVA.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.ElblTVA)
        lblTTC.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.ElblTTC)
        cmdOK.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.EcmdOK)
        cmdCancel.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.EcmdCancel)
        cmdHelp.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.EcmdHelp)

    End Sub

    ''' <summary>
    ''' Runs after initTList has bound the grid. The print column gets an empty caption, and the
    ''' hidden InternalRef column (CTNUM) gets none.
    ''' </summary>
    Private Sub loadMessTList()

        TList.Columns(CTPRINT).Caption = ""
        TList.Columns(CTDATE).Caption = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.eCTDATE)
        TList.Columns(CTQTE).Caption = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.eCTQTE)
        TList.Columns(CTCODE).Caption = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.eCTCODE)
        TList.Columns(CTLABEL).Caption = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.eCTLABEL)
        TList.Columns(CTPG).Caption = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.eCTPG)
        TList.Columns(CTPRI).Caption = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.eCTPRI)
        TList.Columns(CTTAX).Caption = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.eCTTAX)
        TList.Columns(CTAMO).Caption = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.eCTAMO)
        cmdList.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.EcmdList)
        cmdClean.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.EcmdClean)
        cmdModify.Text = GGlobal.MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDmdiOrder, ELabel.EcmdModify)


    End Sub

    ''' <summary>
    ''' Resets the sort to date ascending, binds MyTList to TList and initialises it on GGC.DSN with
    ''' the first query, then maps each CT index to its field, width and alignment.
    ''' </summary>
    Private Sub initTList()
        ColOrder = CTDATE
        DescOrder = False

        MyTList.List = TList
        ' TL is read back from MyTList.List, so the TL.Columns settings below act on the grid
        ' MyTList manages.
        TL = MyTList.List
        MyTList.FontSize = 8S
        MyTList.MultipleSelect = True

        MyTList.Req = makeReqTList(ColOrder)
        MyTList.Init(DallaBexGGCGlobal_definst.GGC.DSN)

        ' The print column translates -1 to the print image and 0 to an empty cell. On Access, a
        ' line with Quantity 3 and RealNumberOfPrinted 3 gives 3 - 3 <= 0, which is true (-1), so
        ' it shows the image.
        With TL.Columns(CTPRINT).ValueItems
            .Values.Add(New C1.Win.C1TrueDBGrid.ValueItem(-1, System.Drawing.Image.FromFile(GBasic.GGBasic.LocalPath(GBasicGBGlobal_definst.GB.G7Path & "\Picture\NewMiniPrint.png"))))
            .Values.Add(New C1.Win.C1TrueDBGrid.ValueItem(0, ""))
            .Translate = True
        End With
        With MyTList
            .MapColumn(CTPRINT).DataField = "NumberOfPrinted"

            .MapColumn(CTPRINT).Alignment = 2
            .MapColumn(CTPRINT).Width = 350
            .MapColumn(CTNUM).DataField = "InternalRef"
            .MapColumn(CTNUM).Visible = False

            .MapColumn(CTDATE).DataField = "StartValidityDate"
            .MapColumn(CTDATE).Alignment = 2
            .MapColumn(CTDATE).Width = 1300
            ' The header takes the start-date input's colour because that input filters this
            ' column; the tax column does the same with GcboTax.
            .MapColumn(CTDATE).HeadBackColor = mskStartDate.BackColor()
            TL.Columns(CTDATE).NumberFormat = ("Short Date")

            .MapColumn(CTQTE).DataField = "Quantity"
            .MapColumn(CTQTE).Alignment = 2
            .MapColumn(CTQTE).Width = 500

            .MapColumn(CTCODE).DataField = "TCodeUsage"
            .MapColumn(CTCODE).Width = 650

            .MapColumn(CTLABEL).DataField = "TicketLabel"
            .MapColumn(CTLABEL).Width = 2800

            .MapColumn(CTPG).DataField = "PriceGroupCode"
            .MapColumn(CTPG).Width = 650

            .MapColumn(CTPRI).DataField = "TicketPrice"
            .MapColumn(CTPRI).Width = 1400
            .MapColumn(CTPRI).Alignment = 1
            ' "FormatText Event" hands the display of price, tax and amount to TList_FormatText.
            .MapColumn(CTPRI).NumberFormat = ("FormatText Event")

            .MapColumn(CTTAX).DataField = "TaxRate"
            .MapColumn(CTTAX).Alignment = 1
            .MapColumn(CTTAX).NumberFormat = ("FormatText Event")
            .MapColumn(CTTAX).Width = 850
            .MapColumn(CTTAX).HeadBackColor = GcboTax.BackColor

            .MapColumn(CTAMO).DataField = "Amount"
            .MapColumn(CTAMO).Alignment = 1
            .MapColumn(CTAMO).NumberFormat = ("FormatText Event")
            .MapColumn(CTAMO).Width = 1700
        End With
    End Sub

    ''' <summary>
    ''' Builds the grid query: a driver-specific print flag, the fixed columns, WhereClause's FROM
    ''' and WHERE, and an ORDER BY picked by the index passed in, which shadows the ColOrder field,
    ''' followed by DescOrder's direction. Example: CTCODE with DescOrder True ends in " ORDER BY
    ''' TicketCode,TicketUsage DESC".
    ''' </summary>
    Private Function makeReqTList(ByRef ColOrder As Object) As String
        Dim SSOrder As DallaBex.GSOOrder = New DallaBex.GSOOrder
        Dim Res As String

        Res = ""
        If DallaBexGGCGlobal_definst.GGC.BaseType = GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess Then
            Res = " SELECT (Quantity - RealNumberOfPrinted)<=0 AS NumberOfPrinted"
        ElseIf DallaBexGGCGlobal_definst.GGC.BaseType = GBasic.GDeclaration.EDBDriverType.EDBSQLServer Then
            ' SIGN gives 1 while unprinted copies remain and 0 when Quantity equals
            ' RealNumberOfPrinted; converted to bit and inverted with ~, these become 0 and 1.
            Res = " SELECT ~CONVERT(bit,SIGN(Quantity - RealNumberOfPrinted)) AS NumberOfPrinted"
        End If
        Res = Res & ",InternalRef,StartValidityDate,"
        Res = Res & "LTRIM(RTRIM(TicketCode))+"
        ' TCodeUsage joins the trimmed ticket code to the trimmed TicketUsage, converted to text
        ' by the SQL converter for the current database type; code "AD " and usage 1 give "AD1".
        Res = Res & "LTRIM(RTRIM(" & GBasicGBGlobal_definst.GB.SQLConverter.GCStr(DallaBexGGCGlobal_definst.GGC.BaseType, "TicketUsage") & "))" & " AS TCodeUsage,"
        Res = Res & "TicketLabel,PriceGroupCode,Quantity,TicketPrice,TaxRate,Amount"
        ' WhereClause supplies FROM as well as WHERE, so the select list names no table.
        Res = Res & WhereClause()
        Res = Res & " ORDER BY "

        Select Case ColOrder
            Case CTDATE : Res = Res & " StartValidityDate"
            Case CTQTE : Res = Res & " Quantity"
            Case CTCODE : Res = Res & " TicketCode,TicketUsage"
            Case CTPG : Res = Res & " PriceGroupCode"
            Case CTTAX : Res = Res & " TaxRate"
            Case CTAMO : Res = Res & " Amount"
        End Select
        Res = Res & IIf(DescOrder, " DESC", " ASC")

        makeReqTList = Res
    End Function

    ''' <summary>
    ''' Only sets each combo's DSN, SQL, bound column and displayed field. The info-label combos
    ''' read tmpInfoLabel filtered by company, list code and user type, and UNION a row with a
    ''' single-space code and an empty label so a blank choice exists; SaveOrder stores that blank
    ''' as "*".
    ''' </summary>
    Private Sub loadCombo()
        Dim Req As String

        '---Status combo ---
        Req = "SELECT LTRIM(RTRIM(Code)) AS LCode"
        Req = Req & ",LTRIM(RTRIM(Label)) AS LLabel"
        Req = Req & " FROM tmpInfoLabel"
        Req = Req & " WHERE CompanyCode" & DallaBexGGCGlobal_definst.GGC.CompanyCode.VBtoSQLEgal
        Req = Req & " AND InfoList_Code" & DallaBexGGCGlobal_definst.GGC.CConfig.OrderStatusList.VBtoSQLEgal
        Req = Req & " AND InfoType=" & CStr(GBasic.GDeclaration.ELInfo.ELIUser)
        Req = Req & " UNION SELECT ' ' as LCode, '' as LLabel"
        Req = Req & " FROM tmpInfoLabel"
        Req = Req & " ORDER BY LCode"

        With GcboStatus
            .DSN = DallaBexGGCGlobal_definst.GGC.DSN
            ' MakeQueryUnicode is applied to the tmpInfoLabel queries on GGC.DSN; the cash desk
            ' model and tax combos use another DSN and pass their SQL unchanged.
            .SQL = DallaBexGGCGlobal_definst.GGC.MakeQueryUnicode(Req)
            .BoundColumn = "LCode"
            .ListField = "LLabel"
        End With

        'Sale Source combo
        Req = "SELECT LTRIM(RTRIM(Code))AS LCode"
        Req = Req & ",LTRIM(RTRIM(Label)) AS LLabel"
        Req = Req & " FROM tmpInfoLabel"
        Req = Req & " WHERE CompanyCode" & DallaBexGGCGlobal_definst.GGC.CompanyCode.VBtoSQLEgal
        Req = Req & " AND InfoList_Code" & DallaBexGGCGlobal_definst.GGC.CConfig.OrderSourceList.VBtoSQLEgal
        Req = Req & " AND InfoType=" & CStr(GBasic.GDeclaration.ELInfo.ELIUser)
        Req = Req & " UNION SELECT ' ' as LCode, '' as LLabel"
        Req = Req & " FROM tmpInfoLabel"
        Req = Req & " ORDER BY LCode"

        With GcboSource
            .DSN = DallaBexGGCGlobal_definst.GGC.DSN
            .SQL = DallaBexGGCGlobal_definst.GGC.MakeQueryUnicode(Req)
            .BoundColumn = "LCode"
            .ListField = "LLabel"
        End With

        '---Cancel reason combo ---
        Req = "SELECT LTRIM(RTRIM(Code)) AS LCode"
        Req = Req & ",LTRIM(RTRIM(Label)) AS LLabel"
        Req = Req & " FROM tmpInfoLabel"
        Req = Req & " WHERE CompanyCode" & DallaBexGGCGlobal_definst.GGC.CompanyCode.VBtoSQLEgal
        Req = Req & " AND InfoList_Code" & DallaBexGGCGlobal_definst.GGC.CConfig.OrderCancelReasonList.VBtoSQLEgal
        Req = Req & " AND InfoType=" & CStr(GBasic.GDeclaration.ELInfo.ELIUser)
        Req = Req & " UNION SELECT ' ' as LCode, '' as LLabel"
        Req = Req & " FROM tmpInfoLabel"
        Req = Req & " ORDER BY LCode"

        With GcboReason
            .DSN = DallaBexGGCGlobal_definst.GGC.DSN
            .SQL = DallaBexGGCGlobal_definst.GGC.MakeQueryUnicode(Req)
            .BoundColumn = "LCode"
            .ListField = "LLabel"
        End With


        '---Sale CashDeskModel combo ---
        Req = "SELECT LTRIM(RTRIM(Code)) AS CDMCode, "
        Req = Req & "LTRIM(RTRIM(Code))+' '+LTRIM(RTRIM(Label)) AS CodeLabel"
        Req = Req & " FROM CashDeskModel"

        With GcboSaleCDM
            .DSN = GDataGDGlobal_definst.GD.DSN
            .SQL = Req
            .BoundColumn = "CDMCode"
            .ListField = "CodeLabel"
        End With

        '---Country combo ---
        Req = "SELECT LTRIM(RTRIM(Code)) AS LCode,LTRIM(RTRIM(Label)) AS LLabel"
        Req = Req & " FROM tmpInfoLabel"
        ' Countries use their own company code and list code from CConfig, not the current
        ' company.
        Req = Req & " WHERE CompanyCode" & DallaBexGGCGlobal_definst.GGC.CConfig.ILCountry_CompanyCode.VBtoSQLEgal
        Req = Req & " AND InfoList_Code" & DallaBexGGCGlobal_definst.GGC.CConfig.InfoListCountry.VBtoSQLEgal
        Req = Req & " AND InfoType=" & CStr(GBasic.GDeclaration.ELInfo.ELIUser)
        Req = Req & " UNION SELECT ' ' as LCode, '' as LLabel"
        Req = Req & " FROM tmpInfoLabel"
        Req = Req & " ORDER BY LCode"

        With GcboCountry
            .DSN = DallaBexGGCGlobal_definst.GGC.DSN
            .SQL = DallaBexGGCGlobal_definst.GGC.MakeQueryUnicode(Req)
            .BoundColumn = "LCode"
            .ListField = "LLabel"
        End With

        '----Combo GcboTax----
        Req = " SELECT LTRIM(RTRIM(T.Code)) AS TCode,TP.Rate AS TPRate"
        Req = Req & " FROM Tax AS T,TaxPeriod AS TP"
        Req = Req & " WHERE T.CompanyCode" & DallaBexGGCGlobal_definst.GGC.CompanyCode.VBtoSQLEgal
        Req = Req & " AND T.CompanyCode=TP.CompanyCode"
        Req = Req & " AND T.Code=TP.Tax_Code"
        Req = Req & " ORDER BY TP.Rate"

        With GcboTax
            .DSN = GDataGDGlobal_definst.GD.DSN
            .SQL = Req
            .BoundColumn = "TCode"
            .ListField = "TPRate"
        End With
    End Sub
#End Region

#Region "Manage Context"
    ''' <summary>
    ''' Refreshes everything that depends on the fields: the address page follows the home-delivery
    ''' box, the edit date shows only for the edit table, and OK needs the update right plus order,
    ''' cancel and sale dates that are each valid or NODATE.
    ''' </summary>
    Private Sub UpdateContext()
        Dim AllowTmp As Boolean

        ShowTabPageAdress(chkSend.Checked)

        If WorkTable = DallaBex.GDeclaration.EOrderWorkTable.EOWTEdit Then
            lblEditDate.Visible = True
            lblEditDateValue.Visible = True
        Else
            lblEditDate.Visible = False
            lblEditDateValue.Visible = False
        End If

        AllowTmp = AllowUpd
        ' VB's And does not short-circuit, so IsFieldValid runs for all three dates with their
        ' labels even once AllowTmp is False. A valid order date, a NODATE cancel date and a
        ' half-typed sale date leave OK disabled.
        AllowTmp = AllowTmp And GUIGUIGlobal_definst.GU.IsFieldValid(GUIGUIGlobal_definst.GU.IsDateFieldValid(mskOrderDate.Text) Or mskOrderDate.Text = GUIGUIGlobal_definst.GU.NODATE, lblOrderDate)
        AllowTmp = AllowTmp And GUIGUIGlobal_definst.GU.IsFieldValid(GUIGUIGlobal_definst.GU.IsDateFieldValid(mskCancelDate.Text) Or mskCancelDate.Text = GUIGUIGlobal_definst.GU.NODATE, lblCancelDate)
        AllowTmp = AllowTmp And GUIGUIGlobal_definst.GU.IsFieldValid(GUIGUIGlobal_definst.GU.IsDateFieldValid(mskSaleDate.Text) Or mskSaleDate.Text = GUIGUIGlobal_definst.GU.NODATE, lblSaleDate)
        cmdOK.Enabled = AllowTmp


    End Sub
    ''' <summary>
    ''' Adds or removes the address page (_SSTab1_TabPage1) only when its presence differs from
    ''' bDisplay, then selects the first page. To put Address back between the first page and
    ''' Tickets, it removes Tickets and re-adds both: [first, Tickets] becomes [first], then [first,
    ''' Address], then [first, Address, Tickets].
    ''' </summary>
    Private Sub ShowTabPageAdress(ByVal bDisplay As Boolean)
        Dim bDisplayed As Boolean
        ' Presence is judged by membership in TabPages, not by which page is selected.
        bDisplayed = SSTab1.TabPages.IndexOf(_SSTab1_TabPage1) >= 0
        If bDisplay <> bDisplayed Then

            If bDisplay Then
                SSTab1.TabPages.Remove(_SSTab1_TabPage2)
                SSTab1.TabPages.Add(_SSTab1_TabPage1)
                SSTab1.TabPages.Add(_SSTab1_TabPage2)
            Else
                SSTab1.TabPages.Remove(_SSTab1_TabPage1)
            End If
            ' Set only when the pages changed, so a call that keeps the same layout leaves the
            ' user on their page.
            SSTab1.SelectedIndex = 0
        End If


    End Sub

    Private Sub updateContextTicket()
        ' cmdModify needs sale mode, optEdit unticked on GGlobal.FormOrderList, both update rights
        ' and an order in the current table. cmdPayment also needs visible rows and cmdModify
        ' enabled, so cmdModify must be computed first, and because that requires ECMSale, Payment
        ' is enabled only in sale mode.
        cmdModify.Enabled = (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMSale And Not GGlobal.FormOrderList.optEdit.Checked And GGlobal.GWGCI.AllowUpd And AllowUpd And DallaBexGGCGlobal_definst.GGC.Order.WorkTable = DallaBex.GDeclaration.EOrderWorkTable.EOWTCurrent)
        cmdPayment.Enabled = (TList.VisibleRows > 0 And (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMSale Or GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMDisplay) And GGlobal.GWGCI.AllowUpd And AllowUpd And cmdModify.Enabled)
    End Sub
#End Region

    ''' <summary>
    ''' Country, address lines, post code and city only set Modify; UpdateContext does not run for
    ''' them.
    ''' </summary>
    Private Sub GcboCountry_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcboCountry.Change
        Modify = True
    End Sub

    Private Sub GcboReason_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcboReason.Change
        Modify = True
        UpdateContext()
    End Sub

    Private Sub GcboSaleCDM_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcboSaleCDM.Change
        Modify = True
        UpdateContext()
    End Sub
    Private Sub GcboSource_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcboSource.Change
        Modify = True
        UpdateContext()

    End Sub

    Private Sub GcboStatus_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcboStatus.Change
        Modify = True
        UpdateContext()
    End Sub
    Private Sub mskAdd1_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskAdd1.Change
        Modify = True
    End Sub
    Private Sub mskAdd2_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskAdd2.Change
        Modify = True

    End Sub
    Private Sub mskAdd3_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskAdd3.Change
        Modify = True
    End Sub
    Private Sub mskCancelDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCancelDate.Change
        Modify = True
        UpdateContext()
    End Sub
    Private Sub mskCity_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCity.Change
        Modify = True
    End Sub
    Private Sub mskComment_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskComment.TextChanged
        Modify = True
        UpdateContext()
    End Sub
    Private Sub mskExternalRef_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskExternalRef.Change
        Modify = True
        UpdateContext()
    End Sub
    Private Sub mskOrderDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskOrderDate.Change
        Modify = True
        UpdateContext()
    End Sub
    Private Sub mskPostCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskPostCode.Change
        Modify = True
    End Sub
    Private Sub mskSaleDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskSaleDate.Change
        Modify = True
        UpdateContext()
    End Sub
    Private Sub SSTab1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SSTab1.SelectedIndexChanged
        ' Acts only once Load has finished its tab setup, and only when Tickets becomes the
        ' selected page. Each visit rebuilds the grid: criteria back to REIgnored, sort back to
        ' date ascending, columns remapped and recaptioned, then data, totals and buttons
        ' refreshed.
        If Not bComponentsLoaded OrElse SSTab1.SelectedTab IsNot _SSTab1_TabPage2 Then Exit Sub
        LoadCritereCombo()
        initTList()
        loadMessTList()
        MyTList.Refresh()
        UpdateAmount()
        updateContextTicket()
    End Sub
    Private Sub TList_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TList.DoubleClick
        Dim i As Integer
        Dim FDetail As frmDetail

        ' Bookmark gives the current row, and a negative value means none. Column 1 is CTNUM, the
        ' hidden InternalRef, which frmDetail receives.
        i = TList.Bookmark
        If i >= 0 Then
            FDetail = New frmDetail
            FDetail.InternalRef.Value = TList.Columns(1).CellValue(i)
            FDetail.ShowDialog()
        End If

    End Sub
    Private Sub TList_FormatText(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles TList.FormatText
        ' Columns 7 and 9 (CTPRI, CTAMO) use the main currency format. Column 8 (CTTAX) uses
        ' "##0.00 \%", whose escaped % is a literal, so 5.5 shows as "5.50 %" instead of being
        ' scaled as a percentage.
        If eventArgs.ColIndex = 9 Or eventArgs.ColIndex = 7 Then eventArgs.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(eventArgs.Value)

        If eventArgs.ColIndex = 8 Then
            Dim FormatString As String
            FormatString = "##0.00 \%"
            eventArgs.Value = VB6.Format(eventArgs.Value, FormatString)
        End If
    End Sub
    Private Function GetCode() As String
        ' The cash desk code padded to two digits, then LastOrderCode + 1 padded to twelve: desk 3
        ' and LastOrderCode 41 give "03" & "000000000042" = "03000000000042". LastOrderCode itself
        ' advances only when SaveOrder creates the order.
        GetCode = VB6.Format(DallaBexGGCGlobal_definst.GGC.CashDeskCode.Value, "0#") & VB6.Format(DallaBexGGCGlobal_definst.GGC.LastOrderCode + 1, "00000000000#")
    End Function
    Private Sub TList_HeadClick(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TList.HeadClick
        ' Only the date, code, price group, tax and amount headers sort. A second click on the
        ' sorted header flips the direction, and another header restarts ascending: clicking
        ' Amount, Amount, Tax gives Amount ASC, Amount DESC, Tax ASC.
        If eventArgs.ColIndex = CTDATE Or eventArgs.ColIndex = CTCODE Or eventArgs.ColIndex = CTPG Or eventArgs.ColIndex = CTTAX Or eventArgs.ColIndex = CTAMO Then
            If eventArgs.ColIndex = ColOrder Then
                DescOrder = Not DescOrder
            Else
                DescOrder = False
            End If
            ColOrder = eventArgs.ColIndex
            MyTList.Req = makeReqTList(eventArgs.ColIndex)
            MyTList.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Sets the language, database and domain of both criteria combos, then selects REIgnored, so
    ''' the CShort of their BoundText in WhereClause has a number to convert.
    ''' </summary>
    Private Sub LoadCritereCombo()
        With GEcboStartCrit
            .Language = GBasicGBGlobal_definst.GB.Language
            .DatabaseName = GGlobal.GWGCI.MDataBaseName
            .Domain = CStr(GBasic.GDeclaration.ELEDate)
            .BoundText = CStr(GBasic.GRelation.REIgnored)
        End With
        With GEcboTaxCrit
            .Language = GBasicGBGlobal_definst.GB.Language
            .DatabaseName = GGlobal.GWGCI.MDataBaseName
            .Domain = CStr(GBasic.GDeclaration.ELEDate)
            .BoundText = CStr(GBasic.GRelation.REIgnored)
        End With
    End Sub

    ''' <summary>
    ''' Totals the lines that pass WhereClause. CountReq is checked first, so no lines or a failing
    ''' count blank the three labels instead of showing zeros. Each line's tax is extracted from
    ''' Amount at its TaxRate, and the labels show total minus tax, tax, and total: amounts 100 and
    ''' 50 with extracted taxes 16.67 and 2.61 give 130.72, 19.28 and 150.
    ''' </summary>
    Private Sub UpdateAmount()
        Dim LPriceCurr As New GBasic.GBDouble
        Dim LTaxRate As New GBasic.GBDouble
        Dim LVATCurr As New GBasic.GBDouble
        Dim LSumVAT As New GBasic.GBDouble
        Dim Req As String
        Dim CRes As GBasic.GMDBResultSet = Nothing
        Dim MyDate As New GBasic.GBDate
        Dim Res As Integer

        ' Reset on every call, so refreshes never add to an earlier total; a failing main query
        ' leaves the sums at zero.
        TotalAmount.Value = 0
        If CountReq() > 0 Then
            Req = "SELECT Amount,TaxRate"
            Req = Req & WhereClause()

            If DallaBexGGCGlobal_definst.GGC.ExecuteQueryWithResult(Req, CRes, Res) Then
                While Not CRes.EOF
                    LTaxRate.Value = CRes.rdoColumns("TaxRate").Value
                    LPriceCurr.Value = CRes.rdoColumns("Amount").Value
                    LVATCurr.Value = GDataGDGlobal_definst.GD.ExtractTax(LPriceCurr, LTaxRate).Value
                    LSumVAT.Value = LSumVAT.Value + LVATCurr.Value
                    TotalAmount.Value = TotalAmount.Value + LPriceCurr.Value
                    CRes.MoveNext()
                End While
            End If

            GDataGDGlobal_definst.GD.TaxAmountToEdit = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(LSumVAT.Value)

            lblTHValue.Text = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrency(TotalAmount.Value - LSumVAT.Value, True)
            lblTVAValue.Text = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrency(LSumVAT.Value, True)
            lblTTCValue.Text = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrency(TotalAmount.Value, True)
        Else
            lblTHValue.Text = ""
            lblTVAValue.Text = ""
            lblTTCValue.Text = ""
        End If
        ' Closed whether or not the query succeeded; CRes stays Nothing when CountReq returned 0.
        If CRes IsNot Nothing Then CRes.Close()
    End Sub

    ''' <summary>
    ''' Builds the FROM and WHERE shared by the grid, count and total queries: the table for
    ''' WorkTable, the company and OrderCode, then optional filters. The start-date filter applies
    ''' only when the text is neither blank nor NODATE, with the relation chosen in GEcboStartCrit;
    ''' the tax filter applies when a tax is chosen, comparing TaxRate with that tax's rate under
    ''' GEcboTaxCrit's relation.
    ''' </summary>
    Private Function WhereClause() As String
        Dim Res As String
        Dim LStartDate As New GBasic.GBDate
        Dim LTaxCode As New GBasic.GBString
        Dim LTaxRate As New GBasic.GBDouble
        Dim SSOrder As New DallaBex.GSOOrder
        Dim MyDate As New GBasic.GBDate

        MyDate.Value = Now
        ' GetTableName maps WorkTable to the table queried for the order's ticket lines.
        Res = " FROM " & SSOrder.GetTableName(WorkTable)
        Res = Res & " WHERE CompanyCode" & DallaBexGGCGlobal_definst.GGC.CompanyCode.VBtoSQLEgal
        Res = Res & " AND Order_Code" & OrderCode.VBtoSQLEgal

        If Trim(mskStartDate.Text) <> "" And mskStartDate.Text <> GUIGUIGlobal_definst.GU.NODATE Then
            LStartDate.Value = Trim(mskStartDate.Text)
            Res = Res & " AND StartValidityDate " & GGlobal.GWGCI.CriteriaChoiced(CShort(GEcboStartCrit.BoundText)) & LStartDate.DateVBtoSQL(DallaBexGGCGlobal_definst.GGC.BaseType)
        End If

        If Trim(GcboTax.BoundText) <> "" Then
            LTaxCode.Value = Trim(GcboTax.BoundText)
            ' The rate is looked up for today (MyDate is Now), not for each line's own date.
            GDataGDGlobal_definst.GD.FindTaxRate(DallaBexGGCGlobal_definst.GGC.CompanyCode, LTaxCode, MyDate, LTaxRate)
            Res = Res & " AND TaxRate" & GGlobal.GWGCI.CriteriaChoiced(CShort(GEcboTaxCrit.BoundText)) & LTaxRate.VBtoSQL
        End If

        WhereClause = Res
    End Function

    ''' <summary>
    ''' Counts the lines matching WhereClause; a failing query counts as 0, which UpdateAmount
    ''' treats as no lines.
    ''' </summary>
    Private Function CountReq() As Integer
        Dim CDyn As GBasic.GMDBResultSet = Nothing
        Dim Req As String
        Dim MyDate As New GBasic.GBDate
        Dim Res As Integer

        Req = "SELECT COUNT(*) AS Nbr"
        Req = Req & WhereClause()
        If DallaBexGGCGlobal_definst.GGC.ExecuteQueryWithResult(Req, CDyn, Res) Then
            CountReq = CDyn.rdoColumns("Nbr").Value
        Else
            CountReq = 0
        End If
        If CDyn IsNot Nothing Then CDyn.Close()
    End Function
End Class
