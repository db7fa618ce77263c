' Lists payment orders from one of several work tables (current, cancelled, encashed, archived),
' filtered by simple criteria fields or by a saved limit and sorted by clicking column headers. An
' option button sets PaymentTable, then displayPayments builds the query through MakeReq,
' WhereClause and either SelectCriteria or SelectAdvancedCriteria, hands it to the grid and calls
' RefreshList, which reuses the same WHERE clause for the row count and turnover. UpdateContext
' then enables the buttons for that table, the selection and the cashier's rights. Encash and
' cancel-on-encash fill collections on GGC and close the form so the caller can process them,
' while new and open run the mdiPaymentOrder dialog modally. ColOrder, DescOrder, PaymentTable,
' EmptyCriteria, AdvancedCriteria and myLimit are form-level state shared by these steps, so the
' order in which they are set matters.
Imports Microsoft.VisualBasic.ControlChars
Imports Microsoft.VisualBasic.Compatibility
Imports UpgradeSupport

Friend Class frmPaymentOrderList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Form helper; Load gives it this form in Frm and uses it to centre the window on screen.
    ''' </summary>
    Public MyForm As New GUI.GForm
    ''' <summary>
    ''' Wraps the grid. Req holds the SQL it displays, SelBookmarks gives the selected rows and
    ''' RowCount the number of loaded rows.
    ''' </summary>
    Private MyList As New GUI.GTDBGrid
    ''' <summary>
    ''' The same grid as MyList.List, set in InitGrid. It is Nothing until then, so LoadMessage and
    ''' any list refresh must run after InitGrid.
    ''' </summary>
    Private TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    ''' <summary>
    ''' Currency of the amount criterion. GcboCurrency_Change fills it through FindCurrency, and its
    ''' GetFormatCurr supplies the display format of mskAmount.
    ''' </summary>
    Dim PayCurrency As New GData.GCurrency
    ''' <summary>
    ''' Receives the DestAmount that PayCurrency.Convert produces when the currency combo changes.
    ''' </summary>
    Dim Amount As New GBasic.GBDouble

    'Labels constants

    Private Enum ELabel
        ''' <summary>
        ''' The implicit value of each member (0, 1, 2, ... in declaration order) is the index
        ''' passed as the second argument to FindMessage. Inserting or reordering a member therefore
        ''' shifts the text of every later label.
        ''' </summary>
        ECurrentTitle
        ECancelTitle
        EEncashTitle
        EArchiveTitle
        ElblPayment
        ElblPaymentType
        ElblCurrency
        ElblRef
        ElblAmount
        EoptCurrent
        EoptCancel
        EoptEncash
        EoptArchive
        EcmdNew
        EcmdOpen
        EcmdDelete
        EcmdEncash
        EcmdArchive
        ECmdPrint
        EcmdClose
        EStatusMessage
        ECurrentMess
        ECancelMess
        EEncashMess
        EArchiveMess
        EColPaymentOrder
        EColPaymentDate
        EColClientCode
        EColClientName
        EColPaymentType
        EColCurrency
        EColReference
        EColAmount
        EcmdList
        EcmdClean
        ElblClient
        ElblName
        ElblPayCode
        EfraSelect
        EEncashQuestion
        EcmdCancel
        ElblTurnover
        EcmdOrder
        EcmdBalance
        EMBExclam
        EMBExclam1
        ElblAdvanced
    End Enum
    ''' <summary>
    ''' Company record loaded in Load before the combos and the grid are set up. Its
    ''' IsOtherConfigSuppliers flag decides whether the company columns get a usable width and how
    ''' the combo lists are built.
    ''' </summary>
    Dim Comp As GData.GCompany
    ''' <summary>
    ''' Index of the grid column used for ORDER BY, compared with the C* column constants below.
    ''' cmdList_Click resets it and TDBGrid1_HeadClick sets it.
    ''' </summary>
    Dim ColOrder As Byte

    ''' <summary>
    ''' Sort direction for ColOrder. It flips when the same header is clicked again and falls back
    ''' to ascending when another header is clicked.
    ''' </summary>
    Dim DescOrder As Boolean
    ''' <summary>
    ''' Work table currently shown. It is set only by the option handlers and decides the table
    ''' name, the titles, the delete/cancel behaviour and which buttons are enabled.
    ''' </summary>
    Dim PaymentTable As DallaBex.GDeclaration.EPaymentOrderWorkTable
    ''' <summary>
    ''' True while no criterion has been added to the WHERE clause. displayPayments then gives the
    ''' grid an empty request, and row changes skip UpdateContext.
    ''' </summary>
    Dim EmptyCriteria As Boolean
    ''' <summary>
    ''' Set at the end of Load. The option handlers check it because optCurrent is checked in Load
    ''' before InitGrid has bound TL.
    ''' </summary>
    Dim bFormLoaded As Boolean
    ''' <summary>
    ''' Grid column indices, in the order the columns are mapped in InitGrid. MakeReq uses them to
    ''' choose the ORDER BY column, and TDBGrid1_FormatText tests the literal values 0, 2, 3 and 9,
    ''' which equal CPDATE, CCURR, CCURCOMP and CAMO.
    ''' </summary>
    Const CPDATE As Short = 0
    Const CPCODE As Short = 1
    Const CCURR As Short = 2
    Const CCURCOMP As Short = 3
    Const CPAYM As Short = 4
    Const CPCOMP As Short = 5
    Const CREF As Short = 6
    Const CCCode As Short = 7
    Const CCNAME As Short = 8
    Const CAMO As Short = 9
    ''' <summary>
    ''' Limit used as advanced criteria. cmdList_Click replaces it with a new instance, and
    ''' displayPayments loads it by GSelLimit.Code.
    ''' </summary>
    Dim myLimit As New DallaBex.GLimit
    ''' <summary>
    ''' When True, WhereClause takes its conditions from myLimit instead of the simple fields.
    ''' displayPayments sets it from the result of the limit lookup.
    ''' </summary>
    Dim AdvancedCriteria As Boolean
    ''' <summary>
    ''' Client code a caller can set before the form loads. Load copies it into mskClientCode as the
    ''' initial filter.
    ''' </summary>
    Public ClientCode As New GBasic.GBString
    Public AllCancel As Boolean
    ''' <summary>
    ''' Word shown after the row count in the status bar. LoadMessage loads it and RefreshList uses
    ''' it.
    ''' </summary>
    Dim StatusMessage As String

    ''' <summary>
    ''' Name of the shown table for the status bar, set by each option handler.
    ''' </summary>
    Dim TableMessage As String
    ''' <summary>
    ''' Question shown before encashing, loaded in LoadMessage.
    ''' </summary>
    Dim EncashQuestion As String
    ''' <summary>
    ''' Passed as the third argument of ExecuteQueryWithResult in CountReq.
    ''' </summary>
    Public NbrPayOrder As Integer
    ''' <summary>
    ''' When not empty at activation, copied into the client code field and the search is rerun.
    ''' Activated does not clear it, so every later activation applies it again.
    ''' </summary>
    Public ShowOrderCode As String
    ''' <summary>
    ''' Same as ShowOrderCode but for the client name field.
    ''' </summary>
    Public ShowOrderName As String
    ''' <summary>
    ''' When True at activation, the client code and name fields are cleared once before
    ''' ShowOrderCode/ShowOrderName are applied, then the flag is reset.
    ''' </summary>
    Public FilterToApply As Boolean = False

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Loads the captions and messages of the form
    Private Sub LoadMessage()
        ' The transfer tables have no title of their own here, so Me.Text keeps its previous value
        ' for them.
        Select Case PaymentTable
            Case DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTCurrent
                Me.Text = GGlobal.MMessage.FindMessage(5, ELabel.ECurrentTitle)
            Case DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTCancel
                Me.Text = GGlobal.MMessage.FindMessage(5, ELabel.ECancelTitle)
            Case DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTEncash
                Me.Text = GGlobal.MMessage.FindMessage(5, ELabel.EEncashTitle)
            Case DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTArchive
                Me.Text = GGlobal.MMessage.FindMessage(5, ELabel.EArchiveTitle)
            Case DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTTransferRefund
            Case DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTTransferTicket
        End Select

        ' A suffix from GetLocalDBTitle is appended when IsLocalDB returns True, and nothing
        ' otherwise.
        Me.Text = Me.Text & IIf(GGC.IsLocalDB(), GGlobal.GetLocalDBTitle(), "")

        fraSelect.Text = GGlobal.MMessage.FindMessage(5, ELabel.EfraSelect)
        lblPayment.Text = GGlobal.MMessage.FindMessage(5, ELabel.ElblPayment)
        lblPayCode.Text = GGlobal.MMessage.FindMessage(5, ELabel.ElblPayCode)
        lblCurrency.Text = GGlobal.MMessage.FindMessage(5, ELabel.ElblCurrency)
        lblPaymentType.Text = GGlobal.MMessage.FindMessage(5, ELabel.ElblPaymentType)
        lblRef.Text = GGlobal.MMessage.FindMessage(5, ELabel.ElblRef)
        lblClient.Text = GGlobal.MMessage.FindMessage(5, ELabel.ElblClient)
        lblName.Text = GGlobal.MMessage.FindMessage(5, ELabel.ElblName)
        lblAmount.Text = GGlobal.MMessage.FindMessage(5, ELabel.ElblAmount)
        lblAdvanced.Text = GGlobal.MMessage.FindMessage(5, ELabel.ElblAdvanced)

        ' Captions are set by column index through TL, so this needs InitGrid to have run. Load
        ' calls InitGrid first.
        TL.Columns(CPDATE).Caption = GGlobal.MMessage.FindMessage(5, ELabel.EColPaymentDate)
        TL.Columns(CPCODE).Caption = GGlobal.MMessage.FindMessage(5, ELabel.EColPaymentOrder)
        TL.Columns(CPAYM).Caption = GGlobal.MMessage.FindMessage(5, ELabel.EColPaymentType)
        TL.Columns(CCURR).Caption = GGlobal.MMessage.FindMessage(5, ELabel.EColCurrency)
        TL.Columns(CREF).Caption = GGlobal.MMessage.FindMessage(5, ELabel.EColReference)
        TL.Columns(CCCode).Caption = GGlobal.MMessage.FindMessage(5, ELabel.EColClientCode)
        TL.Columns(CCNAME).Caption = GGlobal.MMessage.FindMessage(5, ELabel.EColClientName)
        TL.Columns(CAMO).Caption = GGlobal.MMessage.FindMessage(5, ELabel.EColAmount)
        ' Both company columns share the same global caption and are told apart only by their
        ' position next to the payment type and currency columns.
        TL.Columns(CPCOMP).Caption = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGMCompany)
        TL.Columns(CCURCOMP).Caption = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGMCompany)

        lblTurnover.Text = GGlobal.MMessage.FindMessage(5, ELabel.ElblTurnover)

        optCurrent.Text = GGlobal.MMessage.FindMessage(5, ELabel.EoptCurrent)
        optCancel.Text = GGlobal.MMessage.FindMessage(5, ELabel.EoptCancel)
        optEncash.Text = GGlobal.MMessage.FindMessage(5, ELabel.EoptEncash)
        optArchive.Text = GGlobal.MMessage.FindMessage(5, ELabel.EoptArchive)

        cmdNew.Text = GGlobal.MMessage.FindMessage(5, ELabel.EcmdNew)
        cmdOpen.Text = GGlobal.MMessage.FindMessage(5, ELabel.EcmdOpen)
        cmdDelete.Text = GGlobal.MMessage.FindMessage(5, ELabel.EcmdDelete)
        cmdEncash.Text = GGlobal.MMessage.FindMessage(5, ELabel.EcmdEncash)
        cmdPrint.Text = GGlobal.MMessage.FindMessage(5, ELabel.ECmdPrint)
        cmdClose.Text = GGlobal.MMessage.FindMessage(5, ELabel.EcmdClose)
        ' These two buttons get tooltips instead of captions.
        ToolTip1.SetToolTip(cmdOrder, GGlobal.MMessage.FindMessage(5, ELabel.EcmdOrder))
        ToolTip1.SetToolTip(cmdBalance, GGlobal.MMessage.FindMessage(5, ELabel.EcmdBalance))
        cmdList.Text = GGlobal.MMessage.FindMessage(5, ELabel.EcmdList)
        cmdClean.Text = GGlobal.MMessage.FindMessage(5, ELabel.EcmdClean)

        ' Cached here because RefreshList and cmdEncash_Click read them many times.
        StatusMessage = GGlobal.MMessage.FindMessage(5, ELabel.EStatusMessage)
        EncashQuestion = GGlobal.MMessage.FindMessage(5, ELabel.EEncashQuestion)
    End Sub

    'Builds the payment order list query
    Public Function MakeReq(ByRef Status As DallaBex.GDeclaration.EPaymentOrderWorkTable) As String

        ' Used only to resolve the physical table name for the requested work table.
        Dim PayOrder As New DallaBex.GPaymentOrder
        Dim Request As String

        ' Loads the limit's criteria before the query is built. SelectAdvancedCriteria calls it
        ' again when the WHERE clause is built.
        myLimit.GetAllCriteria()

        ' These aliases must match the DataField names mapped in InitGrid (PCode, PCompCode,
        ' CCode, PTCode, CUCode, CurrComp). PaymentDate, Name, ExternalRef and Amount keep their
        ' column names.
        Request = "SELECT P.PaymentDate,LTRIM(RTRIM(P.Code)) AS PCode,LTRIM(RTRIM(P.Payment_CompanyCode)) AS PCompCode,"
        Request = Request & "LTRIM(RTRIM(P.Client_Code)) AS CCode,"
        Request = Request & "C.Name,LTRIM(RTRIM(P.PaymentTypeCode)) AS PTCode,"
        Request = Request & "LTRIM(RTRIM(P.CurrencyCode)) AS CUCode,LTRIM(RTRIM(P.Currency_CompanyCode)) AS CurrComp,P.ExternalRef,P.Amount"

        ' Payment orders (P) and clients (C) are listed with a comma join. WhereClause supplies
        ' the join conditions, so the query must always go through it.
        Request = Request & " FROM " & PayOrder.GetTableName(Status)
        Request = Request & " AS P,Client AS C"
        ' WhereClause also clears EmptyCriteria as a side effect whenever it adds a criterion.
        Request = Request & WhereClause()
        Request = Request & " ORDER BY "

        ' Only the date column gets its direction and a tie-break here. For example, ColOrder =
        ' CPDATE and DescOrder = True give " ORDER BY  P.PaymentDate DESC, P.Code DESC".
        Select Case ColOrder
            Case CPDATE
                Request = Request & " P.PaymentDate"
                Request = Request & IIf(DescOrder = True, " DESC", " ASC")
                Request = Request & ", P.Code DESC"
            Case CPCODE
                Request = Request & " P.Code"
            Case CCCode
                Request = Request & " P.Client_Code"
            Case CCNAME
                Request = Request & " C.Name"
            Case CPAYM
                Request = Request & " P.PaymentTypeCode"
            Case CPCOMP
                Request = Request & " P.Payment_CompanyCode"
            Case CCURR
                Request = Request & " P.CurrencyCode"
            Case CCURCOMP
                Request = Request & " P.Currency_CompanyCode"
            Case CREF
                Request = Request & " P.ExternalRef"
            Case CAMO
                Request = Request & " P.Amount"
            Case Else
        End Select

        ' Every other column gets its direction appended after the Select. For example, ColOrder =
        ' CAMO and DescOrder = False give " ORDER BY  P.Amount ASC".
        If ColOrder <> CPDATE Then
            Request = Request & IIf(DescOrder = True, " DESC", " ASC")
        End If
        Return Request

    End Function

    ''' <summary>
    ''' Rebuilds the grid for the given table. It resets the criteria flags, loads the selected
    ''' limit, builds the query through MakeReq, hands it to the grid, refreshes, moves to the first
    ''' row and updates the buttons.
    ''' </summary>
    Private Sub displayPayments(ByRef Status As DallaBex.GDeclaration.EPaymentOrderWorkTable)
        Dim MyReq As String
        MyReq = ""

        ' This must be reset before MakeReq runs. The payment date, SelectCriteria and
        ' SelectAdvancedCriteria clear it as a side effect while the WHERE clause is built. If it
        ' is still True afterwards, the grid request is set to an empty string instead of being run.
        EmptyCriteria = True

        ' AdvancedCriteria decides in WhereClause whether the limit replaces the simple criteria,
        ' so it has to be set before the query is built; with an empty limit code it is False.
        AdvancedCriteria = False
        ' With no limit code, AdvancedCriteria stays False. When a code is set, it becomes
        ' whatever Find returns, so a code that is not found falls back to the simple fields.
        If GSelLimit.Code <> "" Then
            myLimit.Code.Value = GSelLimit.Code
            AdvancedCriteria = myLimit.Find(GGC.CompanyCode, myLimit.Code, DallaBex.GDeclaration.ERefCriteriaType.ERCTPaymentOrder)
        End If

        ' Built before EmptyCriteria is tested, because building the query is what clears that
        ' flag.
        MyReq = GGC.MakeQueryUnicode(MakeReq(Status))
        ' When no criterion was found, the request is emptied, so the grid loads nothing instead
        ' of the whole table.
        If EmptyCriteria = False Then
            MyList.Req = MyReq
            RefreshList()
        Else
            MyList.Req = ""
            RefreshList()
        End If

        ' After every reload the grid is put on the first row, then the buttons are updated for
        ' it.
        TL.MoveFirst()
        UpdateContext()
    End Sub

    ' Displays accounting of a client
    Private Sub cmdBalance_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBalance.Click

        ' Builds and shows the account follow-up report for a client chosen in the client dialog,
        ' starting on the client of the current row when there is one.
        Dim myReportClientAccountView As New GReportClient.GReportClientFollowup
        Dim myClientCode As New GBasic.GBString
        Dim S_ As GUI.GReportViewer.DestinationEnum
        ' This local ClientCode hides the public field of the same name inside this method.
        Dim ClientCode As String = ""

        myClientCode.Value = ""

        ' Sets the DallaBex variable in order not to display the back buttons
        GGC.DelPrintClient = True

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        GRC.Init()

        ' Clears the variable for a new client
        GGC.Client = Nothing

        ' The code is read from the current row only when the grid shows rows. Otherwise the
        ' dialog starts without a client code.
        If TL.VisibleRows > 0 Then
            ClientCode = TL.Columns(CCCode).Text
            ' If a client is chosen, displays codes in the list instead of short names
            frmClientList.bShowClientListWithCode = True
        End If

        ' Opens the client dialog in select mode. Because GGC.Client was set to Nothing just
        ' before, a non-Nothing value afterwards means a client was chosen.
        GGlobal.GWGCI.ShowClient(GGlobal.GWGCI.FuncDisplayStatus, GGC.CompanyCode, GGC.AllowUpd, GGC.AllowUpdLoyalty, _
        GGC.AllowBlock, GGC.AllowDelete, GGC.AllowClone, GGC.AllowCreate, myClientCode, DallaBex.GDeclaration.ECallMode.ECMSelect, Nothing, _
        ClientCode, True, 0, Nothing)
        If Not GGC.Client Is Nothing Then
            ' Edit runs only when Make succeeds. A failed Make shows the exclamation message
            ' loaded from the label table.
            If myReportClientAccountView.Make(GGC.Client.Code) Then
                myReportClientAccountView.Edit(GGC.Client.Code, S_)
            Else
                Dim Header As String = GGlobal.MMessage.FindMessage(5, ELabel.EMBExclam)
                Dim MsgErr As String = GGlobal.MMessage.FindMessage(5, ELabel.EMBExclam1)
                GUI.GMessageBox.Exclamation(Header, MsgErr)
            End If
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Acts differently per table. On the encash table it cancels the selected orders through
    ''' UpdateCancelReason. On the current, cancel and archive tables it asks for confirmation and
    ''' deletes each selected order. The transfer tables do nothing.
    ''' </summary>
    Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        Dim myPayOrd As New DallaBex.GPaymentOrder
        Dim PayOrderCode As New GBasic.GBString
        Dim Bookmark As Object
        Dim Success As Boolean
        Dim NoDeleteConfirm As Boolean

        Select Case PaymentTable

            Case DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTEncash

                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                ' NoDeleteConfirm receives the Canceled flag, which is True when the user
                ' abandoned the reason dialog. That ends this handler without refreshing.
                Success = UpdateCancelReason(NoDeleteConfirm)
                Me.Cursor = System.Windows.Forms.Cursors.Default

            Case DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTCurrent, _
                DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTCancel, _
                DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTArchive

                ' Any answer other than Yes counts as a refusal and ends the handler.
                NoDeleteConfirm = (GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ConfirmDelete) <> MsgBoxResult.Yes)
                If NoDeleteConfirm = False Then
                    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                    ' Each order is looked up in the shown table by its code before being deleted.
                    ' Success keeps the result of the last row processed.
                    For Each Bookmark In MyList.SelBookmarks
                        PayOrderCode.Value = TL.Columns(CPCODE).CellText(Bookmark)
                        Success = myPayOrd.Find(PaymentTable, _
                        GGC.CompanyCode, PayOrderCode)
                        If Success = True Then
                            Success = myPayOrd.Delete(True)
                        End If
                    Next
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                End If

            Case DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTTransferRefund, _
            DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTTransferTicket

        End Select

        ' Leaves without refreshing when the user refused.
        If NoDeleteConfirm = True Then Exit Sub

        If Success = True Then

            ' On the encash table, orders queued in CancelPaymentOrderList are handed back to the
            ' caller by closing this form instead of refreshing the list.
            If PaymentTable = DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTEncash And GGC.CancelPaymentOrderList.Count > 0 Then
                Me.Close()
                Exit Sub
            End If

            ' displayPayments rebuilds the query and updates the buttons. The following calls
            ' refresh the grid and the status bar again.
            displayPayments(PaymentTable)
            UpdateContext()
            RefreshList()
        Else
            Me.Cursor = System.Windows.Forms.Cursors.Default
            GUI.GErrorMessage.Display(GGC.Error, True, "", "", Nothing)
        End If

    End Sub

    'CANCEL REASON
    'UPDATE BASE
    Private Function UpdateCancelReason(ByRef Canceled As Boolean) As Boolean
        ' Asks for a cancel reason and applies it to each selected order. Orders from the current
        ' table are moved to the cancel table. Orders from any other table are queued in
        ' GGC.CancelPaymentOrderList. Canceled is set True when the user abandons the reason
        ' dialog, and the function returns WasCancel.
        Dim myPayOrd As New DallaBex.GPaymentOrder
        Dim PayOrderCode As New GBasic.GBString
        Dim Bookmark As Object
        Dim AReason As String = ""
        Dim WasCancel, StopLoop As Boolean
        ' Local flag that hides the public AllCancel field inside this function.
        Dim AllCancel As Boolean
        Canceled = False

        ' Starts True so the loop runs when no transaction is begun (encash table).
        WasCancel = True

        If PaymentTable <> DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTEncash Then
            ' A transaction is begun for every table except the encash one, and it is closed after
            ' the loop.
            WasCancel = GGC.BeginTransaction()
        End If
        If WasCancel Then
            For Each Bookmark In MyList.SelBookmarks

                ' The reason dialog is shown again for each row until it returns AllOK. From then
                ' on the same reason is reused. For example, with three rows selected and AllOK
                ' returned the first time, rows two and three take the first row's reason without
                ' a dialog.
                If StopLoop = False Then

                    Dim _frmCancelReason As New frmCancelReason
                    _frmCancelReason.ShowDialog()
                    Me.Refresh()
                    StopLoop = _frmCancelReason.AllOK
                    AReason = _frmCancelReason.CancelReason.Value
                    AllCancel = _frmCancelReason.Canceled
                End If

                ' Cancelling the dialog discards everything queued so far by replacing the
                ' collection with an empty one.
                If AllCancel Then
                    GGC.CancelPaymentOrderList = New DallaBex.GCollectionGPaymentOrder
                    Canceled = True
                    Exit For
                End If

                ' A fresh object for each row, so every order added to the collection is a
                ' separate instance.
                myPayOrd = New DallaBex.GPaymentOrder

                PayOrderCode.Value = TL.Columns(CPCODE).CellText(Bookmark)

                ' WasCancel is overwritten for each row, so after the loop it holds the outcome of
                ' the last row.
                WasCancel = myPayOrd.Find(PaymentTable, _
                    GGC.CompanyCode, PayOrderCode)

                If WasCancel = True Then
                    'update reason
                    myPayOrd.CancelReason_ListCode.Value = AReason

                    If PaymentTable = DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTCurrent Then
                        WasCancel = myPayOrd.Transfer(DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTCancel, False)
                    Else
                        GGC.CancelPaymentOrderList.Add(myPayOrd, Nothing, Nothing, Nothing)
                    End If
                End If

            Next Bookmark
        End If

        If PaymentTable <> DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTEncash Then
            ' The value passed is True only when the last step succeeded and the user did not
            ' cancel.
            WasCancel = GGC.EndTransaction(WasCancel And Not AllCancel)
        End If

        UpdateCancelReason = WasCancel

    End Function

    ''' <summary>
    ''' Puts every criterion back to the value EmptyAll treats as empty, clears the limit and reruns
    ''' the search.
    ''' </summary>
    Private Sub cmdClean_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClean.Click

        ' Default comparison for the date criterion.
        GEcboPayCrit.BoundText = CStr(ECritereList.ECLEgal)
        ' The date field uses the NODATE text as its empty value. WhereClause, EmptyAll and
        ' mskPayDate_Change all compare against it.
        mskPayDate.Text = GU.NODATE
        mskPayCode.Text = ""
        GcboCurrency.SelectItemByCode("")
        ' Re-enabled because choosing a payment type can lock the currency combo.
        GcboCurrency.GEnabled = True
        GcboPayType.SelectItemByCode("")
        mskRef.Text = ""
        mskClientCode.Text = ""
        mskClientName.Text = ""
        mskAmount.Text = ""
        GSelLimit.Code = ""

        ' Reruns the search with the cleared criteria, which now lists every order through the "*"
        ' rule in SelectCriteria.
        cmdList_Click(cmdList, New System.EventArgs())

    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click


        'Clears variables and files

        GGlobal.GWGCI.ClearGlobalObjects()

        ' Restores the window mode that cmdOrder_Click saved in OldWindowMode.
        GGlobal.WindowMode = GGlobal.OldWindowMode

        Me.Close()
    End Sub

    ''' <summary>
    ''' Encashes the payment order
    ''' </summary>
    ''' <param name="eventSender"></param>
    ''' <param name="eventArgs"></param>
    ''' <remarks></remarks>
    Private Sub cmdEncash_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEncash.Click
        ' Collects the selected orders into GGC.EncashPaymentOrderList and closes the form so the
        ' caller can encash them.
        Dim myPayOrd As New DallaBex.GPaymentOrder
        Dim PayOrderCode As New GBasic.GBString
        Dim Bookmark As Object
        Dim Success As Boolean
        Dim rep As GUI.GDeclaration.EButtonOutput
        Dim StopLoop As Boolean

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        For Each Bookmark In MyList.SelBookmarks

            ' The question is repeated for each row until the user answers Yes. After that, the
            ' remaining rows are added without asking.
            If Not StopLoop Then
                GU.ShowConfirm(Me, EncashQuestion, rep)
                StopLoop = (rep = GUI.GDeclaration.EButtonOutput.EBOutYes)
            End If

            ' A Yes or No answer adds the row. Any other answer empties the collection and stops
            ' the loop.
            If rep = GUI.GDeclaration.EButtonOutput.EBOutYes Or rep = GUI.GDeclaration.EButtonOutput.EBOutNo Then

                PayOrderCode.Value = TL.Columns(CPCODE).CellText(Bookmark)

                myPayOrd = New DallaBex.GPaymentOrder
                Success = myPayOrd.Find(PaymentTable, _
                GGC.CompanyCode, PayOrderCode)

                If Success = True Then
                    GGC.EncashPaymentOrderList.Add(myPayOrd, Nothing, Nothing, Nothing)
                End If

            Else
                GGC.EncashPaymentOrderList = New DallaBex.GCollectionGPaymentOrder
                Exit For
            End If
        Next Bookmark

        Me.Cursor = System.Windows.Forms.Cursors.Default

        ' When ValidateOrderCreditPaymentType returns False, everything collected is discarded and
        ' the error is shown instead of closing.
        If GGC.CConfig.ValidateOrderCreditPaymentType = False Then
            GGC.EncashPaymentOrderList = New DallaBex.GCollectionGPaymentOrder
            GUI.GErrorMessage.Display(GGC.Error, True, "", "", Nothing)
            Exit Sub
        End If

        ' Closes only when at least one order was collected, so the caller finds a non-empty list.
        If GGC.EncashPaymentOrderList.Count > 0 Then
            Me.Close()
        End If
    End Sub

    Private Sub cmdList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdList.Click
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' A fresh limit, so criteria from a previous search do not carry over. displayPayments
        ' loads it again when a limit code is set.
        myLimit = Nothing
        myLimit = New DallaBex.GLimit

        ' A new search sorts by date by default, or by order code when a code criterion is typed.
        ' DescOrder keeps its previous value.
        ColOrder = CPDATE

        If mskPayCode.Text <> "" Then ColOrder = CPCODE

        displayPayments(PaymentTable)

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub cmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
        Dim myClientCode As New GBasic.GBString
        Dim SuccessClient As Boolean = True
        Dim nWindowMode As DallaBex.GDeclaration.ECallMode
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor


        ' Saved because the client dialog can change the window mode. It is restored after the
        ' payment order dialog.
        nWindowMode = GGlobal.WindowMode

        ' A typed client code is looked up directly. Otherwise the client dialog lets the user
        ' find or create one, and GGC.Client is set to Nothing first so its value afterwards shows
        ' whether a client was chosen.
        If mskClientCode.Text <> "" Then
            GGC.Client = New DallaBex.GClient
            SuccessClient = GGC.FindClient(GGC.CompanyCode, New GBasic.GBString(mskClientCode.Text), GGC.Client)
        Else
            'Find or Create a client
            myClientCode.Value = ""
            GGC.Client = Nothing
            GGlobal.GWGCI.ShowClient(GGlobal.GWGCI.FuncDisplayStatus, GGC.CompanyCode, GGC.AllowUpd, GGC.AllowUpdLoyalty, _
            GGC.AllowBlock, GGC.AllowDelete, GGC.AllowClone, GGC.AllowCreate, myClientCode, DallaBex.GDeclaration.ECallMode.ECMWithoutCriteria, Nothing, _
            "", True, 0, Nothing)
            ' The payment order window saves in the list's mode, not in the customer list's.
            GGlobal.WindowMode = nWindowMode
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default

        'Call Payment Order
        If Not (GGC.Client Is Nothing) And SuccessClient = True Then
            Dim MyMdiPayforder As New mdiPaymentOrder
            MyMdiPayforder.Create = True
            MyMdiPayforder.PaymentTable = PaymentTable
            MyMdiPayforder.ShowDialog()
            MyMdiPayforder.Dispose()

        End If
        GGlobal.WindowMode = nWindowMode

        ' Refreshes after the dialog so a new order appears and the buttons follow the new row
        ' count.
        RefreshList()
        UpdateContext()

    End Sub

    Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
        Dim PayOrderCode As String

        ' Nothing happens when the grid shows no rows.
        If TL.VisibleRows > 0 Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            PayOrderCode = TL.Columns(CPCODE).Text
            OpenPayOrder(PayOrderCode)

            ' In sale mode the list is not refreshed after the dialog.
            If (GGlobal.WindowMode <> DallaBex.GDeclaration.ECallMode.ECMSale) Then
                RefreshList()
                UpdateContext()
            End If

            Me.Cursor = System.Windows.Forms.Cursors.Default

        End If

    End Sub


    ''' <summary>
    ''' Opens the order with the given code in the shown table in edit mode (Create = False),
    ''' modally, and disposes the dialog afterwards.
    ''' </summary>
    Private Sub OpenPayOrder(ByRef PayOrderCode As String)
        Dim MyMdiPayforder As New mdiPaymentOrder
        MyMdiPayforder.PayOrderCode.Value = PayOrderCode
        MyMdiPayforder.Create = False
        MyMdiPayforder.PaymentTable = PaymentTable
        MyMdiPayforder.ShowDialog()
        MyMdiPayforder.Dispose()
    End Sub

    ''' <summary>
    ''' Loads the form to display tickets and payments list
    ''' </summary>
    ''' <param name="eventSender">event sender</param>
    ''' <param name="eventArgs">event argument</param>
    ''' <remarks>
    ''' Hide error callback to prevent from client closing
    ''' </remarks>
    Private Sub cmdOrder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOrder.Click
        ' Opens the order list filtered by the typed client code and name. The window mode is
        ' switched while it is open, and cmdClose_Click restores it.
        Dim ClientCode As String = ""
        Dim ClietName As String = ""

        'Saves the window mode

        GGlobal.OldWindowMode = GGlobal.WindowMode

        'Modify window mode

        GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMOnlyOnePayOrd

        'FormOrderList Not Modal

        On Error GoTo Err_EndMDI
        ' Empty fields pass empty strings, so the order list opens without that filter.
        If mskClientCode.Text <> "" Then
            ClientCode = mskClientCode.Text
        End If

        If mskClientName.Text <> "" Then
            ClietName = mskClientName.Text
        End If

        GGlobal.ShowFormOrderListWithCode(ClientCode, ClietName)
        Exit Sub

' If opening the order list fails, the global objects are cleared and this form closes.
Err_EndMDI:
        GGlobal.GWGCI.ClearGlobalObjects()
        Me.Close()
    End Sub

    'Purpose : printing payment order list

    Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
        ' Lets the user pick a report type, then prints either the whole list or the detail of one
        ' selected order.
        Dim myPayOrdList As New GReportClient.GReportPaymentOrderList
        Dim S_ As GUI.GReportViewer.DestinationEnum
        Dim myFollowup As GBasic.GCollectionGMessage
        Dim PayOrderCode As GBasic.GBString
        Dim VTitle As String
        Dim Vk As String
        Dim Success As Boolean

        myFollowup = New GBasic.GCollectionGMessage
        PayOrderCode = New GBasic.GBString
        Vk = ""
        VTitle = ""
        Success = False
        ' The code comes from the selected bookmark at index 1. A blank code is replaced by
        ' Nothing, so the detail report receives no code.
        PayOrderCode.Value = Trim(TL.Columns(CPCODE).CellText(MyList.SelBookmarks(1)))
        If PayOrderCode.Value = "" Then PayOrderCode = Nothing
        ' The available print choices are loaded into myFollowup. After the choice dialog, VTitle
        ' is compared with the report-type codes.
        GGlobal.MMessage.GetList((ESydeLorDomain.EGWGCDprintPaymentOrderList), myFollowup)
        GU.ShowPrintList(myFollowup, S_, VTitle, True, "")
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Success = GRC.Init()
        ' The list report reuses MakeReq, so it follows the grid's current table, filters and
        ' sort. A VTitle matching neither type leaves Success False, and nothing is printed.
        Select Case VTitle
            Case CStr(GDeclaration.EReportType.LSTandFST)
                Success = myPayOrdList.Make(MakeReq(PaymentTable))
            Case CStr(GDeclaration.EReportType.FST)
                Success = myPayOrdList.MakeDetail(GGC.GetPaymentTableName(PaymentTable), PayOrderCode)
            Case Else
                Success = False
        End Select
        If Success = True Then
            myPayOrdList.Edit(VTitle, Vk, GGlobal.GWGCI.PayStatusLabel(PaymentTable), PayOrderCode, S_)
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    'Initialization : when the form is activaed
    'Actions : jobList refreshing, buttons handling and field focus setting

    Private Sub frmPaymentOrderList_Activated(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' Each time the form is activated, including on return from its modal dialogs, it
        ' refreshes the list and the buttons. It then applies any filters a caller has left in the
        ' public fields.
        Dim toRefresh As Boolean
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.Refresh()
        RefreshList()
        UpdateContext()
        cmdOpen.Focus()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        toRefresh = False
        ' Clears the client filters once when a caller asked for it, before
        ' ShowOrderCode/ShowOrderName are applied.
        If FilterToApply Then
            mskClientCode.Text = ""
            mskClientName.Text = ""
            FilterToApply = False
        End If
        If ShowOrderCode <> "" Then
            mskClientCode.Text = ShowOrderCode
            toRefresh = True
        End If
        If ShowOrderName <> "" Then
            mskClientName.Text = ShowOrderName
            toRefresh = True
        End If
        ' RefreshFind reruns the search only if a caller supplied a client code or name.
        If toRefresh = True Then
            Me.RefreshFind()
        End If
    End Sub

    Private Sub frmPaymentOrderList_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        ' Ctrl+A selects every row, but only when the grid shows rows. The buttons are then
        ' updated for the multiple selection.
        If eventArgs.Modifiers = System.Windows.Forms.Keys.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.A And TL.VisibleRows > 0 Then
            MyList.SelectAllRows()
            UpdateContext()
        End If

    End Sub

    'Initialization : when the form is loaded
    'Actions : Environment, combos, masks, screen center, message
    Private Sub frmPaymentOrderList_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' The order matters here. The company is loaded before the combos and the grid, which read
        ' it. optCurrent is checked before InitGrid, while bFormLoaded is still False, so its
        ' handler does not query. InitGrid runs before LoadMessage, which sets the column captions
        ' through TL.
        MyForm.Frm = Me
        MyForm.CenterScreen()
        'Sets the back color of the frame
        fraSel.BackColor = System.Drawing.SystemColors.Control

        'Sets current values

        Comp = New GData.GCompany
        GD.FindCompany(GGC.CompanyCode, Comp)

        ' The date criterion starts at its empty value.
        mskPayDate.Text = GU.NODATE

        'Load combos

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        criteriaLoadCombo()

        'Set mask properties
        mskAmount.ViewFormat = PayCurrency.GetFormatCurr(True)

        'Controls disposition
        BackColorControl()


        optCurrent.Checked = True

        ' Initial client filter from the public ClientCode a caller may have set.
        mskClientCode.Text = ClientCode.Value

        'Initialize the grid
        InitGrid()

        'Load messages
        LoadMessage()
        ' From here on the option handlers also update the buttons, and optCurrent also queries.
        bFormLoaded = True

        AdvancedCriteria = False
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub
    ''' <summary>
    ''' Gives every criteria input the same background colour.
    ''' </summary>
    Private Sub BackColorControl()
        GEcboPayCrit.BackColor = System.Drawing.ColorTranslator.FromOle(&HFF9FFF)
        GcboPayType.BackColor = System.Drawing.ColorTranslator.FromOle(&HFF9FFF)
        GcboCurrency.BackColor = System.Drawing.ColorTranslator.FromOle(&HFF9FFF)

        mskPayDate.BackColor = System.Drawing.ColorTranslator.FromOle(&HFF9FFF)
        mskPayCode.BackColor = System.Drawing.ColorTranslator.FromOle(&HFF9FFF)
        mskRef.BackColor = System.Drawing.ColorTranslator.FromOle(&HFF9FFF)
        mskAmount.BackColor = System.Drawing.ColorTranslator.FromOle(&HFF9FFF)
        mskClientCode.BackColor = System.Drawing.ColorTranslator.FromOle(&HFF9FFF)
        mskClientName.BackColor = System.Drawing.ColorTranslator.FromOle(&HFF9FFF)

    End Sub

    'Purpose : initialization of the grid
    'Inputs  : None
    'Outputs : None
    'Called by : Form_Load

    Private Sub InitGrid()
        ' Binds the wrapper to the designer grid and keeps TL as a direct reference for column
        ' access.
        MyList.List = TDBGrid1
        TL = MyList.List


        MyList.MultipleSelect = True
        ' The first request always targets the current table.
        MyList.Req = GGC.MakeQueryUnicode(MakeReq(DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTCurrent))
        MyList.FontSize = 8
        MyList.Init(GGC.DSN)


        ' Column indices must follow the C* constants, and each DataField must match an alias from
        ' MakeReq.
        MyList.MapColumn(CPDATE).DataField = "PaymentDate"
        MyList.MapColumn(CPDATE).Width = 1600
        MyList.MapColumn(CPDATE).Alignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center
        ' With this NumberFormat value the grid raises FormatText for the column, which
        ' TDBGrid1_FormatText handles.
        MyList.MapColumn(CPDATE).NumberFormat = "FormatText Event"

        MyList.MapColumn(CPCODE).DataField = "PCode"
        MyList.MapColumn(CPCODE).Width = 1700
        MyList.MapColumn(CPCODE).Alignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center


        MyList.MapColumn(CCURR).DataField = "CUCode"
        MyList.MapColumn(CCURR).Width = 700
        MyList.MapColumn(CCURR).NumberFormat = "FormatText Event"

        MyList.MapColumn(CCURCOMP).DataField = "CurrComp"
        ' Without IsOtherConfigSuppliers the company columns are shrunk to width 1 instead of
        ' removed, so every column index stays unchanged.
        If Comp.IsOtherConfigSuppliers Then
            MyList.MapColumn(CCURCOMP).Width = 800
        Else
            MyList.MapColumn(CCURCOMP).Width = 1
        End If
        MyList.MapColumn(CCURCOMP).Alignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center


        MyList.MapColumn(CPAYM).DataField = "PTCode"
        MyList.MapColumn(CPAYM).Width = 700

        MyList.MapColumn(CPCOMP).DataField = "PCompCode"
        If Comp.IsOtherConfigSuppliers Then
            MyList.MapColumn(CPCOMP).Width = 800
        Else
            MyList.MapColumn(CPCOMP).Width = 1
        End If
        MyList.MapColumn(CPCOMP).Alignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center

        MyList.MapColumn(CREF).DataField = "ExternalRef"
        MyList.MapColumn(CREF).Width = 950
        MyList.MapColumn(CREF).Alignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Near

        MyList.MapColumn(CCCode).DataField = "CCode"
        MyList.MapColumn(CCCode).Width = 1000
        MyList.MapColumn(CCCode).Alignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center

        MyList.MapColumn(CCNAME).DataField = "Name"
        MyList.MapColumn(CCNAME).Width = 2000

        MyList.MapColumn(CAMO).DataField = "Amount"
        MyList.MapColumn(CAMO).Width = 1000
        MyList.MapColumn(CAMO).Alignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Near
        MyList.MapColumn(CAMO).NumberFormat = "FormatText Event"

    End Sub

    ''' <summary>
    ''' Reloads the grid, shows the row count and turnover in the status bar and restores the
    ''' current row saved when the form last closed.
    ''' </summary>
    Private Sub RefreshList()
        ' Errors from the reload, the count and the status bar are ignored.
        On Error Resume Next
        MyList.Refresh()

        ' A RowCount of -1 is replaced by CountReq, which counts with the same WHERE clause.
        If MyList.RowCount = -1 Then
            MyList.RowCount = CountReq()
        End If

        ' Shown as count, status word and table name, for example "12 " & StatusMessage & " " &
        ' TableMessage.
        GGlobal.GWGCI.DisplayStatusBar(CStr(MyList.RowCount) & " " & StatusMessage & " " & TableMessage)
        On Error GoTo 0

        ' Turnover is computed from the same WHERE clause as the grid, so it follows the same
        ' filters.
        lblTurnoverValue.Text = GGlobal.GWGCI.UpdateTurnover(GDeclaration.EWorkTable.EWTPayment, PaymentTable, WhereClause(), False)

        ' The saved position comes from SaveCurRows in the Closing handler. When nothing is saved
        ' the grid goes to the first row, and a failed move falls back to MovePrevious.
        If MyList.RowCount > 0 Then
            If GGlobal.GWGCI.GetCurRows(ESydeLorDomain.EGWGCDfrmPaymentOrderList) = "" Then
                TL.MoveFirst()
            Else
                On Error GoTo Err_notactivrow
                TL.MoveRelative(0, GGlobal.GWGCI.GetCurRows(ESydeLorDomain.EGWGCDfrmPaymentOrderList))
            End If
        End If
        Exit Sub
Err_notactivrow:
        TL.MovePrevious()
    End Sub

    ''' <summary>
    ''' Public way to rerun the search exactly as the List button does.
    ''' </summary>
    Public Sub RefreshFind()
        Me.cmdList_Click(Me.cmdList, New System.EventArgs())

    End Sub

    ''' <summary>
    ''' Counts the rows matching the grid's query. It uses the same FROM and WHERE as MakeReq and
    ''' returns 0 when the query fails.
    ''' </summary>
    Private Function CountReq() As Integer
        Dim PayOrd As New DallaBex.GPaymentOrder
        Dim R_ As GBasic.GMDBResultSet
        Dim Req As String
        Req = " SELECT COUNT(*) AS Nbr "
        Req = Req & " FROM " & PayOrd.GetTableName(PaymentTable)
        Req = Req & " AS P,Client AS C"
        Req = Req & WhereClause()

        R_ = Nothing

        If GGC.ExecuteQueryWithResult(Req, R_, NbrPayOrder) Then
            CountReq = CInt(R_.rdoColumns("Nbr").Value)
        Else
            CountReq = 0
        End If

        ' The result set is closed whether or not the count succeeded, as long as one was
        ' returned.
        If Not R_ Is Nothing Then
            R_.Close()
        End If
    End Function

    ''' <summary>
    ''' Points the limit selector at the company's limits of GGlobal.CriteriaType, each shown as its
    ''' code followed by its label.
    ''' </summary>
    Private Sub loadGSelLimit()
        Dim WReq As String

        WReq = "SELECT LTRIM(RTRIM(Code)) AS SCode,"
        WReq = WReq & "LTRIM(RTRIM(Code)) + ' ' +LTRIM(RTRIM(Label)) AS SLabel"
        WReq = WReq & " FROM Limit"
        WReq = WReq & " WHERE CompanyCode" & GGC.CompanyCode.VBtoSQLEgal
        WReq = WReq & " AND CriteriaTypeCode=" & CStr(GGlobal.CriteriaType)

        GSelLimit.DSN = GGC.DSN
        GSelLimit.SQL = GGC.MakeQueryUnicode(WReq)
        GSelLimit.CodeField = "SCode"
        GSelLimit.LabelField = "SLabel"
    End Sub

    ''' <summary>
    ''' Sets each button's Enabled state and caption from the shown table, the row count, the
    ''' selection size, the update right and the cashier's rights, and moves focus to New or Open.
    ''' </summary>
    Private Sub UpdateContext()

        ' Open, and Print with it, need at least one row, fewer than two selected rows and the
        ' update right.
        cmdOpen.Enabled = TL.VisibleRows > 0 And MyList.SelBookmarks.Count < 2 And _
        GGlobal.GWGCI.AllowUpd

        cmdPrint.Enabled = cmdOpen.Enabled

        ' Focus moves to New when the list is empty and to Open when it has rows. Errors from
        ' Focus are ignored.
        If TL.VisibleRows = 0 And GGlobal.GWGCI.AllowUpd Then
            On Error Resume Next
            cmdNew.Focus()
            On Error GoTo 0
        End If
        If TL.VisibleRows > 0 Then
            On Error Resume Next
            cmdOpen.Focus()
            On Error GoTo 0
        End If

        ' New becomes the default button whenever Open is disabled.
        VB6.SetDefault(cmdNew, Not cmdOpen.Enabled)

        ' On the current table, encash is allowed only in sale mode. On the encash table, the
        ' delete button becomes Cancel, also only in sale mode. On the cancel and archive tables
        ' only delete is available. The transfer tables leave the buttons as they are.
        Select Case PaymentTable
            Case DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTCurrent
                cmdEncash.Enabled = (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMSale And TL.VisibleRows > 0 And GGlobal.GWGCI.AllowUpd) And (GGlobal.GWGCI.SCashier.Allow("SCRMOMEncashPayment"))

                cmdDelete.Enabled = TL.VisibleRows > 0 And GGlobal.GWGCI.AllowUpd And GGlobal.GWGCI.SCashier.Allow("SCRMOMDeletePayment")

                cmdNew.Enabled = GGlobal.GWGCI.SCashier.Allow("SCRMOMCreateUpdatePayment")

                cmdOrder.Enabled = GGlobal.GWGCI.AllowUpd And GGlobal.GWGCI.SCashier.Allow("SCRMOMCreateUpdateTicket")

                cmdDelete.Text = GGlobal.MMessage.FindMessage(5, ELabel.EcmdDelete)

            Case DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTEncash
                cmdEncash.Enabled = False

                cmdDelete.Enabled = (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMSale And TL.VisibleRows > 0 And GGlobal.GWGCI.AllowUpd) And GGlobal.GWGCI.SCashier.Allow("SCRMOMDeletePayment")

                cmdNew.Enabled = False

                cmdOrder.Enabled = (GGlobal.WindowMode <> DallaBex.GDeclaration.ECallMode.ECMWithoutCriteria And GGlobal.GWGCI.AllowUpd And GGlobal.GWGCI.SCashier.Allow("SCRMOMCreateUpdateTicket"))

                cmdDelete.Text = GGlobal.MMessage.FindMessage(5, ELabel.EcmdCancel)

            Case DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTCancel
                cmdEncash.Enabled = False

                cmdDelete.Enabled = TL.VisibleRows > 0 And GGlobal.GWGCI.AllowUpd And GGlobal.GWGCI.SCashier.Allow("SCRMOMDeletePayment")

                cmdNew.Enabled = False

                cmdOrder.Enabled = False

                cmdDelete.Text = GGlobal.MMessage.FindMessage(5, ELabel.EcmdDelete)

            Case DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTArchive
                cmdEncash.Enabled = False

                cmdDelete.Enabled = TL.VisibleRows > 0 And GGlobal.GWGCI.AllowUpd And GGlobal.GWGCI.SCashier.Allow("SCRMOMDeletePayment")

                cmdNew.Enabled = False

                cmdOrder.Enabled = False

                cmdDelete.Text = GGlobal.MMessage.FindMessage(5, ELabel.EcmdDelete)

            Case DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTTransferRefund
            Case DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTTransferTicket
        End Select

    End Sub

    ''' <summary>
    ''' Saves the row count and the current bookmark so RefreshList can restore the position next
    ''' time.
    ''' </summary>
    Private Sub frmPaymentOrderList_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        GGlobal.GWGCI.SaveCurRows(ESydeLorDomain.EGWGCDfrmPaymentOrderList, (MyList.RowCount), CStr(TL.Bookmark))
    End Sub

    ''' <summary>
    ''' Closes the combo connections and clears the status bar, ignoring any error.
    ''' </summary>
    Private Sub frmPaymentOrderList_Closed(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        On Error Resume Next
        GEcboPayCrit.GConnectClose()
        ' The two item-list combos are disposed only when the form reports itself disposed.
        If Me Is Nothing OrElse Me.IsDisposed Then
            GcboPayType.Dispose()
            GcboCurrency.Dispose()
        End If
        GSelLimit.GConnectClose()
        GGlobal.GWGCI.DisplayStatusBar("")
        On Error GoTo 0
    End Sub

    'Purpose : loading combos if it is necessary
    'Inputs  : None
    'Outputs : None
    'Called by : Form_Load

    Private Sub criteriaLoadCombo()
        Dim WReq As String

        ' The comparison combo for the date criterion, filled from a domain list and defaulting to
        ' ECLEgal.
        GEcboPayCrit.Language = GB.Language
        GEcboPayCrit.DatabaseName = GGlobal.GWGCI.MDataBaseName
        GEcboPayCrit.Domain = CStr(ESydeLorDomain.EGWGCDCriteriaList)
        GEcboPayCrit.BoundText = CStr(ECritereList.ECLEgal)

        ' Payment types other than OrderEndPaymentType, limited to the companies of the
        ' configuration.
        WReq = " SELECT Code,Label,CompanyCode"
        WReq = WReq & " FROM PaymentType "
        WReq = WReq & " WHERE Code " & GGC.CConfig.OrderEndPaymentType.VBtoSQLDiff
        WReq = WReq & " AND CompanyCode" & Comp.ConfigCodeToSQLEgal(True)
        WReq = WReq & " ORDER BY Code,CompanyCode"

        ' Items carry the code plus the company as a suffix. GetSelectedCode and GetSelectedSuffix
        ' later read these two values back.
        GcboPayType.SetItemList(GData.GGData.MakeItemList(True, Comp.IsOtherConfigSuppliers, WReq, "Code", "CompanyCode", "Label"))

        WReq = " SELECT Code,Label, CompanyCode"
        WReq = WReq & " FROM TCurrency WHERE CompanyCode" & Comp.ConfigCodeToSQLEgal(True)
        WReq = WReq & " ORDER BY Code, CompanyCode"

        GcboCurrency.SetItemList(GData.GGData.MakeItemList(True, Comp.IsOtherConfigSuppliers, WReq, "Code", "CompanyCode", "Label"))

    End Sub

    ''' <summary>
    ''' When a currency is chosen, the amount criterion is reformatted with that currency's format
    ''' and converted into Amount.
    ''' </summary>
    Private Sub GcboCurrency_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcboCurrency.Change
        Dim CurCode As New GBasic.GBString
        Dim CurCompany As New GBasic.GBString
        Dim TransAmount As Double
        Dim DestAmount As Double

        If GcboCurrency.SelectedIndex <> -1 Then

            CurCode.Value = GcboCurrency.GetSelectedCode()
            CurCompany.Value = GcboCurrency.GetSelectedSuffix()

            ' An empty amount leaves TransAmount at 0, which skips the reformatting below.
            If mskAmount.Text <> "" Then
                TransAmount = CDbl(mskAmount.Text)
            End If

            If GD.FindCurrency(CurCompany, CurCode, PayCurrency) Then

                PayCurrency.Convert(TransAmount, GD.MainCurrency, DestAmount)
                Amount.Value = DestAmount

                If TransAmount <> 0 Then
                    mskAmount.ViewFormat = PayCurrency.GetFormatCurr(True)
                    mskAmount.Text = CStr(TransAmount)
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' While a criterion has focus, List is the default button, so Enter runs the search. The other
    ''' criteria controls do the same.
    ''' </summary>
    Private Sub GcboCurrency_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcboCurrency.Enter
        VB6.SetDefault(cmdList, True)
    End Sub


    Private Sub GcboCurrency_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcboCurrency.Leave
        ' Focus moves on to List only when the field holds a value. Errors from Focus are ignored.
        ' The other criteria controls do the same on Leave.
        On Error Resume Next
        If GcboCurrency.Text <> "" Then cmdList.Focus()
    End Sub

    ''' <summary>
    ''' The chosen payment type dictates the currency. A principal-currency type selects the main
    ''' currency and locks the combo. A type with a default currency selects that one and locks the
    ''' combo. Any other type selects the main currency but leaves it editable.
    ''' </summary>
    Private Sub GcboPayType_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcboPayType.Change
        Dim MyCode As New GBasic.GBString
        Dim MyComp As New GBasic.GBString
        Dim myPayType As New GData.GPaymentType

        If GcboPayType.SelectedIndex <> -1 Then
            MyCode.Value = GcboPayType.GetSelectedCode()
            MyComp.Value = GcboPayType.GetSelectedSuffix()
            If GD.FindPaymentType(MyComp, MyCode, myPayType) Then
                If myPayType.PrincipalCurrency.Value = True Then
                    GcboCurrency.SelectItemByCodeAndSuffix(GD.MainCurrency.Code.Value, GD.MainCurrency.CompanyCode.Value)
                    GcboCurrency.GEnabled = False
                ElseIf myPayType.DefaultCurrency.Value <> "" Then
                    GcboCurrency.SelectItemByCodeAndSuffix(myPayType.DefaultCurrency.Value, myPayType.DefaultCurrency_CompanyCode.Value)
                    GcboCurrency.GEnabled = False
                Else
                    GcboCurrency.SelectItemByCodeAndSuffix(GD.MainCurrency.Code.Value, GD.MainCurrency.CompanyCode.Value)
                    GcboCurrency.GEnabled = True
                End If
            End If
        End If
    End Sub

    Private Sub GcboPayType_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcboPayType.Enter
        VB6.SetDefault(cmdList, True)
    End Sub


    Private Sub GcboPayType_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcboPayType.Leave
        On Error Resume Next
        If GcboPayType.Text <> "" Then cmdList.Focus()
    End Sub

    Private Sub GEcboPayCrit_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles GEcboPayCrit.Enter
        VB6.SetDefault(cmdList, True)
    End Sub

    Private Sub GEcboPayCrit_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles GEcboPayCrit.Leave
        On Error Resume Next
        If GEcboPayCrit.BoundText <> "" Then cmdList.Focus()
    End Sub

    ''' <summary>
    ''' Opens the limit list for selection. codeLCrit is passed in and its value is read after the
    ''' dialog closes.
    ''' </summary>
    Private Sub GSelLimit_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelLimit.ButtonClick
        Dim codeLCrit As New GBasic.GBString

        frmLimitList.CodeSelected = codeLCrit
        frmLimitList.GSelect = True

        GGlobal.GWGCI.ShowLimitList(GGC.CompanyCode, GGlobal.GWGCI.AllowUpd, DallaBex.GDeclaration.ERefCriteriaType.ERCTPaymentOrder)

        ' Reloads the selector so limits created in the dialog appear.
        loadGSelLimit()

        ' The code is taken only when one was chosen, so an empty result keeps the previous limit.
        If codeLCrit.Value <> "" Then GSelLimit.Code = Trim(codeLCrit.Value)

    End Sub

    ''' <summary>
    ''' A chosen limit disables the simple criteria, since WhereClause ignores them whenever the
    ''' limit is found.
    ''' </summary>
    Private Sub GSelLimit_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelLimit.Change
        If GSelLimit.Code <> "" Then
            fraSel.Enabled = False
        Else
            fraSel.Enabled = True
        End If
        AllBlockCriteria(fraSel.Enabled)

    End Sub

    ''' <summary>
    ''' Opens the selected limit for viewing. This local myLimit hides the form's field, so viewing
    ''' does not change the limit used for the list.
    ''' </summary>
    Private Sub GSelLimit_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelLimit.DblClick
        Dim myLimit As New DallaBex.GLimit
        Dim Found As Boolean

        If GSelLimit.Code <> "" Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            myLimit.Code.Value = GSelLimit.Code

            Found = myLimit.Find(GGC.CompanyCode, myLimit.Code, DallaBex.GDeclaration.ERefCriteriaType.ERCTPaymentOrder)
            If Found Then
                GGlobal.GWGCI.ShowLimit(myLimit)
            End If

            Me.Cursor = System.Windows.Forms.Cursors.Default
            If Not Found Then
                GUI.GErrorMessage.Display(GGC.Error, True, "", "", Nothing)
            End If
        End If
    End Sub


    Private Sub GSelLimit_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles GSelLimit.Enter
        VB6.SetDefault(cmdList, True)
    End Sub

    Private Sub GSelLimit_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles GSelLimit.Leave
        On Error Resume Next
        If GSelLimit.Code <> "" Then cmdList.Focus()
    End Sub
    Private Sub mskAmount_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskAmount.Enter
        VB6.SetDefault(cmdList, True)
    End Sub
    Private Sub mskAmount_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskAmount.Leave
        On Error Resume Next
        If mskAmount.Text <> "" Then cmdList.Focus()
    End Sub

    Private Sub mskClientCode_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskClientCode.Enter
        VB6.SetDefault(cmdList, True)
    End Sub


    Private Sub mskClientCode_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskClientCode.Leave
        On Error Resume Next
        If mskClientCode.Text <> "" Then cmdList.Focus()
    End Sub
    Private Sub mskClientName_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskClientName.Enter
        VB6.SetDefault(cmdList, True)
    End Sub
    Private Sub mskClientName_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskClientName.Leave
        On Error Resume Next
        If mskClientName.Text <> "" Then cmdList.Focus()
    End Sub
    Private Sub mskPayCode_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskPayCode.Enter
        VB6.SetDefault(cmdList, True)
    End Sub

    Private Sub mskPayCode_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskPayCode.Leave
        On Error Resume Next
        If mskPayCode.Text <> "" Then cmdList.Focus()
    End Sub

    ''' <summary>
    ''' List stays enabled only while the date text is a valid date or the NODATE value.
    ''' IsFieldValid also receives lblPayment.
    ''' </summary>
    Private Sub mskPayDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskPayDate.Change
        cmdList.Enabled = GU.IsFieldValid(GU.IsDateFieldValid((mskPayDate.Text)) _
                            Or mskPayDate.Text = GU.NODATE, lblPayment)
    End Sub


    Private Sub mskPayDate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskPayDate.Enter
        VB6.SetDefault(cmdList, True)
    End Sub

    Private Sub mskRef_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskRef.Enter
        VB6.SetDefault(cmdList, True)
    End Sub

    Private Sub mskRef_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskRef.Leave
        On Error Resume Next
        If mskRef.Text <> "" Then cmdList.Focus()
    End Sub

    ''' <summary>
    ''' The Archive, Cancel and Encash handlers switch the table, title, status text and highlight,
    ''' then reload the list. Buttons are updated only after Load has finished.
    ''' </summary>
    Private Sub optArchive_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optArchive.CheckedChanged

        If eventSender.Checked Then

            Me.Text = GGlobal.MMessage.FindMessage(5, ELabel.EArchiveTitle)
            TableMessage = GGlobal.MMessage.FindMessage(5, ELabel.EArchiveMess)

            PaymentTable = DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTArchive

            ChangeColor()

            displayPayments(PaymentTable)

            If bFormLoaded Then UpdateContext()

        End If
    End Sub

    Private Sub optCancel_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optCancel.CheckedChanged

        If eventSender.Checked Then

            Me.Text = GGlobal.MMessage.FindMessage(5, ELabel.ECancelTitle)
            TableMessage = GGlobal.MMessage.FindMessage(5, ELabel.ECancelMess)

            PaymentTable = DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTCancel

            ChangeColor()

            displayPayments(PaymentTable)

            If bFormLoaded Then UpdateContext()

        End If
    End Sub

    ''' <summary>
    ''' Before Load finishes this handler does not query, because Load checks it before InitGrid has
    ''' bound TL.
    ''' </summary>
    Private Sub optCurrent_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optCurrent.CheckedChanged

        If eventSender.Checked Then

            Me.Text = GGlobal.MMessage.FindMessage(5, ELabel.ECurrentTitle)
            TableMessage = GGlobal.MMessage.FindMessage(5, ELabel.ECurrentMess)

            PaymentTable = DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTCurrent

            ChangeColor()

            If bFormLoaded Then
                displayPayments(PaymentTable)
                UpdateContext()
            End If

        End If
    End Sub

    Private Sub optEncash_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optEncash.CheckedChanged

        If eventSender.Checked Then

            Me.Text = GGlobal.MMessage.FindMessage(5, ELabel.EEncashTitle)
            TableMessage = GGlobal.MMessage.FindMessage(5, ELabel.EEncashMess)

            PaymentTable = DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTEncash

            ChangeColor()

            displayPayments(PaymentTable)

            If bFormLoaded Then UpdateContext()

        End If
    End Sub


    ''' <summary>
    ''' Double-click opens the row only under the same conditions as the Open button.
    ''' </summary>
    Private Sub TDBGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TDBGrid1.DoubleClick
        If cmdOpen.Enabled = True Then cmdOpen_Click(cmdOpen, New System.EventArgs())
    End Sub

    'Purpose : format for the date field
    'Inputs : Value ==> Field value
    'Outputs : Value ==> the field is erased when it is equals to NODATE
    'Called by : MyList.Init
    Private Sub TDBGrid1_FormatText(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles TDBGrid1.FormatText
        ' Column 2 shows the currency label instead of its code. The label is found with the
        ' company taken from column 3, and the code stays shown when no currency is found.
        Dim CodeDevProd As New GBasic.GBString
        Dim CodeCompDevProd As New GBasic.GBString
        Dim ProdCurrency As New GData.GCurrency

        Dim Row As Object

        Dim Value As String = eventArgs.Value

        'Currency Code is displaying into the grid with its label

        If eventArgs.ColIndex = 2 Then
            Row = eventArgs.Row
            CodeDevProd.Value = Value
            CodeCompDevProd.Value = CStr(TDBGrid1.Columns(3).Value)

            If GD.FindCurrency(CodeCompDevProd, CodeDevProd, ProdCurrency) Then
                Value = ProdCurrency.Label.Value
            End If
        End If

        ' The date column is shown as dd/mm/yyyy, and dates that GBDate reports as null are shown
        ' blank.
        If eventArgs.ColIndex = 0 Then

            Value = VB6.Format(Value, "dd/mm/yyyy")

            If (New GBasic.GBDate With {.Value = CDate(Value)}).DateIsNull Then
                Value = String.Empty
            End If

        End If


        ' Amounts are formatted with the main currency's format, whatever the order's currency.
        If eventArgs.ColIndex = 9 Then

            Value = GD.MainCurrency.FormatCurrency((Value), True)

        End If

        eventArgs.Value = Value

    End Sub

    'Purpose : when a column header is clicked grid must be sorted
    'Inputs  : ColIndex ==> index of the clicked column
    'Outputs : None
    'Called by : Each time a column is clicked
    Private Sub TDBGrid1_HeadClick(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
        ' Sorting is refused while the date text is invalid, because WhereClause converts it with
        ' CDate.
        If Trim(mskPayDate.Text) <> "" And mskPayDate.Text <> GU.NODATE And Not IsDate(Trim(mskPayDate.Text)) Then Exit Sub
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' Clicking the same header toggles the direction, and clicking a new header starts
        ' ascending. For example, Amount then Amount again gives ASC, then DESC.
        If eventArgs.ColIndex = ColOrder Then
            DescOrder = Not DescOrder
        Else
            DescOrder = False
        End If

        ColOrder = eventArgs.ColIndex

        displayPayments(PaymentTable)
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    'Purpose : detects if new grid line is selected or not, context update and
    '          show balance functionnality
    'Inputs  : None
    'Outputs : New line is selected and information is shown in the details boxes
    'Called by : LastRow change (When new line is selected)
    Private Sub TDBGrid1_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange

        ' Buttons follow the row change only when a previous row exists and the list was built
        ' with criteria.
        If eventArgs.LastRow >= 0 And Not EmptyCriteria Then UpdateContext()

    End Sub

    ''' <summary>
    ''' Joins orders to clients on company and client code, restricts both to the current company,
    ''' adds the date filter and then the limit or simple criteria. MakeReq, CountReq and
    ''' RefreshList each call it, and every call can clear EmptyCriteria again.
    ''' </summary>
    Private Function WhereClause() As String
        Dim DateWork As New GBasic.GBDate

        WhereClause = ""

        WhereClause = WhereClause & " WHERE P.CompanyCode=C.CompanyCode "
        WhereClause = WhereClause & " AND P.Client_Code=C.Code"
        WhereClause = WhereClause & " AND P.CompanyCode" & GGC.CompanyCode.VBtoSQLEgal

        ' The date filter applies in both simple and advanced mode, and its comparison comes from
        ' GEcboPayCrit. Like any other criterion it clears EmptyCriteria, so a date alone lists.
        If Trim(mskPayDate.Text) <> "" And mskPayDate.Text <> GU.NODATE Then
            EmptyCriteria = False
            ' The comparison text comes from CriteriaChoiced for the code selected in
            ' GEcboPayCrit, and the date is written in the form DateVBtoSQL gives for the database
            ' type.
            DateWork.Value = CDate(Trim(mskPayDate.Text))
            WhereClause = WhereClause & " AND P.PaymentDate "
            WhereClause = WhereClause & GGlobal.GWGCI.CriteriaChoiced(CShort(GEcboPayCrit.BoundText)) & DateWork.DateVBtoSQL(GGC.BaseType)
        End If

        If AdvancedCriteria Then
            WhereClause = WhereClause & SelectAdvancedCriteria()
        Else
            WhereClause = WhereClause & SelectCriteria()
        End If

        Return WhereClause

    End Function

    'Create the selection criteria
    Private Function SelectCriteria() As String


        ' Adds one AND fragment for each filled criterion and clears EmptyCriteria for each one.
        Dim CritField As New GBasic.GBString
        Dim myAmount As New GBasic.GBInteger
        Dim tDouble As New GBasic.GBDouble

        SelectCriteria = ""

        ' When every criterion is empty, "*" is used as a client-code pattern, so an all-empty
        ' search still adds a condition and lists every order instead of nothing.
        If EmptyAll() Then CritField.Value = "*"


        ' A selected item matches exactly on both code and company suffix. Text typed without a
        ' selection becomes a pattern through TranslateLikeCriteria and CreateSQLLimitation.
        If GcboPayType.SelectedIndex <> -1 Then
            EmptyCriteria = False
            CritField.Value = GcboPayType.GetSelectedCode()
            SelectCriteria = SelectCriteria & " AND P.PaymentTypeCode" & CritField.VBtoSQLEgal
            CritField.Value = GcboPayType.GetSelectedSuffix()
            SelectCriteria = SelectCriteria & " AND P.Payment_CompanyCode" & CritField.VBtoSQLEgal
        ElseIf GcboPayType.Text <> "" Then
            EmptyCriteria = False
            CritField.Value = GcboPayType.Text
            CritField.Value = CritField.TranslateLikeCriteria(False)
            SelectCriteria = SelectCriteria & " AND " _
                & GB.CreateSQLLimitation(True, "P.PaymentTypeCode", CritField.Value, False)
        End If
        If GcboCurrency.SelectedIndex <> -1 Then
            EmptyCriteria = False
            CritField.Value = GcboCurrency.GetSelectedCode()
            SelectCriteria = SelectCriteria & " AND P.CurrencyCode" & CritField.VBtoSQLEgal
            CritField.Value = GcboCurrency.GetSelectedSuffix()
            SelectCriteria = SelectCriteria & " AND P.Currency_CompanyCode" & CritField.VBtoSQLEgal
        ElseIf GcboCurrency.Text <> "" Then
            EmptyCriteria = False
            CritField.Value = GcboCurrency.Text
            CritField.Value = CritField.TranslateLikeCriteria(False)
            SelectCriteria = SelectCriteria & " AND " _
                & GB.CreateSQLLimitation(True, "P.CurrencyCode", CritField.Value, False)
        End If

        ' Runs either for a typed client code or for the "*" set above. In the "*" case the
        ' pattern is kept instead of the empty field text.
        If mskClientCode.Text <> "" Or CritField.Value = "*" Then
            EmptyCriteria = False
            If CritField.Value <> "*" Then CritField.Value = mskClientCode.Text

            CritField.Value = CritField.TranslateLikeCriteria(False)
            SelectCriteria = SelectCriteria & " AND " _
                & GB.CreateSQLLimitation(True, "P.Client_Code", CritField.Value, False)
        End If

        If mskClientName.Text <> "" Then
            EmptyCriteria = False
            CritField.Value = mskClientName.Text
            CritField.Value = CritField.TranslateLikeCriteria(False)
            SelectCriteria = SelectCriteria & " AND " _
                & GB.CreateSQLLimitation(True, "C.Name", CritField.Value, False)
        End If


        ' The amount is an exact equality on P.CurrencyAmount. The text is converted with CDbl.
        If mskAmount.Text <> "" Then
            EmptyCriteria = False
            tDouble.Value = CDbl(mskAmount.Text)
            SelectCriteria = SelectCriteria & " AND P.CurrencyAmount=" _
                & tDouble.VBtoSQL
        End If

        If mskPayCode.Text <> "" Then
            EmptyCriteria = False
            CritField.Value = mskPayCode.Text
            CritField.Value = CritField.TranslateLikeCriteria(False)
            SelectCriteria = SelectCriteria & " AND " _
                & GB.CreateSQLLimitation(True, "P.Code", CritField.Value, False)
        End If

        If mskRef.Text <> "" Then
            EmptyCriteria = False
            CritField.Value = mskRef.Text
            CritField.Value = CritField.TranslateLikeCriteria(False)
            SelectCriteria = SelectCriteria & " AND " _
                & GB.CreateSQLLimitation(True, "P.ExternalRef", CritField.Value, False)
        End If

        Return SelectCriteria

    End Function

    ''' <summary>
    ''' Clears EmptyCriteria unconditionally, so a found limit always produces a query. It then
    ''' concatenates the limit's fragments for each supported field: text fields, date and amount
    ''' ranges written for the database type, two fields whose limit can also test for null, and a
    ''' summon condition on the shown table.
    ''' </summary>
    Private Function SelectAdvancedCriteria(Optional ByRef NotExists As Boolean = False) As String
        Dim myPayOrder As New DallaBex.GPaymentOrder
        Dim sql As String

        EmptyCriteria = False

        myLimit.GetAllCriteria()

        sql = myLimit.MakeQueryLimit(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAPayOrderCode, "P.Code" _
                ) & myLimit.MakeQueryLimitNumeric(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAPayOrderRecord, _
                    "P.InsertDate", GGC.BaseType) _
                    & myLimit.MakeQueryLimitNumeric(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAPayOrderDate, _
                    "P.PaymentDate", GGC.BaseType) _
                    & myLimit.MakeQueryLimit(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAPayOrderPaymentType, _
                     "P.PaymentTypeCode") _
                    & myLimit.MakeQueryLimit(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAPayOrderCurrency, _
                    "P.CurrencyCode") _
                    & myLimit.MakeQueryLimitNumeric(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAPayOrderEncash, _
                    "P.EncashDate", GGC.BaseType) _
                    & myLimit.MakeQueryLimitNumeric(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAPayOrderEndValidity, _
                    "P.EndValidityDate", GGC.BaseType) _
                    & myLimit.MakeQueryLimitWithNull(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAPayOrderCancelReason, _
                    "P.CancelReason_ListCode", True) _
                    & myLimit.MakeQueryLimitNumeric(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAPayOrderCancel, _
                    "P.CancelDate", GGC.BaseType) _
                    & myLimit.MakeQueryLimitWithNull(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAPayOrderExternalRef, _
                    "P.ExternalRef", False) _
                    & myLimit.MakeQueryLimit(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAPayOrderClientCode, _
                    "P.Client_Code") _
                    & myLimit.MakeQueryLimitNumeric(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAPayOrderAmount, _
                    "P.Amount", GGC.BaseType) _
                    & myLimit.MakeQueryLimitSum(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCASummonPaymentOrders, _
                    myPayOrder.GetTableName(PaymentTable), "P.Code", False)

        Return sql

    End Function
    ''' <summary>
    ''' Keeps the buttons in step with the selection, for example disabling Open once two rows are
    ''' selected.
    ''' </summary>
    Private Sub TDBGrid1_SelChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange

        UpdateContext()

    End Sub

    ''' <summary>
    ''' Shows the option for the current table in blue bold and the others in black regular.
    ''' </summary>
    Private Sub ChangeColor()
        optArchive.ForeColor = IIf(PaymentTable = DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTArchive, System.Drawing.Color.Blue, System.Drawing.Color.Black)
        optCancel.ForeColor = IIf(PaymentTable = DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTCancel, System.Drawing.Color.Blue, System.Drawing.Color.Black)
        optEncash.ForeColor = IIf(PaymentTable = DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTEncash, System.Drawing.Color.Blue, System.Drawing.Color.Black)
        optCurrent.ForeColor = IIf(PaymentTable = DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTCurrent, System.Drawing.Color.Blue, System.Drawing.Color.Black)
        optArchive.Font = VB6.FontChangeBold(optArchive.Font, PaymentTable = DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTArchive)
        optCancel.Font = VB6.FontChangeBold(optCancel.Font, PaymentTable = DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTCancel)
        optEncash.Font = VB6.FontChangeBold(optEncash.Font, PaymentTable = DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTEncash)
        optCurrent.Font = VB6.FontChangeBold(optCurrent.Font, PaymentTable = DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTCurrent)
    End Sub

    ''' <summary>
    ''' Only the labels are toggled here. GSelLimit_Change enables or disables the frame holding the
    ''' inputs.
    ''' </summary>
    Private Sub AllBlockCriteria(ByRef CEnabled As Boolean)

        lblPayment.Enabled = CEnabled
        lblPayCode.Enabled = CEnabled
        lblCurrency.Enabled = CEnabled
        lblPaymentType.Enabled = CEnabled
        lblRef.Enabled = CEnabled
        lblClient.Enabled = CEnabled
        lblName.Enabled = CEnabled
        lblAmount.Enabled = CEnabled

    End Sub
    ''' <summary>
    ''' True only when every simple criterion holds its empty value (NODATE for the date) and no
    ''' limit code is set. SelectCriteria uses it to decide on the "*" pattern.
    ''' </summary>
    Private Function EmptyAll() As Boolean

        EmptyAll = (mskPayDate.Text = GU.NODATE And mskPayCode.Text = "" _
                    And GcboCurrency.SelectedIndex = -1 _
                    And GcboPayType.SelectedIndex = -1 _
                    And mskRef.Text = "" _
                    And mskClientCode.Text = "" _
                    And mskClientName.Text = "" _
                    And mskAmount.Text = "" _
                    And GSelLimit.Code = "")

    End Function

End Class
