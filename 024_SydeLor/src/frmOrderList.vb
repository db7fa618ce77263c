' Lists orders or quotes from one of four work tables (current, edit, cancel, archive), filtered
' by the criteria controls or by a saved limit and sorted by clicking a column header. Checking a
' table or quote/order option runs DisplayStatusAndType, which sets OrderTable, the title and
' TableMessage, then displayOrders builds the query through MakeReq, WhereClause and either
' SelectCriteria or SelectAdvancedCriteria and hands it to the grid. RefreshList then reloads the
' grid, status bar and turnover, and UpdateContext enables buttons by table, selection and cashier
' rights. ColOrder, DescOrder, EmptyCriteria and AdvancedCriteria are form-level state read and
' written while the SQL is built, so the listing steps must run in that order. Buttons act on the
' selected rows: delete or cancel, prepare edition, print, or open the order dialog.
Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility

Imports System.ComponentModel

Imports GBasic
Imports GData
Imports GUI

Imports DallaBex
Imports GWGCardSystem
Imports GReportClient

Friend Class frmOrderList
	Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Helper bound to this form in Load and used here only to center it on screen.
  ''' </summary>
  Private MyForm As New GUI.GForm
  ''' <summary>
  ''' Grid wrapper: its Req holds the listing SQL, Refresh reloads the rows, and SelBookmarks and
  ''' RowCount describe the selection and the result size.
  ''' </summary>
  Private MyList As New GTDBGrid
  ''' <summary>
  ''' Direct handle to the grid control, set in InitGrid from MyList.List; it is Nothing until then,
  ''' which is why DisplayStatusAndType does not list before bFormLoaded is True.
  ''' </summary>
  Private TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid

  ''' <summary>
  ''' Each value is passed to MMessage.FindMessage as a message number, so changing a value makes a
  ''' control show a different text.
  ''' </summary>
  Private Enum ELabel
    ECurrentTitle = 0
    ECancelTitle = 1
    EEditTitle = 2
    EArchiveTitle = 3
    EOrder = 4
    EOrderCode = 5
    EOrderRoot = 6
    EBefore = 7
    ESaleCDM = 8
    ESaleToHome = 9
    EClient = 10
    EClientName = 11
    EoptCurrent = 12
    EoptCancel = 13
    EoptEdit = 14
    EoptArchive = 15
    EcmdNew = 16
    EcmdOpen = 17
    EcmdDelete = 18
    EcmdEdit = 19
    EcmdArchive = 20
    ECmdPrint = 21
    EcmdClose = 22

    EStatusMessage = 23
    ECurrentMess = 24
    ECancelMess = 25
    EEditMess = 26
    EArchiveMess = 27

    EColOrderDate = 28
    EColOrderCode = 29
    EColOrderRoot = 30
    EColClientCode = 31
    EColClientName = 32
    EColBeforeDate = 33
    EColSaleCDM = 34
    EColSaleToHome = 35
    EcmdList = 36
    EcmdClean = 37
    EfraSelect = 38
    EColTotalAmount=39
    EEditionTitle = 40
    EEditOrderListIsEmpty = 41

    EcmdCancel = 42
    ElblTurnover = 43
    EcmdPayment = 44
    EcmdBalance = 45
    EMBExclam = 46
    EMBExclam1 = 47

    ElblAdvanced = 48
    EColExternalRef = 49
    EoptQuote = 50'9/2/2015
    EoptOrder = 51
    ECurrentQuoteTitle = 52
    ECurrentQuoteMess = 53
    EEditQuoteTitle = 54
    EEditQuoteMess = 55
    EArchiveQuoteTitle = 56
    EArchiveQuoteMess = 57
    ECancelQuoteTitle = 58
    ECancelQuoteMess = 59
    EchkOfOrder=60
    EchkInOrder=61
  End Enum

  'Column order
  Private Const CODATE As Short = 0 'Column order in the DBGrid
  Private Const COCODE As Short = 1
  Private Const COROOT As Short = 2
  Private Const CCCode As Short = 3
  Private Const CCNAME As Short = 4
  Private Const COEXTREF As Short = 5
  Private Const CBDATE As Short = 6
  Private Const CSCDM As Short = 7
  Private Const CSHOME As Short = 8
  Private Const CAMOUNT As Short = 9

  ''' <summary>
  ''' Index of the sort column, 0 (order date) by default; set by cmdList_Click from the filled
  ''' criteria and by a header click.
  ''' </summary>
  Private ColOrder As Byte 'Column order in the DBGrid
  ''' <summary>
  ''' Sort direction; a second click on the same header flips it, a click on another header resets
  ''' it to ascending.
  ''' </summary>
  Private DescOrder As Boolean
  ''' <summary>
  ''' Work table being listed; it chooses the table names in the SQL, which buttons are enabled and
  ''' what Delete does.
  ''' </summary>
  Private OrderTable As DallaBex.GDeclaration.EOrderWorkTable
  ''' <summary>
  ''' Reset to True at the start of each displayOrders and set to False by every step that appends a
  ''' filter; if still True after MakeReq, the grid is given an empty query.
  ''' </summary>
  Private EmptyCriteria As Boolean
  ''' <summary>
  ''' Set last in Load so option changes raised while the form is loading do not query before the
  ''' grid exists.
  ''' </summary>
  Private bFormLoaded As Boolean
  ''' <summary>
  ''' Limit read from GSelLimit; recreated on each list click, loaded by Find in displayOrders, and
  ''' its queryConcerningTheOrderSales is passed to the turnover calculation.
  ''' </summary>
  Private myLimit As New GLimit
  ''' <summary>
  ''' True only when the selected limit code was found in displayOrders; then SelectAdvancedCriteria
  ''' replaces the form criteria.
  ''' </summary>
  Private AdvancedCriteria As Boolean
  ''' <summary>
  ''' Text shown after the row count in the status bar, chosen by DisplayStatusAndType for the table
  ''' and the quote/order option.
  ''' </summary>
  Private TableMessage As String

  ''' <summary>
  ''' One of the conditions for enabling cmdEdit in the current and edit tables.
  ''' </summary>
  Public PrintEnabled As Boolean

  Public NbrOrder As Integer

  'To find the whole unpaid orders of a customer when come from clientlist or payment window
  Public ShowOrderCode As String
  ''' <summary>
  ''' Read once, on the first activation, where it is copied into the client name field before a
  ''' search is run.
  ''' </summary>
  Public ShowOrderName As String
  'True if searching is OK 
  Public FilterToApply As Boolean = False
  'Used to show x' or 'y' order page
  Private _boldFont As Font = Nothing
  ''' <summary>
  ''' Both fonts are created on the first ChangeColor call and reused for every later call.
  ''' </summary>
  Private _regularFont As Font = Nothing

  ''' <summary>
  ''' Builds the grid query: a SELECT DISTINCT whose aliases (OCode, Label, CCode, Name, SCDM...)
  ''' match the DataFields set in InitGrid, the filters from WhereClause(False), and an ORDER BY
  ''' from ColOrder and DescOrder. Because WhereClause runs here, calling this also updates
  ''' EmptyCriteria.
  ''' </summary>
  Public Function MakeReq(ByRef Status As DallaBex.GDeclaration.EOrderWorkTable) As String
    Dim mySQL As String
    Dim mySort1 As String
    Dim mySort2 As String
    Dim myOrder As New GOrder
    Dim mySOO As New GSOOrder

    myLimit.GetAllCriteria()   'THERE WAS PROBLEM OTHER WISE WITH GET METHOD

    'SELECT O....
    mySQL = "SELECT DISTINCT "
    ' With an order status list configured, the status label is joined from tmpInfoLabel and this
    ' branch already opens the WHERE, so WhereClause continues with AND.
    If Not GGC.InfoListItemIsEmpty(GGC.CConfig.OrderStatusList) Then
      mySQL = mySQL & "O.OrderDate,LTRIM(RTRIM(O.Code)) AS OCode,I.Label,O.ExternalRef,"
      mySQL = mySQL & "LTRIM(RTRIM(O.Client_Code)) AS CCode,C.Name,O.ExpectedSaleDate,"
      mySQL = mySQL & "LTRIM(RTRIM(O.SaleCashDeskModel)) AS SCDM,O.SendToHome,O.TotalAmount"
      mySQL = mySQL & " FROM " & myOrder.GetTableName(Status)
      mySQL = mySQL & " AS O,Client AS C,tmpInfoLabel AS I"
      ' The SO table is only listed here; its join with the order and client is appended by
      ' WhereClause(False).
      mySQL = mySQL & "," & mySOO.GetTableName(Status) & " AS SO"
      mySQL = mySQL & " WHERE ((O.CompanyCode=I.CompanyCode"
      mySQL = mySQL & " AND O.Status_ListCode=I.Code"
      mySQL = mySQL & " AND I.InfoList_Code" & GGC.CConfig.OrderStatusList.VBtoSQLEgal()
      mySQL = mySQL & " AND I.InfoType=" & GData.GDeclaration.EInfoListMenbers.EILOrderStatus & ")"
      ' Label rows whose CompanyCode is blank also match, besides rows of the order's own company.
      mySQL = mySQL & " OR (RTRIM(I.CompanyCode)=''"
      mySQL = mySQL & " AND O.Status_ListCode=I.Code"
      mySQL = mySQL & " AND I.InfoList_Code" & GGC.CConfig.OrderStatusList.VBtoSQLEgal()
      mySQL = mySQL & " AND I.InfoType=" & GData.GDeclaration.EInfoListMenbers.EILOrderStatus & "))"
    Else
      ' Without a status list, Label is selected as an empty literal so the COROOT column still
      ' finds a "Label" field and no tmpInfoLabel join is needed.
      mySQL = mySQL & "O.OrderDate,LTRIM(RTRIM(O.Code)) AS OCode,'' AS Label,O.ExternalRef,"
      mySQL = mySQL & "LTRIM(RTRIM(O.Client_Code)) AS CCode,"
      mySQL = mySQL & "C.Name,O.ExpectedSaleDate,"
      mySQL = mySQL & "LTRIM(RTRIM(O.SaleCashDeskModel)) AS SCDM,O.SendToHome,O.TotalAmount"
      mySQL = mySQL & " FROM " & myOrder.GetTableName(Status)
      mySQL = mySQL & " AS O,Client AS C"
      mySQL = mySQL & "," & mySOO.GetTableName(Status) & " AS SO"
    End If

    'WHERE....
    mySQL = mySQL & WhereClause(False)

    'ORDER BY....
    mySQL = mySQL & " ORDER BY "

    'Local variables to prepare the sort on OrderCode and ClientCode
    mySort1 = String.Empty
    mySort2 = String.Empty
    ' SQL Server sorts on the qualified columns; other drivers sort on the select aliases OCode
    ' and CCode.
    If (GGC.BaseType = GBasic.GDeclaration.EDBDriverType.EDBSQLServer) Then
      mySort1 = "O.Code"
      mySort2 = "C.Code"
    Else
      mySort1 = "OCode"
      mySort2 = "CCode"
    End If

    'The first column
    Select Case ColOrder
      ' The date sort appends its own direction plus a secondary order-code sort that is always
      ' DESC; for DescOrder True this gives " O.OrderDate DESC, O.Code DESC" on SQL Server. The
      ' general suffix below therefore skips column 0.
      Case 0 'Date
        mySQL = mySQL & " O.OrderDate"
        mySQL = mySQL & IIf(DescOrder = True, " DESC", " ASC")
        mySQL = mySQL & ", " & mySort1 & " DESC"
      Case 1 'OrderCode
        mySQL = mySQL & " " & mySort1
      Case 2 'Order root
        ' Sorting on the status column uses I.Label only when tmpInfoLabel is in FROM; otherwise
        ' it falls back to the order date.
        If Not GGC.InfoListItemIsEmpty(GGC.CConfig.OrderStatusList) Then
          mySQL = mySQL & " I.Label"
        Else
          mySQL = mySQL & " O.OrderDate"
        End If
      Case 3 'ClientCode
        mySQL = mySQL & " " & mySort2
      Case 4 'ClientName
        mySQL = mySQL & " C.Name"
      Case 5 'ExternalRef ref
        mySQL = mySQL & " O.ExternalRef"
      Case 6 'Sale Date
        mySQL = mySQL & " O.ExpectedSaleDate"
      Case 7 'Sale Cash Desk Model
        mySQL = mySQL & " O.SaleCashDeskModel"
      Case 8 'Send to home
        mySQL = mySQL & " O.SendToHome"
      Case 9 'Amount
        mySQL = mySQL & " O.TotalAmount"
    End Select
    ' For every column but the date, the direction comes last, e.g. ColOrder 4 with DescOrder
    ' False ends with " C.Name ASC".
    If ColOrder <> 0 Then
      mySQL = mySQL & IIf(DescOrder = True, " DESC", " ASC")
    End If

    'return the SQL
    Return (mySQL)
  End Function

  ''' <summary>
  ''' Builds the query for the printed list: same choice of columns as MakeReq plus EditionDate and
  ''' the SO InternalRef, with the filters written inline instead of through WhereClause and the
  ''' sort taken from the named column constants.
  ''' </summary>
  Public Function MakeReqForReport(ByRef Status As DallaBex.GDeclaration.EOrderWorkTable) As String
    Dim mySQL As String
    Dim myDate As GBDate
    Dim mySort1 As String
    Dim mySort2 As String
    Dim myOrder As New GOrder
    Dim mySOO As New GSOOrder

    myLimit.GetAllCriteria()   'THERE WAS PROBLEM OTHER WISE WITH GET METHOD

    'SELECT O....
    mySQL = "SELECT DISTINCT "
    If Not GGC.InfoListItemIsEmpty(GGC.CConfig.OrderStatusList) Then
      mySQL = mySQL & "O.OrderDate,LTRIM(RTRIM(O.Code)) AS OCode,I.Label,O.ExternalRef,"
      mySQL = mySQL & "LTRIM(RTRIM(C.Code)) AS CCode,C.Name,O.ExpectedSaleDate,O.EditionDate,"
      mySQL = mySQL & "LTRIM(RTRIM(O.SaleCashDeskModel)) AS SCDM,O.SendToHome,O.TotalAmount, SO.SCashState_InternalRef AS InternalRef"
      mySQL = mySQL & " FROM " & myOrder.GetTableName(Status)
      mySQL = mySQL & " AS O,Client AS C,tmpInfoLabel AS I," & mySOO.GetTableName(Status) & " AS SO"
      mySQL = mySQL & " WHERE ((O.CompanyCode=I.CompanyCode"
      mySQL = mySQL & " AND O.Status_ListCode=I.Code"
      mySQL = mySQL & " AND I.InfoList_Code" & GGC.CConfig.OrderStatusList.VBtoSQLEgal()
      mySQL = mySQL & " AND I.InfoType=" & GData.GDeclaration.EInfoListMenbers.EILOrderStatus & ")"
      mySQL = mySQL & " OR (RTRIM(I.CompanyCode)=''"
      mySQL = mySQL & " AND O.Status_ListCode=I.Code"
      mySQL = mySQL & " AND I.InfoList_Code" & GGC.CConfig.OrderStatusList.VBtoSQLEgal()
      mySQL = mySQL & " AND I.InfoType=" & GData.GDeclaration.EInfoListMenbers.EILOrderStatus & "))"
      ' In the status-list branch the SO join is added right after the label conditions, so the
      ' shared filters below can start with AND.
      mySQL = mySQL & " AND O.CompanyCode=SO.CompanyCode AND O.Code=SO.Order_Code"
    Else
      mySQL = mySQL & "O.OrderDate,LTRIM(RTRIM(O.Code)) AS OCode,'' AS Label,O.ExternalRef,"
      mySQL = mySQL & "LTRIM(RTRIM(O.Client_Code)) AS CCode,C.Name,O.ExpectedSaleDate,O.EditionDate,"
      mySQL = mySQL & "LTRIM(RTRIM(O.SaleCashDeskModel)) AS SCDM,O.SendToHome,O.TotalAmount, SO.SCashState_InternalRef AS InternalRef"
      mySQL = mySQL & " FROM " & myOrder.GetTableName(Status)
      mySQL = mySQL & " AS O,Client AS C," & mySOO.GetTableName(Status) & " AS SO"
    End If

    'WHERE....
    If GGC.InfoListItemIsEmpty(GGC.CConfig.OrderStatusList) Then
      ' Without a status list no WHERE exists yet, so it is opened here together with the SO join.
      mySQL = mySQL & " WHERE O.CompanyCode=SO.CompanyCode AND O.Code=SO.Order_Code AND "
    Else
      mySQL = mySQL & " AND "
    End If
    mySQL = mySQL & "O.CompanyCode" & GGC.CompanyCode.VBtoSQLEgal()
    mySQL = mySQL & " AND O.CompanyCode=C.CompanyCode"
    mySQL = mySQL & " AND (O.Client_Code=C.Code OR SO.Client_Code=C.Code)"
    mySQL = mySQL & " AND O.CompanyCode=SO.CompanyCode AND O.Code=SO.Order_Code"
    ' Orders and quotes are kept in the same tables and told apart by IsQuote, taken from the
    ' quote option.
    mySQL = mySQL & " AND O.IsQuote=" & New GBBoolean(OptQuote.Checked).VBtoSQL(GGC.BaseType)
    'Order date
    myDate = New GBDate
    ' The typed text is converted with CType, which throws on an invalid date; cmdList is disabled
    ' and HeadClick returns early for such text.
    If (Trim(mskOrderDate.Text) <> "") And ((mskOrderDate.Text <> GU.NODATE)) Then
      EmptyCriteria = False
      myDate.Value = CType(Trim(mskOrderDate.Text), Date)
      mySQL = mySQL & " AND O.OrderDate "
      ' The comparison operator is the text returned by GWGCI.CriteriaChoiced for the combo's
      ' bound value, followed by the date in the driver's SQL form.
      mySQL = mySQL & GWGCI.CriteriaChoiced(CType(GEcboOrderCrit.BoundText, Short)) & myDate.DateVBtoSQL(GGC.BaseType)
    End If

    'Expected sale date before
    If (Trim(mskBeforeDate.Text) <> "") And ((mskBeforeDate.Text <> GU.NODATE)) Then
      EmptyCriteria = False
      myDate.Value = CType(Trim(mskBeforeDate.Text), Date)
      mySQL = mySQL & " AND O.ExpectedSaleDate "
      mySQL = mySQL & GWGCI.CriteriaChoiced(CType(GEcboBeforeCrit.BoundText, Short)) & myDate.DateVBtoSQL(GGC.BaseType)
    End If


    ' AdvancedCriteria holds the value set by the last displayOrders call.
    If AdvancedCriteria Then
      'Criteria from Limit table
      mySQL = mySQL & SelectAdvancedCriteria()
    Else
      'Criteria from Criteria form
      mySQL = mySQL & SelectCriteria()
    End If
    'ORDER BY....
    mySQL = mySQL & " ORDER BY "

    'Local variables to prepare the sort on OrderCode and ClientCode
    mySort1 = String.Empty
    mySort2 = String.Empty
    If (GGC.BaseType = GBasic.GDeclaration.EDBDriverType.EDBSQLServer) Then
      mySort1 = "O.Code"
      mySort2 = "C.Code"
    Else
      mySort1 = "OCode"
      mySort2 = "CCode"
    End If

    'The first column
    Select Case ColOrder
      Case CODATE 'Date
        mySQL = mySQL & " O.OrderDate"
        mySQL = mySQL & IIf(DescOrder = True, " DESC", " ASC")
        mySQL = mySQL & ", " & mySort1 & " DESC"
      Case COCODE 'OrderCode
        mySQL = mySQL & " " & mySort1
      Case COROOT 'Order root
        If Not GGC.InfoListItemIsEmpty(GGC.CConfig.OrderStatusList) Then
          mySQL = mySQL & " I.Label"
        Else
          mySQL = mySQL & " O.OrderDate"
        End If
      Case CCCode 'ClientCode
        mySQL = mySQL & " " & mySort2
      Case CCNAME 'ClientName
        mySQL = mySQL & " C.Name"
      Case COEXTREF 'ExternalRef ref
        mySQL = mySQL & " O.ExternalRef"
      Case CBDATE 'Sale Date
        mySQL = mySQL & " O.ExpectedSaleDate"
      Case CSCDM 'Sale Cash Desk Model
        mySQL = mySQL & " O.SaleCashDeskModel"
      Case CSHOME 'Send to home
        mySQL = mySQL & " O.SendToHome"
      Case CAMOUNT 'Amount
        mySQL = mySQL & " O.TotalAmount"
    End Select
    If ColOrder <> 0 Then
      mySQL = mySQL & IIf(DescOrder = True, " DESC", " ASC")
    End If

    'return the SQL
    Return (mySQL)
  End Function

  ''' <summary>
  ''' Runs one listing: resets EmptyCriteria, decides between the limit and the form criteria,
  ''' builds the SQL, reloads the grid, then moves to the first row and refreshes the buttons.
  ''' </summary>
  Private Sub displayOrders(ByRef Status As DallaBex.GDeclaration.EOrderWorkTable)
    Dim mySQL As String

    mySQL = ""
    ' Must be reset before MakeReq, because the criteria builders only ever clear it.
    EmptyCriteria = True
    ' AdvancedCriteria is recomputed on each listing; with an empty limit code it is False.
    AdvancedCriteria = False
    If GSelLimit.Code <> "" Then
      myLimit.Code.Value = GSelLimit.Code
      ' A limit code that Find does not locate leaves AdvancedCriteria False, so the form criteria
      ' are used instead.
      Me.AdvancedCriteria = myLimit.Find(GGC.CompanyCode, myLimit.Code, DallaBex.GDeclaration.ERefCriteriaType.ERCTOrder)
    End If

    mySQL = GGC.MakeQueryUnicode(MakeReq(Status))
    ' When no builder appended a filter, the grid gets an empty query instead of the built one.
    If EmptyCriteria = False Then
      MyList.Req = mySQL
      RefreshList()
    Else
      MyList.Req = ""
      RefreshList()
    End If
    ' Moving to the first row here replaces the position RefreshList restored from the saved
    ' bookmark.
    TL.MoveFirst()
    UpdateContext()
  End Sub

  ''' <summary>
  ''' Opens the client list, preselected on the client of the current row when one is shown, and
  ''' prints the follow-up report of the client picked there; if the report cannot be made an
  ''' exclamation box is shown.
  ''' </summary>
  Private Sub cmdBalance_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBalance.Click
    Dim myReport As New GReportClient.GReportClientFollowup
    Dim myPrint As GBasic.GBString 'Print destination
    Dim myDestination As GUI.GReportViewer.DestinationEnum 'Screen / Printer
    Dim Name As String 'Client name selected

    Name = ""
    myPrint = New GBasic.GBString
    myPrint.Value = ""
    GGC.DelPrintClient = True 'No selection possible in clientlist
    Me.Cursor = Cursors.WaitCursor
    ' Cleared so that a client found after ShowClient can only be one chosen during this call.
    GGC.Client = Nothing

    'Get first report for amount
    GRC.Init()

    'Work selected ?
    If (TL.VisibleRows > 0) Then
      ' The client code of the current row is passed to ShowClient as its name argument.
      Name = TL.Columns.Item(CCCode).Text
      frmClientList.bShowClientListWithCode = True
    End If

    GWGCI.ShowClient(GWGCI.FuncDisplayStatus, GGC.CompanyCode, GGC.AllowUpd, GGC.AllowUpdLoyalty, GGC.AllowBlock, GGC.AllowDelete, GGC.AllowClone, GGC.AllowCreate, myPrint, DallaBex.GDeclaration.ECallMode.ECMReportCreation, Nothing, Name, True, 0, Nothing)
    If Not (GGC.Client Is Nothing) Then
      'Get first report for amount
      If myReport.Make(GGC.Client.Code) Then
        myReport.Edit(GGC.Client.Code, myDestination)
      Else
        GUI.GMessageBox.Exclamation(MMessage.FindMessage(0, ELabel.EMBExclam), MMessage.FindMessage(0, ELabel.EMBExclam1))
      End If
    End If
    Me.Cursor = Cursors.Default
  End Sub

  ''' <summary>
  ''' In the edit table the button carries the cancel caption (set by UpdateContext) and records a
  ''' cancel reason; in the other tables it asks for confirmation and deletes each selected order,
  ''' then relists.
  ''' </summary>
  Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
    Dim myBookmarks As Collection
    Dim myOrder As New GOrder
    Dim myBInfo As New GBString
    Dim myResult As Boolean
    Dim rowIndex As Object

    myResult = True
    Dim ActionCancel As Boolean = False
    Select Case OrderTable
      Case DallaBex.GDeclaration.EOrderWorkTable.EOWTEdit
        Me.Cursor = Cursors.WaitCursor
        ' UpdateCancelReason sets ActionCancel when the user abandons the reason dialog, which
        ' skips the relisting below.
        myResult = Me.UpdateCancelReason(ActionCancel)
        Me.Cursor = Cursors.Default

      Case DallaBex.GDeclaration.EOrderWorkTable.EOWTCurrent, DallaBex.GDeclaration.EOrderWorkTable.EOWTCancel, DallaBex.GDeclaration.EOrderWorkTable.EOWTArchive 'Order deletion
        'Selected rows
        myBookmarks = MyList.SelBookmarks
        'Ask for the deletion confirmation
        If GUI.GMessageBox.Display(CType(0, GUI.GDeclaration.ETypeMessageBox)) <> MsgBoxResult.Yes Then
          ActionCancel = True
        End If

        'Update process from selected ones
        If Not ActionCancel Then
          Me.Cursor = Cursors.WaitCursor

          For Each rowIndex In myBookmarks
            ' Each bookmark is turned into its order code through the COCODE column, then the
            ' order is found in the current work table before deletion.
            myBInfo.Value = TL.Columns.Item(COCODE).CellText(rowIndex)

            myResult = myOrder.Find(OrderTable, GGC.CompanyCode, myBInfo)
            If myResult Then
              myResult = myOrder.Delete(True)
            End If
          Next rowIndex
          Me.Cursor = Cursors.Default
        End If
    End Select

    If Not (ActionCancel) Then
      If myResult Then
        'If user select PENDING from the menu (list of Current Orders Waiting)
        'and risk management mode is on, so the close button should be clicked automatically
        'this comes in the case when pending functionality is on and a cashier try to cancel an 
        'order which has been saved the last one (register records)
        If OrderTable = DallaBex.GDeclaration.EOrderWorkTable.EOWTEdit And GGC.CancelOrderList.Count > 0 Then
          Me.Close()
          Exit Sub
        End If
        ' The list is rebuilt so deleted orders disappear; UpdateContext then follows the new row
        ' count.
        displayOrders(OrderTable)
        UpdateContext()
        RefreshList()
      Else
        Me.Cursor = Cursors.Default
        ' GGC.Error holds the error of the failing step and is shown here.
        GErrorMessage.Display(GGC.Error, True, "", "", Nothing)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Asks for a cancel reason and applies it to every selected order. For the current table each
  ''' order is moved to the cancel table inside a transaction; otherwise orders that have at least
  ''' one SO order are added to GGC.CancelOrderList. CmdDelete_Click calls this only when OrderTable
  ''' is EOWTEdit, so there neither the transaction nor Transfer is used.
  ''' </summary>
  Private Function UpdateCancelReason(ByRef Canceled As Boolean) As Boolean
    Dim myOrder As GOrder
    Dim myOrderCode As New GBString
    Dim rowIndex As Object
    Dim mResult As Boolean
    Dim mReason As String = ""
    Dim myOrderSell As Integer
    Dim myReasonOk, myReasonAnnul As Boolean


    mResult = True
    Canceled = False
    If (Me.OrderTable <> DallaBex.GDeclaration.EOrderWorkTable.EOWTEdit) Then
      mResult = GGC.BeginTransaction
    End If

    If mResult Then
      For Each rowIndex In MyList.SelBookmarks
        ' The dialog is shown for the first row and again until AllOK is True; from then on the
        ' same reason is reused for the remaining rows.
        If Not myReasonOk Then
          Dim frmCancelReason As New frmCancelReason
          frmCancelReason.ShowDialog()
          Me.Refresh()
          myReasonOk = frmCancelReason.AllOK
          myReasonAnnul = frmCancelReason.Canceled
          mReason = frmCancelReason.CancelReason.Value
        End If
        If myReasonAnnul Then
          ' Abandoning replaces the list, dropping orders gathered from earlier rows.
          GGC.CancelOrderList = New GCollectionGOrder()
          Canceled = True
          Exit For  'There is no save
        End If
        ' A new GOrder per row is needed because the instance may be stored in
        ' GGC.CancelOrderList.
        myOrder = New GOrder
        myOrderCode.Value = TL.Columns.Item(COCODE).CellText(rowIndex)
        mResult = myOrder.Find(Me.OrderTable, GGC.CompanyCode, myOrderCode)
        If mResult Then
          myOrder.CancelReason_ListCode.Value = mReason
          If Me.OrderTable = DallaBex.GDeclaration.EOrderWorkTable.EOWTCurrent Then 'Use to update the current WT
            mResult = myOrder.Transfer(DallaBex.GDeclaration.EOrderWorkTable.EOWTCancel, False)
          Else
            'check if the orders to cancel contains SO in cancelled state
            'in this case it will is set in caches array of Cancelled Order
            'and returned in order to show them to the cashier
            mResult = myOrder.CountSOOrder(myOrderSell, False)
            ' Only orders with a positive SO count are collected, e.g. an order with 2 SO orders
            ' is added while one with 0 is not.
            If mResult AndAlso myOrderSell > 0 Then
              GGC.CancelOrderList.Add(myOrder, Nothing, Nothing, Nothing)
            End If
          End If
        End If
      Next
    End If

    If Me.OrderTable <> DallaBex.GDeclaration.EOrderWorkTable.EOWTEdit Then
      ' Commits only if the last step succeeded and the user did not abandon; otherwise the
      ' transaction is rolled back through EndTransaction.
      mResult = GGC.EndTransaction(mResult And Not myReasonAnnul)
    End If
    UpdateCancelReason = mResult
  End Function

  ''' <summary>
  ''' Collects the SO orders of every selected order into the GGC lists and closes the form: current
  ''' orders fill EditSOOrderList, edit-table orders are prepared for re-edition into
  ''' ReEditSOOrderList. The first failure stops the loop, clears both lists and shows the error.
  ''' </summary>
  Private Sub cmdEdit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEdit.Click
    Dim myOrder As New GOrder
    Dim myBInfo As New GBString
    Dim myResult As Boolean
    Dim rowIndex As Object

    ' Both lists are recreated on each click so nothing from an earlier attempt remains.
    GGC.EditSOOrderList = New GCollectionGSOOrder
    'Store the critical sales in an array for analysing purpose
    GGC.ReEditSOOrderList = New GCollectionGSOOrder
    myResult = True
    Me.Cursor = Cursors.WaitCursor
    For Each rowIndex In MyList.SelBookmarks
      myBInfo.Value = TL.Columns.Item(COCODE).CellText(rowIndex)
      myOrder = New GOrder
      myResult = myOrder.Find(OrderTable, GGC.CompanyCode, myBInfo)
      If (myResult) Then
        Select Case OrderTable
          Case DallaBex.GDeclaration.EOrderWorkTable.EOWTCurrent
            'Edit a current order
            GGC.EditSOOrderList.AddRange(myOrder.GetSOOrders())
          Case DallaBex.GDeclaration.EOrderWorkTable.EOWTEdit
            'Re-edition of an order
            myResult = myOrder.PrepareOrderForReedition(True)
            If myResult Then
              GGC.ReEditSOOrderList.AddRange(myOrder.GetSOOrdersForReedition)
            End If
        End Select
      End If
      If Not (myResult) Then
        Exit For
      End If
    Next
    Me.Cursor = Cursors.Default
    If (myResult) Then
      ' The payment type configuration check runs only once all selected orders were collected.
      myResult = GGC.CConfig.ValidateOrderCreditPaymentType
    End If
    If Not myResult Then
      GGC.ReEditSOOrderList = New GCollectionGSOOrder
      GGC.EditSOOrderList = New GCollectionGSOOrder
      GErrorMessage.Display(GGC.Error, True, "", "", Nothing)
    Else
      ' And binds tighter than Or, so the message shows for (current table with no SO order) or
      ' (edit table with no re-edition SO order); e.g. two current orders without SO orders give
      ' the empty-list message and the form stays open.
      If GGC.EditSOOrderList.Count = 0 And OrderTable = DallaBex.GDeclaration.EOrderWorkTable.EOWTCurrent Or _
        OrderTable = DallaBex.GDeclaration.EOrderWorkTable.EOWTEdit And GGC.ReEditSOOrderList.Count = 0 Then
        MsgBox(MMessage.FindMessage(0, ELabel.EEditOrderListIsEmpty), MsgBoxStyle.Information, MMessage.FindMessage(0, ELabel.EEditionTitle))

      Else
        ' GGC.Order is cleared and the form closes with the collected lists left in GGC.
        GGC.Order = Nothing
        Me.Close()
      End If
    End If
  End Sub

  ''' <summary>
  ''' Lists with the form criteria and a fresh limit object; the sort column follows the filled
  ''' search fields, the last one winning, e.g. both order code and client name filled gives
  ''' ColOrder 4. DescOrder is kept from the last header click.
  ''' </summary>
  Private Sub cmdList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdList.Click
    Me.Cursor = Cursors.WaitCursor
    myLimit = Nothing
    myLimit = New GLimit

    ColOrder = 0
    'Set the sorting order according to the selection
    If (mskOrderCode.Text <> "") Then
      ColOrder = 1
    End If
    If (mskClientCode.Text <> "") Then
      ColOrder = 3
    End If
    If (mskClientName.Text <> "") Then
      ColOrder = 4
    End If
    displayOrders(OrderTable)
    Me.Cursor = Cursors.Default
  End Sub

  ''' <summary>
  ''' Picks a client, then opens the order dialog in create mode for the current work table; closes
  ''' the list too when the dialog sets bCloseOrderList.
  ''' </summary>
  Private Sub cmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
    Dim myPrint As GBasic.GBString 'Print destination

    Me.Cursor = Cursors.WaitCursor

    myPrint = New GBasic.GBString
    myPrint.Value = ""
    GGC.Client = Nothing
    GWGCI.ShowClient(GWGCI.FuncDisplayStatus, GGC.CompanyCode, GGC.AllowUpd, GGC.AllowUpdLoyalty, GGC.AllowBlock, GGC.AllowDelete, GGC.AllowClone, GGC.AllowCreate, myPrint, GGlobal.WindowMode, Nothing, "", True, 0, Nothing)
    Me.Cursor = Cursors.Default

    If Not (GGC.Client Is Nothing) Then
      Dim myOrderCreationStart As New mdiOrder
      myOrderCreationStart.Create = True
      myOrderCreationStart.WorkTable = Me.OrderTable

      myOrderCreationStart.ShowDialog()
      myOrderCreationStart.Dispose()

      If myOrderCreationStart.bCloseOrderList Then
        Me.Close()
        Exit Sub
      End If
    End If

    ' The list is refreshed here only when WindowMode is not 0.
    If WindowMode <> 0 Then
      RefreshList()
      UpdateContext()
    End If
  End Sub

  ''' <summary>
  ''' Opens the order of the current row in the order dialog; needs at least one visible row.
  ''' </summary>
  Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
    If (TL.VisibleRows > 0) Then
      Me.Cursor = Cursors.WaitCursor
      OpenOrder(TL.Columns(COCODE).Text, False)
      If WindowMode <> 0 Then
        RefreshList()
        UpdateContext()
      End If
    End If
  End Sub

  ''' <summary>
  ''' Shows the order dialog in open mode for one order; Automatique sets bShowTabPageTicket and is
  ''' True only when reopening from the first activation.
  ''' </summary>
  Private Sub OpenOrder(ByVal OrderCode As String, ByVal Automatique As Boolean)
    Dim myOrderCreationStart As New mdiOrder
    myOrderCreationStart.OrderCode.Value = OrderCode
    myOrderCreationStart.Create = False
    myOrderCreationStart.WorkTable = Me.OrderTable
    myOrderCreationStart.bShowTabPageTicket = Automatique
    myOrderCreationStart.ShowDialog()
    myOrderCreationStart.Dispose()

    If myOrderCreationStart.bCloseOrderList Then
      Me.Close()
      Exit Sub
    End If
  End Sub

  ''' <summary>
  ''' Switches WindowMode to the payment mode, keeping the previous value for cmdClose to restore,
  ''' and opens the payment order list filtered on the client code and name fields.
  ''' </summary>
  Private Sub cmdPayment_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPayment.Click
    Dim CCode, CName As String

    CCode = ""
    CName = ""
    OldWindowMode = WindowMode
    WindowMode = DallaBex.GDeclaration.ECallMode.ECMPaymentOrder

    On Error GoTo ErrorHandler

   
    If (mskClientCode.Text <> "") Then
      CCode = mskClientCode.Text
    End If

    If (mskClientName.Text <> "") Then
      CName = mskClientName.Text
    End If
    ShowFormPaymentOrderListWithCode(CCode, CName)
   

    Exit Sub
' On any error the global objects are cleared and the list closes.
ErrorHandler:
    GWGCI.ClearGlobalObjects()
    Me.Close()
  End Sub

  ''' <summary>
  ''' Prints either the whole listing or the detail of one order, depending on the type chosen in
  ''' the print dialog; any other type value prints nothing.
  ''' </summary>
  Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
    Dim myReport As New GReportClient.GReportOrderList
    Dim myPrint As GUI.GReportViewer.DestinationEnum 'Screen / Printer
    Dim myMsgList As New GCollectionGMessage
    Dim Name As String = ""
    Dim myTypeList As String = ""
    Dim myResult As Boolean = False
    Dim myOrderCode As New GBasic.GBString

    ' SelBookmarks is a VB Collection, whose items start at index 1, so this is the first selected
    ' row; with none selected, the current row.
    myOrderCode.Value = Trim(TL.Columns(COCODE).CellText(If(MyList.SelBookmarks.Count > 0, MyList.SelBookmarks(1), TL.Bookmark))) 'current selected row orderCode

    ' An empty code is passed on as Nothing instead of an empty string.
    If myOrderCode.Value = "" Then
      myOrderCode = Nothing
    End If

    MMessage.GetList(GDeclaration.ESydeLorDomain.EGWGCDprintOrderList, myMsgList)
    ' The user picks the destination into myPrint and the report type into myTypeList.
    GU.ShowPrintList(myMsgList, myPrint, myTypeList, True, "")
    Me.Cursor = Cursors.WaitCursor
    'Print orders
    myResult = GRC.Init()

    Select Case myTypeList
      Case CType(GDeclaration.EReportType.LSTandFST, String)
        'List of everything selected
        myResult = myReport.Make(MakeReqForReport(OrderTable), GGC.InfoListItemIsEmpty(GGC.CConfig.OrderStatusList))
      Case CType(GDeclaration.EReportType.FST, String)
        'Detail of one selected
        myResult = myReport.MakeDetail(GGC.GetOrderTableName(OrderTable), myOrderCode)
      Case Else
        myResult = False
    End Select

    If myResult Then
      ' optOrder.Checked tells the report whether orders or quotes are printed.
      myReport.Edit(myTypeList, Name, GWGCI.OrderStatusLabel(OrderTable), myOrderCode, myPrint, New GBString(Me.Text), optOrder.Checked)
    End If
    Me.Cursor = Cursors.Default
  End Sub

  ''' <summary>
  ''' While a criteria control has focus, the Enter key triggers the list button.
  ''' </summary>
  Private Sub GcboSaleCDM_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcboSaleCDM.Enter
    Me.AcceptButton = Me.cmdList
  End Sub

  ''' <summary>
  ''' Leaving the combo with a value moves focus to the list button; a focus error is ignored.
  ''' </summary>
  Private Sub GcboSaleCDM_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcboSaleCDM.Leave

    On Error Resume Next
    If (GcboSaleCDM.Text <> "") Then
      cmdList.Focus()
    End If
  End Sub

  ''' <summary>
  ''' Same Enter-key routing to the list button as the other criteria controls.
  ''' </summary>
  Private Sub GcboStatus_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcboStatus.Enter
    Me.AcceptButton = Me.cmdList
  End Sub

  ''' <summary>
  ''' Focus moves to the list button only when a status was chosen.
  ''' </summary>
  Private Sub GcboStatus_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcboStatus.Leave

    On Error Resume Next
    If (GcboStatus.Text <> "") Then
      cmdList.Focus()
    End If
  End Sub

  ''' <summary>
  ''' Routes the Enter key to the list button while the operator combo is active.
  ''' </summary>
  Private Sub GEcboBeforeCrit_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GEcboBeforeCrit.Enter
    Me.AcceptButton = Me.cmdList
  End Sub

  ''' <summary>
  ''' Tested on BoundText, since the operator combo always has a bound value after cmdClean.
  ''' </summary>
  Private Sub GEcboBeforeCrit_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GEcboBeforeCrit.Leave

    On Error Resume Next
    If GEcboBeforeCrit.BoundText <> "" Then
      cmdList.Focus()
    End If
  End Sub

  Private Sub GEcboOrderCrit_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GEcboOrderCrit.Enter
    Me.AcceptButton = Me.cmdList
  End Sub

  Private Sub GEcboOrderCrit_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GEcboOrderCrit.Leave

    On Error Resume Next
    If GEcboOrderCrit.BoundText <> "" Then
      cmdList.Focus()
    End If
  End Sub

  ''' <summary>
  ''' displayOrders resets EmptyCriteria to True, so this value only matters for RowColChange until
  ''' the next listing.
  ''' </summary>
  Private Sub GEcboSendToHome_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GEcboSendToHome.Change
    EmptyCriteria = False
  End Sub

  ''' <summary>
  ''' Restores every criteria control to the state EmptyAll treats as empty, clears the limit code,
  ''' then lists, which takes the catch-all path in SelectCriteria.
  ''' </summary>
  Private Sub cmdClean_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClean.Click
    Me.GEcboOrderCrit.BoundText = CType(GBasic.GDeclaration.ECriteriaType.ETEmpty, String)
    mskOrderDate.Text = GU.NODATE
    mskOrderCode.Text = ""
    GcboStatus.BoundText = ""
    GEcboBeforeCrit.BoundText = CType(GBasic.GDeclaration.ECriteriaType.ETEmpty, String)
    mskBeforeDate.Text = GU.NODATE
    GcboSaleCDM.BoundText = ""
    GEcboSendToHome.BoundText = ""
    mskClientCode.Text = ""
    mskClientName.Text = ""
    GSelLimit.Code = ""
    'Click to the list button
    cmdList_Click(cmdList, New System.EventArgs())
  End Sub

  ''' <summary>
  ''' Restores the WindowMode saved by cmdPayment before closing.
  ''' </summary>
  Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
    GWGCI.ClearGlobalObjects()
    WindowMode = OldWindowMode
    Me.Close()
  End Sub

  ''' <summary>
  ''' Each activation refreshes the list and buttons; the block below runs only on the first
  ''' activation of this instance, because a Static local in an instance method is kept per
  ''' instance.
  ''' </summary>
  Private Sub frmOrderList_Activated(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
    Dim ClientCode As String
    Static bOnce As Boolean = True
    Dim DoQuery As Boolean
    ' Errors anywhere in this handler are ignored, including a failed focus or reopen.
    On Error Resume Next

    Me.Cursor = Cursors.WaitCursor
    Me.Refresh()
    RefreshList()
    UpdateContext()
    cmdOpen.Focus()
    Me.Cursor = Cursors.Default

    'If a payment process have been cancelled, so open again the order
    If (bOnce = True) Then
      'Display one time only
      bOnce = False

      'Is there an .order code for re-opening ?
      If GWGCI.WorderCode <> "" Then
        'Re-open the current order
        ClientCode = GWGCI.WorderCode
        ' Cleared before opening so a later activation does not reopen it again.
        GWGCI.WorderCode = ""
        OpenOrder(ClientCode, True)
      End If

      'If we come from another list, no list will be display
      If (FilterToApply = True) Then
        ' Client fields are blanked first, so ShowOrderCode and ShowOrderName below win when both
        ' are set.
        mskClientCode.Text = ""
        mskClientName.Text = ""
        FilterToApply = False
      End If

      'If we come from payment or client list, display only
      'one result (the wanted one) with all orders with balance due
      DoQuery = False
      If (ShowOrderCode <> "") Then
        mskClientCode.Text = ShowOrderCode
        DoQuery = True
      End If
      If (ShowOrderName <> "") Then
        mskClientName.Text = ShowOrderName
        DoQuery = True
      End If
      If (DoQuery = True) Then
        ' RefreshFind runs the same listing as the list button with the client fields just filled.
        Call Me.RefreshFind()
      End If
    End If
  End Sub

  Private Sub frmOrderList_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
    ' Ctrl+A selects every row only when rows are shown, then refreshes buttons because the
    ' selection count gates Open, Print and Edit.
    If eventArgs.Modifiers = Keys.Control And eventArgs.KeyCode = Keys.A And TL.VisibleRows > 0 Then

      MyList.SelectAllRows()
      UpdateContext()
    End If
  End Sub

  ''' <summary>
  ''' The order matters: combos are loaded, then checking optCurrent and optOrder runs
  ''' DisplayStatusAndType, which sets OrderTable but does not list because bFormLoaded is still
  ''' False; InitGrid then binds the grid, and only then is bFormLoaded set.
  ''' </summary>
  Private Sub frmOrderList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
    MyForm.Frm = Me
    MyForm.CenterScreen()

    fraSel.BackColor = SystemColors.Control
    ' Both date fields start at GU.NODATE, the value EmptyAll and the date filters treat as empty.
    mskOrderDate.Text = GU.NODATE
    mskBeforeDate.Text = GU.NODATE

    Me.Cursor = Cursors.WaitCursor
    criteriaLoadCombo()
    BackColorControl()
    optCurrent.Checked = True
    optOrder.Checked = True
    InitGrid()
    LoadMessage()
    bFormLoaded = True
    AdvancedCriteria = False
    Me.Cursor = Cursors.Default

  End Sub

  ''' <summary>
  ''' Gives every criteria input the same background color from one OLE color value.
  ''' </summary>
  Private Sub BackColorControl()
    Me.GEcboOrderCrit.BackColor = System.Drawing.ColorTranslator.FromOle(13631183)
    Me.mskOrderDate.BackColor = System.Drawing.ColorTranslator.FromOle(13631183)
    Me.mskOrderCode.BackColor = System.Drawing.ColorTranslator.FromOle(13631183)
    Me.GcboStatus.BackColor = System.Drawing.ColorTranslator.FromOle(13631183)
    Me.GEcboBeforeCrit.BackColor = System.Drawing.ColorTranslator.FromOle(13631183)
    Me.GEcboSendToHome.BackColor = System.Drawing.ColorTranslator.FromOle(13631183)
    Me.mskBeforeDate.BackColor = System.Drawing.ColorTranslator.FromOle(13631183)
    Me.GcboSaleCDM.BackColor = System.Drawing.ColorTranslator.FromOle(13631183)
    Me.mskClientCode.BackColor = System.Drawing.ColorTranslator.FromOle(13631183)
    Me.mskClientName.BackColor = System.Drawing.ColorTranslator.FromOle(13631183)
  End Sub

  ''' <summary>
  ''' Binds the grid, gives it an initial current-table query and maps each column index to the
  ''' matching select alias.
  ''' </summary>
  Private Sub InitGrid()
    'La datagrid
    MyList.List = Me.TDBGrid1
    TL = MyList.List
    MyList.MultipleSelect = True
    ' MakeReq here reads criteria controls already set in Load, and the current table is listed
    ' regardless of the option buttons.
    MyList.Req = GGC.MakeQueryUnicode(MakeReq(DallaBex.GDeclaration.EOrderWorkTable.EOWTCurrent))
    MyList.FontSize = 8
    MyList.Init(GGC.DSN, 10, 0.2)

    'Manage columns
    MyList.MapColumn(CODATE).DataField = "OrderDate"
    MyList.MapColumn(CODATE).Width = 1100
    MyList.MapColumn(CODATE).Alignment = 2
    ' This NumberFormat value sends cell display through TDBGrid1_FormatText, which handles
    ' exactly the two date columns and the amount column set this way.
    MyList.MapColumn(CODATE).NumberFormat = "FormatText Event"

    MyList.MapColumn(COCODE).DataField = "OCode"
    MyList.MapColumn(COCODE).Width = 1500
    MyList.MapColumn(COCODE).Alignment = 2
    MyList.MapColumn(COROOT).DataField = ("Label")
    MyList.MapColumn(COROOT).Width = 1200

    MyList.MapColumn(CCCode).DataField = "CCode"
    MyList.MapColumn(CCCode).Width = 1000
    MyList.MapColumn(CCCode).Alignment = 2

    MyList.MapColumn(CCNAME).DataField = "Name"
    MyList.MapColumn(CCNAME).Width = 1600

    MyList.MapColumn(COEXTREF).DataField = "ExternalRef"
    MyList.MapColumn(COEXTREF).Width = 950
    MyList.MapColumn(COEXTREF).Alignment = 1

    MyList.MapColumn(CBDATE).DataField = "ExpectedSaleDate"
    MyList.MapColumn(CBDATE).Width = 1100
    MyList.MapColumn(CBDATE).Alignment = 2
    MyList.MapColumn(CBDATE).NumberFormat = "FormatText Event"

    MyList.MapColumn(CSCDM).DataField = "SCDM"
    MyList.MapColumn(CSCDM).Width = 600

    MyList.MapColumn(CSHOME).DataField = "SendToHome"
    MyList.MapColumn(CSHOME).Width = 600
    MyList.MapColumn(CSHOME).Alignment = 2
    ' SendToHome is shown as a checkbox instead of its raw value.
    Me.TL.Columns(CSHOME).ValueItems.Presentation = C1.Win.C1TrueDBGrid.PresentationEnum.CheckBox

    MyList.MapColumn(CAMOUNT).DataField = "TotalAmount"
    MyList.MapColumn(CAMOUNT).Width = 1000
    MyList.MapColumn(CAMOUNT).Alignment = 1
    MyList.MapColumn(CAMOUNT).NumberFormat = "FormatText Event"
  End Sub

  ''' <summary>
  ''' Sets the localized text of labels, column captions, options and buttons; cmdPayment and
  ''' cmdBalance get tooltips only, and the delete caption is later replaced by UpdateContext
  ''' according to the table.
  ''' </summary>
  Private Sub LoadMessage()
    'Display all string in current party according to select language
    Me.fraSelect.Text = MMessage.FindMessage(0, ELabel.EfraSelect)

    Me.lblOrder.Text = MMessage.FindMessage(0, ELabel.EOrder)
    Me.lblOrderCode.Text = MMessage.FindMessage(0, ELabel.EOrderCode)
    Me.lblOrderRoot.Text = MMessage.FindMessage(0, ELabel.EOrderRoot)
    Me.lblBefore.Text = MMessage.FindMessage(0, ELabel.EBefore)
    Me.lblSaleCDM.Text = MMessage.FindMessage(0, ELabel.ESaleCDM)
    Me.lblClient.Text = MMessage.FindMessage(0, ELabel.EClient)
    Me.lblName.Text = MMessage.FindMessage(0, ELabel.EClientName)
    Me.lblAdvanced.Text = MMessage.FindMessage(0, ELabel.ElblAdvanced)

    Me.TL.Columns(CODATE).Caption = MMessage.FindMessage(0, ELabel.EColOrderDate)
    Me.TL.Columns(COCODE).Caption = MMessage.FindMessage(0, ELabel.EColOrderCode)
    Me.TL.Columns(COROOT).Caption = MMessage.FindMessage(0, ELabel.EColOrderRoot)
    Me.TL.Columns(CCCode).Caption = MMessage.FindMessage(0, ELabel.EColClientCode)
    Me.TL.Columns(CCNAME).Caption = MMessage.FindMessage(0, ELabel.EColClientName)
    Me.TL.Columns(COEXTREF).Caption = MMessage.FindMessage(0, ELabel.EColExternalRef)
    Me.TL.Columns(CBDATE).Caption = MMessage.FindMessage(0, ELabel.EColBeforeDate)
    Me.TL.Columns(CSCDM).Caption = MMessage.FindMessage(0, ELabel.EColSaleCDM)
    Me.TL.Columns(CSHOME).Caption = MMessage.FindMessage(0, ELabel.EColSaleToHome)
    Me.TL.Columns(CAMOUNT).Caption = MMessage.FindMessage(0, ELabel.EColTotalAmount)

    Me.lblTurnover.Text = MMessage.FindMessage(0, ELabel.ElblTurnover)

    Me.optCurrent.Text = MMessage.FindMessage(0, ELabel.EoptCurrent)
    Me.optCancel.Text = MMessage.FindMessage(0, ELabel.EoptCancel)
    Me.optEdit.Text = MMessage.FindMessage(0, ELabel.EoptEdit)
    Me.optArchive.Text = MMessage.FindMessage(0, ELabel.EoptArchive)
    Me.OptQuote.Text = MMessage.FindMessage(0, ELabel.EoptQuote)
    Me.optOrder.Text = MMessage.FindMessage(0, ELabel.EoptOrder)

    Me.cmdNew.Text = MMessage.FindMessage(0, ELabel.EcmdNew)
    Me.cmdOpen.Text = MMessage.FindMessage(0, ELabel.EcmdOpen)
    Me.cmdDelete.Text = MMessage.FindMessage(0, ELabel.EcmdDelete)
    Me.cmdEdit.Text = MMessage.FindMessage(0, ELabel.EcmdEdit)
    Me.cmdPrint.Text = MMessage.FindMessage(0, ELabel.ECmdPrint)
    Me.cmdClose.Text = MMessage.FindMessage(0, ELabel.EcmdClose)
    ToolTip1.SetToolTip(Me.cmdPayment, MMessage.FindMessage(0, ELabel.EcmdPayment))
    ToolTip1.SetToolTip(Me.cmdBalance, MMessage.FindMessage(0, ELabel.EcmdBalance))

    Me.cmdList.Text = MMessage.FindMessage(0, ELabel.EcmdList)
    Me.cmdClean.Text = MMessage.FindMessage(0, ELabel.EcmdClean)
  End Sub

  ''' <summary>
  ''' Points the limit selector at the Limit rows of the company for CriteriaType, showing code plus
  ''' label and binding the code.
  ''' </summary>
  Private Sub loadGSelLimit()
    Dim mySQL As String

    mySQL = "SELECT LTRIM(RTRIM(Code)) AS SCode,"
    mySQL = mySQL & "LTRIM(RTRIM(Code)) + ' ' +LTRIM(RTRIM(Label)) AS SLabel"
    mySQL = mySQL & " FROM Limit"
    mySQL = mySQL & " WHERE CompanyCode" & GGC.CompanyCode.VBtoSQLEgal
    mySQL = mySQL & " AND CriteriaTypeCode=" & CType(CriteriaType, String)

    GSelLimit.DSN = GGC.DSN
    GSelLimit.SQL = GGC.MakeQueryUnicode(mySQL)
    GSelLimit.CodeField = "SCode"
    GSelLimit.LabelField = "SLabel"
  End Sub

  ''' <summary>
  ''' Reloads the grid, shows row count plus TableMessage in the status bar, recomputes the turnover
  ''' for the same filters, and restores the row position saved when the form was last closed.
  ''' </summary>
  Private Sub RefreshList()
    On Error Resume Next
    MyList.Refresh()

    GWGCI.DisplayStatusBar(CType(MyList.RowCount, String) & " " & TableMessage)

    ' From here errors are no longer ignored, so a turnover failure reaches the caller.
    On Error GoTo 0

    ' WhereClause(True, True) starts with WHERE and leaves out every SO reference, so it does not
    ' depend on the listing's FROM list; it also reapplies the EmptyCriteria side effects.
    lblTurnoverValue.Text = GWGCI.UpdateTurnover(GDeclaration.EWorkTable.EWTOrder, OrderTable, (WhereClause(True, True)), myLimit.queryConcerningTheOrderSales)

    'To position the cell on the last saved row
    If MyList.RowCount > 0 Then
      ' GetCurRows(0) holds the bookmark stored by SaveCurRows in Closing; empty means nothing
      ' saved and the first row is used.
      If GWGCI.GetCurRows(0) = "" Then
        TL.MoveFirst()
      Else
        On Error GoTo Turn
        ' Moves zero rows from the saved bookmark, i.e. onto that row; a conversion or move error
        ' jumps to Turn.
        TL.MoveRelative(0, CInt(GWGCI.GetCurRows(0)))
      End If
    End If

    Exit Sub
Turn:
    ' When the saved position cannot be reached, the grid steps one row back instead.
    TL.MovePrevious()
  End Sub

  ''' <summary>
  ''' Lets other windows rerun the listing after filling the client fields.
  ''' </summary>
  Public Sub RefreshFind()
    'Change .code parameter by a click on the list button
    cmdList_Click(cmdList, New System.EventArgs())
  End Sub

  ''' <summary>
  ''' Open and Print need a visible row, at most one selected row and update rights; the other
  ''' buttons depend on the work table and on cashier rights named by string.
  ''' </summary>
  Private Sub UpdateContext()
    cmdOpen.Enabled = (TL.VisibleRows > 0) And (MyList.SelBookmarks.Count < 2) And GWGCI.AllowUpd
    cmdPrint.Enabled = cmdOpen.Enabled

    ' New event added, Full list where no existing orders to display and
    ' Full list where there is at least one order (selected row)
    If (TL.VisibleRows = 0) And GWGCI.AllowUpd Then
      On Error Resume Next
      cmdNew.Focus()
      On Error GoTo 0
    End If

    If (TL.VisibleRows > 0) Then
      On Error Resume Next
      cmdOpen.Focus()
      On Error GoTo 0
    End If

    ' With Open disabled, Enter goes to New; otherwise the accept button set by a criteria control
    ' stays.
    If Not (cmdOpen.Enabled) Then
      Me.AcceptButton = Me.cmdNew
    End If

    Select Case OrderTable
      Case (DallaBex.GDeclaration.EOrderWorkTable.EOWTCurrent) 'List of Current Orders & Edition
        ' In the current table Edit allows several selected rows; in the edit table below it needs
        ' a single selection.
        Me.cmdEdit.Enabled = Me.PrintEnabled And (WindowMode = 0) And (TL.VisibleRows > 0) And GWGCI.AllowUpd And GWGCI.SCashier.Allow("SCRMOMEditTicket")
        Me.cmdDelete.Enabled = (TL.VisibleRows > 0) And GWGCI.AllowUpd And GWGCI.SCashier.Allow("SCRMOMDeleteOrder")
        Me.cmdNew.Enabled = (GWGCI.AllowUpd) And GWGCI.SCashier.Allow("SCRMOMCreateUpdateTicket")
        Me.cmdPayment.Enabled = (GWGCI.AllowUpd) And GWGCI.SCashier.Allow("SCRMOMCreateUpdatePayment")
        Me.cmdDelete.Text = MMessage.FindMessage(0, ELabel.EcmdDelete)
      Case DallaBex.GDeclaration.EOrderWorkTable.EOWTEdit
        Me.cmdEdit.Enabled = Me.PrintEnabled And (WindowMode = 0) And (TL.VisibleRows > 0) And (MyList.SelBookmarks.Count < 2) And GWGCI.AllowUpd And GWGCI.SCashier.Allow("SCRMOMEditTicket")
        Me.cmdDelete.Enabled = (WindowMode = 0) And (TL.VisibleRows > 0) And GWGCI.AllowUpd And GWGCI.SCashier.Allow("SCRMOMDeleteOrder")
        Me.cmdNew.Enabled = False
        Me.cmdPayment.Enabled = (GWGCI.AllowUpd) And GWGCI.SCashier.Allow("SCRMOMCreateUpdatePayment")
        ' In the edit table the delete button records a cancel reason, so its caption changes to
        ' cancel.
        Me.cmdDelete.Text = MMessage.FindMessage(0, ELabel.EcmdCancel)
      Case DallaBex.GDeclaration.EOrderWorkTable.EOWTCancel 'List of Cancelled Orders
        Me.cmdEdit.Enabled = False
        Me.cmdDelete.Enabled = (TL.VisibleRows > 0) And GWGCI.AllowUpd And GWGCI.SCashier.Allow("SCRMOMDeleteOrder")
        Me.cmdNew.Enabled = False
        Me.cmdPayment.Enabled = False
        Me.cmdDelete.Text = MMessage.FindMessage(0, ELabel.EcmdDelete)

      Case DallaBex.GDeclaration.EOrderWorkTable.EOWTArchive 'List of Archived Orders
        Me.cmdEdit.Enabled = False
        Me.cmdDelete.Enabled = (TL.VisibleRows > 0) And GWGCI.AllowUpd And GWGCI.SCashier.Allow("SCRMOMDeleteOrder")
        Me.cmdNew.Enabled = False
        Me.cmdPayment.Enabled = False
        Me.cmdDelete.Text = MMessage.FindMessage(0, ELabel.EcmdDelete)

    End Select
  End Sub

  ''' <summary>
  ''' Stores row count and current bookmark so RefreshList can return to this row next time the list
  ''' opens.
  ''' </summary>
  Private Sub frmOrderList_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    On Error Resume Next
    GWGCI.SaveCurRows(0, MyList.RowCount, CStr(TL.Bookmark))
  End Sub

  ''' <summary>
  ''' Closes the data connections of the combos and clears the status bar; errors during shutdown
  ''' are ignored.
  ''' </summary>
  Private Sub frmOrderList_Closed(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed

    On Error Resume Next
    GEcboOrderCrit.GConnectClose()
    GEcboBeforeCrit.GConnectClose()

    ' To avoid an unexpected combos disconnection
    If Me Is Nothing OrElse Me.IsDisposed Then
      GcboStatus.GConnectClose()
      GcboSaleCDM.GConnectClose()
    End If

    GEcboSendToHome.GConnectClose()
    GSelLimit.GConnectClose()

    GWGCI.DisplayStatusBar("")
    On Error GoTo 0
  End Sub

  ''' <summary>
  ''' Sets the language, database and domain of the operator combos and the send-to-home combo, and
  ''' the SQL sources of the status and cash desk model combos.
  ''' </summary>
  Private Sub criteriaLoadCombo()
    Dim mySQL As String

    Me.GEcboOrderCrit.Language = GBasicGBGlobal_definst.GB.Language
    Me.GEcboOrderCrit.DatabaseName = GWGCI.MDataBaseName
    Me.GEcboOrderCrit.Domain = CType(GBasic.GDeclaration.EComboDomain.EDMEgal, String)
    ' Both operator combos start at ETEmpty, the value cmdClean restores.
    Me.GEcboOrderCrit.BoundText = CType(GBasic.GDeclaration.ECriteriaType.ETEmpty, String)

    Me.GEcboBeforeCrit.Language = GBasicGBGlobal_definst.GB.Language
    Me.GEcboBeforeCrit.DatabaseName = GWGCI.MDataBaseName
    Me.GEcboBeforeCrit.Domain = CType(GBasic.GDeclaration.EComboDomain.EDMEgal, String)
    Me.GEcboBeforeCrit.BoundText = CType(GBasic.GDeclaration.ECriteriaType.ETEmpty, String)

    'InfoList combo : Order status list
    mySQL = "SELECT LTRIM(RTRIM(Code)) AS LCode,LTRIM(RTRIM(Label)) AS LLabel"
    mySQL = mySQL & " FROM tmpInfoLabel"
    mySQL = mySQL & " WHERE CompanyCode" & GGC.CompanyCode.VBtoSQLEgal
    mySQL = mySQL & " AND InfoList_Code" & GGC.CConfig.OrderStatusList.VBtoSQLEgal
    mySQL = mySQL & " AND InfoType=" & CType(0, String)
    ' The UNION adds a row with a space code and empty label so the status combo offers a blank
    ' choice.
    mySQL = mySQL & " UNION SELECT ' ' AS LCode, '' AS LLabel"
    mySQL = mySQL & " FROM tmpInfoLabel"
    mySQL = mySQL & " ORDER BY LCode"

    Me.GcboStatus.DSN = GGC.DSN
    Me.GcboStatus.SQL = GGC.MakeQueryUnicode(mySQL)
    Me.GcboStatus.BoundColumn = "LCode"
    Me.GcboStatus.ListField = "LLabel"

    'CashDeskModel combo : sale cash desk model
    mySQL = "SELECT LTRIM(RTRIM(Code)) AS LCode, "
    mySQL = mySQL & "LTRIM(RTRIM(Code))+' '+LTRIM(RTRIM(Label)) AS LLabel"
    mySQL = mySQL & " FROM CashDeskModel"
    mySQL = mySQL & " WHERE CompanyCode" & GGC.CompanyCode.VBtoSQLEgal
    Me.GcboSaleCDM.DSN = GD.DSN
    Me.GcboSaleCDM.SQL = mySQL
    Me.GcboSaleCDM.BoundColumn = "LCode"
    Me.GcboSaleCDM.ListField = "LLabel"

    'Sendto Home
    Me.GEcboSendToHome.Language = GBasicGBGlobal_definst.GB.Language
    Me.GEcboSendToHome.DatabaseName = GWGCI.MDataBaseName
    Me.GEcboSendToHome.Domain = CType(GBasic.GDeclaration.EComboDomain.EDMInfoDeviceModel, String)
    Me.GEcboSendToHome.BoundText = ""
  End Sub

  ''' <summary>
  ''' Routes the Enter key to the list button while this combo is active.
  ''' </summary>
  Private Sub GEcboSendToHome_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GEcboSendToHome.Enter
    Me.AcceptButton = Me.cmdList
  End Sub

  ''' <summary>
  ''' Focus moves to the list button only when a send-to-home value was chosen.
  ''' </summary>
  Private Sub GEcboSendToHome_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GEcboSendToHome.Leave

    On Error Resume Next
    If (GEcboSendToHome.BoundText <> "") Then
      cmdList.Focus()
    End If
  End Sub

  ''' <summary>
  ''' Opens the limit list in select mode with myCode as the holder for the chosen code, then
  ''' applies that code to the selector.
  ''' </summary>
  Private Sub GSelLimit_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelLimit.ButtonClick
    Dim myCode As New GBasic.GBString

    'PB=  limit selection with limit form, notice the 'last but one' row in the code list
    frmLimitList.CodeSelected = myCode
    frmLimitList.GSelect = True
    GWGCI.ShowLimitList(GGC.CompanyCode, GWGCI.AllowUpd, DallaBex.GDeclaration.ERefCriteriaType.ERCTOrder)
    ' Reloaded after the dialog so limits created or changed there appear in the selector.
    Call loadGSelLimit()

    'To avoid the last but one row in the limit list
    If (myCode.Value <> "") Then
      GSelLimit.Code = Trim(myCode.Value)
    End If
  End Sub

  ''' <summary>
  ''' With a limit chosen, the criteria frame is disabled because the limit replaces the form
  ''' criteria; clearing the code enables it again.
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
  ''' Shows the details of the selected limit; the local myLimit keeps the form's listing limit
  ''' untouched.
  ''' </summary>
  Private Sub GSelLimit_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelLimit.DblClick
    Dim myLimit As New GLimit
    Dim bFound As Boolean

    If GSelLimit.Code <> "" Then
      Me.Cursor = Cursors.WaitCursor
      myLimit.Code.Value = GSelLimit.Code
      bFound = myLimit.Find(GGC.CompanyCode, myLimit.Code, DallaBex.GDeclaration.ERefCriteriaType.ERCTOrder)
      If bFound Then
        GWGCI.ShowLimit(myLimit)
      End If
      Me.Cursor = Cursors.Default
      If Not (bFound) Then
        GErrorMessage.Display(GGC.Error, True, "", "", Nothing)
      End If
    End If
  End Sub

  Private Sub GSelLimit_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelLimit.Enter
    Me.AcceptButton = Me.cmdList
  End Sub

  Private Sub GSelLimit_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelLimit.Leave

    On Error Resume Next
    If GSelLimit.Code <> "" Then
      cmdList.Focus()
    End If
  End Sub

  ''' <summary>
  ''' Either date field's change handler sets cmdList.Enabled, so the last edited one decides; e.g.
  ''' an invalid order date followed by a valid before date enables the list button again.
  ''' </summary>
  Private Sub mskBeforeDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskBeforeDate.Change
    cmdList.Enabled = GU.IsFieldValid(GU.IsDateFieldValid(mskBeforeDate.Text) Or mskBeforeDate.Text = GU.NODATE, Me.lblBefore)
  End Sub

  ''' <summary>
  ''' Routes the Enter key to the list button while the date field is active.
  ''' </summary>
  Private Sub mskBeforeDate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskBeforeDate.Enter
    Me.AcceptButton = Me.cmdList
  End Sub

  Private Sub mskClientCode_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskClientCode.Enter
    Me.AcceptButton = Me.cmdList
  End Sub

  ''' <summary>
  ''' Focus moves to the list button only when a client code was typed.
  ''' </summary>
  Private Sub mskClientCode_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskClientCode.Leave

    On Error Resume Next
    If mskClientCode.Text <> "" Then
      cmdList.Focus()
    End If
  End Sub

  Private Sub mskClientName_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskClientName.Enter
    Me.AcceptButton = Me.cmdList
  End Sub

  ''' <summary>
  ''' Focus moves to the list button only when a client name was typed.
  ''' </summary>
  Private Sub mskClientName_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskClientName.Leave

    On Error Resume Next
    If mskClientName.Text <> "" Then
      cmdList.Focus()
    End If
  End Sub

  Private Sub mskOrderCode_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskOrderCode.Enter
    Me.AcceptButton = Me.cmdList
  End Sub

  ''' <summary>
  ''' Focus moves to the list button only when an order code was typed.
  ''' </summary>
  Private Sub mskOrderCode_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskOrderCode.Leave

    On Error Resume Next
    If (mskOrderCode.Text <> "") Then
      cmdList.Focus()
    End If
  End Sub

  ''' <summary>
  ''' A field is accepted when it holds a valid date or exactly GU.NODATE; anything else disables
  ''' listing.
  ''' </summary>
  Private Sub mskOrderDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskOrderDate.Change
    cmdList.Enabled = GU.IsFieldValid(GU.IsDateFieldValid(mskOrderDate.Text) Or mskOrderDate.Text = GU.NODATE, Me.lblOrder)
  End Sub

  Private Sub mskOrderDate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskOrderDate.Enter
    Me.AcceptButton = Me.cmdList
  End Sub

  ''' <summary>
  ''' Switching between radio buttons raises CheckedChanged on the one unchecked and on the one
  ''' checked, so DisplayStatusAndType runs for each.
  ''' </summary>
  Private Sub optArchive_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optArchive.CheckedChanged
    DisplayStatusAndType()
  End Sub

  Private Sub optCancel_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optCancel.CheckedChanged
    DisplayStatusAndType()
  End Sub

  Private Sub optCurrent_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optCurrent.CheckedChanged
    DisplayStatusAndType()
  End Sub

  Private Sub optEdit_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optEdit.CheckedChanged
    DisplayStatusAndType()
  End Sub

  ''' <summary>
  ''' In order-list model mode a double click opens the order. In mode 0 it loads the row's order
  ''' and client into GGC; the form closes when the client is found and a reprint or open flag is
  ''' set, otherwise it opens orders of the edit, cancel and archive tables and closes for the
  ''' current table.
  ''' </summary>
  Private Sub TDBGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TDBGrid1.DoubleClick
    Dim myOrderCode As New GBasic.GBString
    Dim myClientCode As New GBasic.GBString

    'Return the GetList base one ORDER
    If ((cmdOpen.Enabled = True) And (TL.VisibleRows > 0)) Then
      Select Case WindowMode
        Case DallaBex.GDeclaration.ECallMode.ECMOrderListModel
          'Return to GetList
          cmdOpen_Click(cmdOpen, New System.EventArgs())
          Exit Sub
        Case 0
          myOrderCode.Value = TL.Columns.Item(COCODE).Text
          myClientCode.Value = TL.Columns.Item(CCCode).Text
          GGC.Order = New GOrder
          GGC.Order.Find(OrderTable, GGC.CompanyCode, myOrderCode)
          GGC.Client = New GClient
          ' And does not short-circuit, so FindClient runs and fills GGC.Client even when neither
          ' flag is set.
          If GGC.FindClient(GGC.CompanyCode, myClientCode, GGC.Client) And (GGC.DelPrintOrder Or GGC.OpenOrder) Then
            'Selected record is one order to be re-printed, so quit
            'the order list and change the client
            Me.Close()
            Exit Sub
          End If

          'Updating or creating order
          If (optEdit.Checked = True Or optCancel.Checked = True Or optArchive.Checked = True) Then
            cmdOpen_Click(cmdOpen, New System.EventArgs())
          Else
            Me.Close()
          End If
      End Select
    End If
  End Sub

  ''' <summary>
  ''' Formats the two date columns and the amount column: the null-date text becomes empty,
  ''' parseable dates are rewritten through GBDate, and amounts use the main currency format.
  ''' </summary>
  Private Sub TDBGrid1_FormatText(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles TDBGrid1.FormatText
    Dim myDate As New GBDate
    myDate.SetDateNull()

    'For date
    If eventArgs.ColIndex = CODATE Or eventArgs.ColIndex = CBDATE Then
      ' SetDateNull gives the null date value, and a cell whose text equals it is blanked.
      If (eventArgs.Value = CStr(myDate.Value)) Then
        eventArgs.Value = ""
      End If
      Dim myOutDate As New GBasic.GBDate
      ' TryParse writes into myOutDate.Value because VB copies a ByRef property argument back
      ' after the call.
      If System.DateTime.TryParse(eventArgs.Value, myOutDate.Value) Then
        eventArgs.Value = myOutDate.DateFormatString
        If (myOutDate.DateIsNull) Then
          eventArgs.Value = String.Empty
        End If
      End If
    End If

    If eventArgs.ColIndex = CAMOUNT Then
      eventArgs.Value = GD.MainCurrency.FormatCurrency(eventArgs.Value, True)
    End If
  End Sub

  ''' <summary>
  ''' Re-sorts on the clicked column; clicking the same column again flips the direction, e.g. two
  ''' clicks on the amount header give ASC then DESC. Invalid typed dates stop the click, because
  ''' building the query would fail converting them.
  ''' </summary>
  Private Sub TDBGrid1_HeadClick(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
    If (Trim(mskOrderDate.Text) <> "") And (mskOrderDate.Text <> GU.NODATE) And Not IsDate(Trim(mskOrderDate.Text)) Then Exit Sub
    If (Trim(mskBeforeDate.Text) <> "") And (mskBeforeDate.Text <> GU.NODATE) And Not IsDate(Trim(mskBeforeDate.Text)) Then Exit Sub
    Me.Cursor = Cursors.WaitCursor
    If (eventArgs.ColIndex = ColOrder) Then
      DescOrder = Not (DescOrder)
    Else
      DescOrder = False
    End If
    ColOrder = eventArgs.ColIndex
    displayOrders(OrderTable)
    Me.Cursor = Cursors.Default
  End Sub

  Private Sub TDBGrid1_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
    'We enter in this method even if we have in the grid, so we have to check that values aren't equal to -1
    'So we check the first RowIndex
    'If criteria are empty and all records match for the update, so no update
    If eventArgs.LastRow > 0 And Not (EmptyCriteria) Then
      UpdateContext()
    End If
  End Sub

  ''' <summary>
  ''' Returns the shared filter text: company, client join, quote flag, the two dates and then the
  ''' limit or form criteria. It starts with WHERE when MakeReq added no status join or when the
  ''' optional flag is True, otherwise with AND; inside, the name RefreshList means the parameter,
  ''' not the method.
  ''' </summary>
  Private Function WhereClause(ByVal forSum As Boolean, Optional ByRef RefreshList As Boolean = False) As String
    Dim myCls As String
    Dim myDate As New GBDate

    myCls = String.Empty
    If GGC.InfoListItemIsEmpty(GGC.CConfig.OrderStatusList) Or RefreshList = True Then
      myCls = myCls & " WHERE "
    Else
      myCls = myCls & " AND "
    End If

    myCls = myCls & "O.CompanyCode" & GGC.CompanyCode.VBtoSQLEgal
    myCls = myCls & " AND O.CompanyCode=C.CompanyCode"
    ' For the turnover sum only the order's own client is joined and SO is not referenced; the
    ' listing also accepts the client of an SO order and joins SO to the order.
    If forSum Then
      myCls = myCls & " AND O.Client_Code=C.Code"
    Else
      myCls = myCls & " AND (O.Client_Code=C.Code OR SO.Client_Code=C.Code)"
      myCls = myCls & " AND O.CompanyCode=SO.CompanyCode AND O.Code=SO.Order_Code"
    End If

    ' Keeps orders and quotes apart according to the quote option.
    myCls = myCls & " AND O.IsQuote=" & New GBBoolean(OptQuote.Checked).VBtoSQL(GGC.BaseType)

    'Order date
    If (Trim(mskOrderDate.Text) <> "") And ((mskOrderDate.Text <> GU.NODATE)) Then
      EmptyCriteria = False
      myDate.Value = CType(Trim(mskOrderDate.Text), Date)
      myCls = myCls & " AND O.OrderDate "

      myCls = myCls & GWGCI.CriteriaChoiced(CType(GEcboOrderCrit.BoundText, Short)) & myDate.DateVBtoSQL(GGC.BaseType)
    End If

    'Expected sale date before
    If (Trim(mskBeforeDate.Text) <> "") And ((mskBeforeDate.Text <> GU.NODATE)) Then
      EmptyCriteria = False
      myDate.Value = CType(Trim(mskBeforeDate.Text), Date)
      myCls = myCls & " AND O.ExpectedSaleDate "

      myCls = myCls & GWGCI.CriteriaChoiced(CType(GEcboBeforeCrit.BoundText, Short)) & myDate.DateVBtoSQL(GGC.BaseType)
    End If

    If AdvancedCriteria Then
      'Criteria from Advanced Limit table
      myCls = myCls & SelectAdvancedCriteria()
    Else
      'Criteria from Criteria form
      myCls = myCls & SelectCriteria()
    End If

    'Return the critriea
    Return (myCls)
  End Function

  ''' <summary>
  ''' Appends one LIKE-style condition per filled control, each value passed through
  ''' TranslateLikeCriteria first; every appended condition clears EmptyCriteria.
  ''' </summary>
  Private Function SelectCriteria() As String
    Dim myCls As String
    Dim myTmp As New GBString
    Dim myValue As New GBInteger
    Dim bFind As New GBBoolean

    myCls = ""
    myTmp.Value = ""

    'WARNING: we have to do that test before EmptyCriteria is turn to False
    If EmptyAll() Then
      ' With every control empty, "*" replaces the order code so an order-code condition is still
      ' appended and EmptyCriteria is cleared.
      myTmp.Value = "*"
    End If

    'Order code
    If (mskOrderCode.Text <> "") Or (myTmp.Value = "*") Then
      EmptyCriteria = False

      If (myTmp.Value <> "*") Then
        myTmp.Value = mskOrderCode.Text
      End If

      myTmp.Value = myTmp.TranslateLikeCriteria(False)
      myCls = myCls & " AND " & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "O.Code", myTmp.Value, False)
    End If

    'Status list
    If (GcboStatus.BoundText <> "") Then
      EmptyCriteria = False
      myTmp.Value = GcboStatus.Text
      myTmp.Value = myTmp.TranslateLikeCriteria(False)
      myCls = myCls & " AND " & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "O.Status_ListCode", myTmp.Value, False)
    End If

    'Sale cash desk model ref
    If (GcboSaleCDM.Text <> "") Then
      EmptyCriteria = False
      myTmp.Value = GcboSaleCDM.Text
      myTmp.Value = myTmp.TranslateLikeCriteria(False)
      myCls = myCls & " AND " & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "O.SaleCashDeskModel", myTmp.Value, False)
    End If

    'Send directly to home ?
    If (GEcboSendToHome.BoundText <> "") Then
      EmptyCriteria = False
      ' A bound value of 0 filters on SendToHome true and any other value on false; e.g. "0" gives
      ' O.SendToHome true, "1" gives false.
      bFind.Value = IIf(CType(GEcboSendToHome.BoundText, Double) = 0, True, False)
      myCls = myCls & " AND O.SendToHome=" & bFind.VBtoSQL(GGC.BaseType)
    End If

    'Client code
    If (mskClientCode.Text <> "") Then
      EmptyCriteria = False
      myTmp.Value = mskClientCode.Text
      myTmp.Value = myTmp.TranslateLikeCriteria(False)
      myCls = myCls & " AND " & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "C.Code", myTmp.Value, False)
    End If

    'Client name
    If (mskClientName.Text <> "") Then
      EmptyCriteria = False
      myTmp.Value = mskClientName.Text
      myTmp.Value = myTmp.TranslateLikeCriteria(False)
      myCls = myCls & " AND " & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "C.Name", myTmp.Value, False)
    End If

    'Returned the selected criteria
    SelectCriteria = myCls
  End Function

  ''' <summary>
  ''' Concatenates the fragments myLimit builds for each order field of the limit, plus product and
  ''' summed-order conditions on SO; EmptyCriteria is cleared unconditionally, so a found limit
  ''' always produces a query.
  ''' </summary>
  Private Function SelectAdvancedCriteria() As String
    Dim mySQL As String
    Dim SO As New GSOOrder

    EmptyCriteria = False
    myLimit.GetAllCriteria()   'THERE WAS PROBLEM OTHER WISE WITH GET METHOD

    'AND   O                       
    mySQL = myLimit.MakeQueryLimit(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAOrderCode, "O.Code")
    mySQL = mySQL & myLimit.MakeQueryLimitBoolean(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCASendToHome, "O.SendToHome")
    mySQL = mySQL & myLimit.MakeQueryLimitWithNull(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAOrderSource, "O.OrderSource_ListCode", True)
    mySQL = mySQL & myLimit.MakeQueryLimitWithNull(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAOrderStatus, "O.Status_ListCode", True)
    mySQL = mySQL & myLimit.MakeQueryLimitWithNull(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCASaleCDM, "O.SaleCashDeskModel", False)
    mySQL = mySQL & myLimit.MakeQueryLimitNumeric(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAExpectedSale, "O.ExpectedSaleDate", GGC.BaseType)
    mySQL = mySQL & myLimit.MakeQueryLimitNumeric(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAOrderRecord, "O.InsertDate", GGC.BaseType)
    mySQL = mySQL & myLimit.MakeQueryLimitNumeric(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAOrderDate, "O.OrderDate", GGC.BaseType)
    mySQL = mySQL & myLimit.MakeQueryLimitNumeric(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAOrderEdition, "O.EditionDate", GGC.BaseType)
    mySQL = mySQL & myLimit.MakeQueryLimitNumeric(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAExpectedSale, "O.ExpectedSaleDate", GGC.BaseType)
    mySQL = mySQL & myLimit.MakeQueryLimitWithNull(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAOrderCancelReason, "O.CancelReason_ListCode", True)
    mySQL = mySQL & myLimit.MakeQueryLimitNumeric(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAOrderCancel, "O.CancelDate", GGC.BaseType)
    mySQL = mySQL & myLimit.MakeQueryLimitWithNull(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAOrderExternalRef, "O.ExternalRef", False)
    mySQL = mySQL & myLimit.MakeQueryLimit(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAOrderClientCode, "O.Client_Code") 'Client   
    mySQL = mySQL & myLimit.MakeQueryLimitNumeric(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAOrderExpiry, "O.ExpiryDate", GGC.BaseType)
    ' Built on the SO alias, which the listing queries add to their FROM list.
    mySQL = mySQL & myLimit.MakeQueryTicketLimit("SO") 'Product code
    mySQL = mySQL & myLimit.MakeQueryLimitSum(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCASummonOrders, SO.GetTableName(OrderTable), "SO.Order_Code", False)

    SelectAdvancedCriteria = mySQL
  End Function

  ''' <summary>
  ''' Selection changes alter the selected-row count that gates Open, Print and Edit.
  ''' </summary>
  Private Sub TDBGrid1_SelChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
    'Update context
    UpdateContext()
  End Sub

  ''' <summary>
  ''' Shows the checked quote/order option and the table being listed in blue, and the checked
  ''' options in bold; the table options' color follows OrderTable while their font follows Checked.
  ''' </summary>
  Private Sub ChangeColor()
    Dim ColorOrder As Color

    If _boldFont Is Nothing Then
      _boldFont = New Font("Tahoma", 12, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
      _regularFont = New Font("Tahoma", 12, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
    End If

    ColorOrder = Color.Blue

    OptQuote.ForeColor = (IIf(OptQuote.Checked = True, ColorOrder, Color.Black))
    optOrder.ForeColor = IIf(optOrder.Checked = True, ColorOrder, Color.Black)

    OptQuote.Font = (IIf(OptQuote.Checked = True, _boldFont, _regularFont))
    optOrder.Font = (IIf(optOrder.Checked = True, _boldFont, _regularFont))


    optArchive.ForeColor = (IIf(OrderTable = DallaBex.GDeclaration.EOrderWorkTable.EOWTArchive, ColorOrder, Color.Black))
    optCancel.ForeColor = (IIf(OrderTable = DallaBex.GDeclaration.EOrderWorkTable.EOWTCancel, ColorOrder, Color.Black))
    optEdit.ForeColor = (IIf(OrderTable = DallaBex.GDeclaration.EOrderWorkTable.EOWTEdit, ColorOrder, Color.Black))
    optCurrent.ForeColor = (IIf(OrderTable = DallaBex.GDeclaration.EOrderWorkTable.EOWTCurrent, ColorOrder, Color.Black))

    optArchive.Font = (IIf(optArchive.Checked = True, _boldFont, _regularFont))
    optCancel.Font = (IIf(optCancel.Checked = True, _boldFont, _regularFont))
    optEdit.Font = (IIf(optEdit.Checked = True, _boldFont, _regularFont))
    optCurrent.Font = (IIf(optCurrent.Checked = True, _boldFont, _regularFont))
  End Sub

  ''' <summary>
  ''' Only the labels follow the flag; the inputs themselves are disabled through fraSel in the
  ''' caller.
  ''' </summary>
  Private Sub AllBlockCriteria(ByRef CEnabled As Boolean)
    Me.lblOrder.Enabled = CEnabled
    Me.lblOrderCode.Enabled = CEnabled
    Me.lblOrderRoot.Enabled = CEnabled
    Me.lblBefore.Enabled = CEnabled
    Me.lblSaleCDM.Enabled = CEnabled
    Me.lblClient.Enabled = CEnabled
    Me.lblName.Enabled = CEnabled
  End Sub

  ''' <summary>
  ''' True when every criteria control holds its cleared value, the dates GU.NODATE and the rest
  ''' empty, including the limit code.
  ''' </summary>
  Private Function EmptyAll() As Boolean
    Return mskOrderDate.Text = GU.NODATE And mskOrderCode.Text = "" And GcboStatus.BoundText = "" And mskBeforeDate.Text = GU.NODATE And GcboSaleCDM.BoundText = "" And mskClientCode.Text = "" And mskClientName.Text = "" And GEcboSendToHome.BoundText = "" And GSelLimit.Code = ""
  End Function

   ''' <summary>
   ''' Switching between orders and quotes relists through the same path as the table options.
   ''' </summary>
   Private Sub optOrder_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optOrder.CheckedChanged
    DisplayStatusAndType()

  End Sub
  Private Sub OptQuote_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles OptQuote.CheckedChanged
    DisplayStatusAndType()

  End Sub

  ''' <summary>
  ''' Chooses title, status text and OrderTable from the quote option and the checked table option;
  ''' if no table option is checked, OrderTable keeps its value. Then recolors the options and, once
  ''' loaded, lists again.
  ''' </summary>
  Private Sub DisplayStatusAndType()

    If OptQuote.Checked = True Then

      If optCurrent.Checked Then
        Me.Text = MMessage.FindMessage(0, ELabel.ECurrentQuoteTitle)
        TableMessage = MMessage.FindMessage(0, ELabel.ECurrentQuoteMess)
        OrderTable = DallaBex.GDeclaration.EOrderWorkTable.EOWTCurrent
      End If
      If optEdit.Checked Then
        Me.Text = MMessage.FindMessage(0, ELabel.EEditQuoteTitle)
        TableMessage = MMessage.FindMessage(0, ELabel.EEditQuoteMess)
        OrderTable = DallaBex.GDeclaration.EOrderWorkTable.EOWTEdit
      End If
      If optArchive.Checked Then
        Me.Text = MMessage.FindMessage(0, ELabel.EArchiveQuoteTitle)
        TableMessage = MMessage.FindMessage(0, ELabel.EArchiveQuoteMess)
        OrderTable = DallaBex.GDeclaration.EOrderWorkTable.EOWTArchive
      End If
      If optCancel.Checked Then
        Me.Text = MMessage.FindMessage(0, ELabel.ECancelQuoteTitle)
        TableMessage = MMessage.FindMessage(0, ELabel.ECancelQuoteMess)
        OrderTable = DallaBex.GDeclaration.EOrderWorkTable.EOWTCancel
      End If
    Else
      If optCurrent.Checked Then
        Me.Text = MMessage.FindMessage(0, ELabel.ECurrentTitle)
        TableMessage = MMessage.FindMessage(0, ELabel.ECurrentMess)
        OrderTable = DallaBex.GDeclaration.EOrderWorkTable.EOWTCurrent
      End If
      If optEdit.Checked Then
        Me.Text = MMessage.FindMessage(0, ELabel.EEditTitle)
        TableMessage = MMessage.FindMessage(0, ELabel.EEditMess)
        OrderTable = DallaBex.GDeclaration.EOrderWorkTable.EOWTEdit
      End If
      If optArchive.Checked Then
        Me.Text = MMessage.FindMessage(0, ELabel.EArchiveTitle)
        TableMessage = MMessage.FindMessage(0, ELabel.EArchiveMess)
        OrderTable = DallaBex.GDeclaration.EOrderWorkTable.EOWTArchive
      End If
      If optCancel.Checked Then
        Me.Text = MMessage.FindMessage(0, ELabel.ECancelTitle)
        TableMessage = MMessage.FindMessage(0, ELabel.ECancelMess)
        OrderTable = DallaBex.GDeclaration.EOrderWorkTable.EOWTCancel
      End If
    End If


    ChangeColor()

    ' Before bFormLoaded the grid is not bound yet, so only title and colors are updated.
    If bFormLoaded Then
      displayOrders(OrderTable)
      Me.Refresh()
      RefreshList()
      UpdateContext()
    End If
  End Sub

End Class
