' Lists the cash states that belong to one accounting date in a grid, so the user can tick the
' ones to send, and on close reports which kinds of rows were shown. Load fills captions and
' status texts from the message catalogue. LoadList then filters the global sent and unsent
' cash-state collections down to AccountingDate, copies them into the array X and binds X to the
' grid. Row colouring and checkbox edits both read X by grid row, and an accepted checkbox edit is
' written into the Nick flag of the matching cash-state object, which is how the selection reaches
' the caller. The caller reads State after the form closes.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class frmDateTransmission
	Inherits System.Windows.Forms.Form
#Region "Enumerations"
	''' <summary>
	''' Message numbers looked up in the EUIDDDateTransmission domain; each value is the key passed
	''' to FindMessage, so renumbering changes which text appears where.
	''' </summary>
	Private Enum Label
        EcmdClose = 0
		ECCASHIER = 1
		ECCASHDESK = 2
		ECCASHDESKMODEL = 3
		ECPOSITION = 4
		ECSTATUS = 5
		ECCASE = 6
		ETransmission = 7
		ENoTransmission = 8
        ETitleTransmit = 9
        EState = 10
		ESaleOp = 11
		EOrderOp = 12
		EPayOp = 13
		EDont = 14
        EResTransmit = 15
        EFraPos = 16
        EcmdTransmit = 17
        ENoConfig1 = 18
        ENoConfig2 = 19
        ELMessageTitle = 20
        ELMessage = 21
        ECode = 22
        ELPositions = 23
        ELTransmit = 24
        ELTransmitTitle = 25
	End Enum
#End Region
#Region "Declarations"
#Region "Constant"
	''' <summary>
	''' Column indexes shared by the grid and by X; they must follow the order of the AddColumn
	''' calls in LoadList: the checkbox first, then four strings, the position integer and the
	''' reference string.
	''' </summary>
	Const CCASE As Short = 0
	Const CSTATUS As Short = 1
	Const CCASHIER As Short = 2
	Const CCASHDESKMODEL As Short = 3
	Const CCASHDESK As Short = 4
	Const CPOSITION As Short = 5
	Const CREF As Short = 6
    '--------------------------------
    Const TOTRANS As Short = 0
    Const NOTRANS As Short = 1
#End Region
#Region "String"
    Private STransmission As String
    Private SNoTransmission As String
    Private STitleTransmit As String
    Private SState As String
    Private SSaleOp As String
    Private SOrderOp As String
    Private SPayOp As String
    Private SDont As String
    Private SResTransmission As String
#End Region
#Region "Boolean"
	Private Already As Boolean
#End Region
#Region "GCollectionGSCashState"
    ''' <summary>
    ''' Cash states for AccountingDate only: SCSOneDates comes from the unsent collection and
    ''' SCSTOneDates from the transmitted one. Both are read with 1-based Item indexes.
    ''' </summary>
    Private SCSOneDates As GSale.GCollectionGSCashState
    Private SCSTOneDates As GSale.GCollectionGSCashState
#End Region
#Region "Short"
	''' <summary>
	''' Nb counts unsent rows and NbT transmitted rows for the date; the grid holds the NbT rows
	''' first, then the Nb rows, and cmdClose_Click derives State from both.
	''' </summary>
	Dim Nb As Short
    Dim NbT As Short
#End Region
#Region "Array"
	Public X As GUI.GXArray
#End Region
#End Region
#Region "Properties"
#Region "Short"
	''' <summary>
	''' Result read by the caller after closing: 0 for no rows, 1 for both kinds, 2 for only
	''' transmitted rows or no AllCashStates collection, 3 for only unsent rows.
	''' </summary>
	Public State As Short
#End Region
#Region "AxfpCalendar"
    Public Cal As AxCalObjXLib.AxfpCalendar
#End Region
#Region "GBDate"
	Public AccountingDate As New GBasic.GBDate
#End Region
#Region "Boolean"
    Public bAllowSendAgain As Boolean
    Public bAllSelect As Boolean
#End Region
#End Region
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        ' Worked cases: Nb=0, NbT=0 gives 0; Nb=3, NbT=0 gives 3; Nb=0, NbT=2 makes Nb+NbT equal
        ' NbT and gives 2; Nb=2, NbT=1 gives 1. When AllCashStates is Nothing, any non-empty list
        ' gives 2.
        If NbT = 0 And Nb = 0 Then
            State = 0
            Me.Close()
        Else
            If Not GGlobal.MSendAD.AllCashStates Is Nothing Then
                If NbT = 0 Then
                    State = 3
                    Me.Close()
                ElseIf Nb + NbT = NbT Then
                    State = 2
                    Me.Close()
                Else
                    State = 1
                    Me.Close()
                End If
            Else
                State = 2
                Me.Close()
            End If
        End If
    End Sub
	''' <summary>
	''' The caller must set AccountingDate, bAllSelect and bAllowSendAgain before showing the form, because Load
	''' reads them.
	''' </summary>
	Private Sub frmDateTransmission_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        GUI.GTDBGrid.SetFlatStyle(List)
		LoadMessage()
        LoadList()
		' The title shows the date as weekday, day, month name and year through the VB6 format
		' pattern.
		Me.Text = VB6.Format(AccountingDate.Value, "dddd d mmmm yyyy")
    End Sub
	Private Sub LoadMessage()
        List.Columns(CCASHIER).Caption = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDDateTransmission, CInt(Label.ECCASHIER))
        List.Columns(CCASHDESK).Caption = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDDateTransmission, CInt(Label.ECCASHDESK))
		List.Columns(CCASHDESKMODEL).Caption = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDDateTransmission, CInt(Label.ECCASHDESKMODEL))
		List.Columns(CPOSITION).Caption = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDDateTransmission, CInt(Label.ECPOSITION))
		List.Columns(CSTATUS).Caption = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDDateTransmission, CInt(Label.ECSTATUS))
        cmdClose.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDDateTransmission, CInt(Label.EcmdClose))
        '------------------------------------------------------------
		STransmission = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDDateTransmission, CInt(Label.ETransmission))
        SNoTransmission = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDDateTransmission, CInt(Label.ENoTransmission))
        SState = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDDateTransmission, CInt(Label.EState))
        SSaleOp = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDDateTransmission, CInt(Label.ESaleOp))
        SOrderOp = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDDateTransmission, CInt(Label.EOrderOp))
        SPayOp = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDDateTransmission, CInt(Label.EPayOp))
        SDont = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDDateTransmission, CInt(Label.EDont))
        '------------------------------------------------------------
        STitleTransmit = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDDateTransmission, CInt(Label.ETitleTransmit))
        SResTransmission = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDDateTransmission, CInt(Label.EResTransmit))
        FraPos.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDDateTransmission, CInt(Label.EFraPos))
    End Sub
    Private Sub LoadList()
        Dim I As Integer
        Dim J As Short

        List.Update()
        ' Only states whose AccountingDate equals the form's date are kept, keyed by InternalRef;
        ' a missing source collection leaves the count at zero and the filtered collection
        ' unassigned.
        If Not GGlobal.MSendAD.SCSs Is Nothing Then
            SCSOneDates = New GSale.GCollectionGSCashState
            For Each SCS As GSale.GSCashState In GGlobal.MSendAD.SCSs
                If SCS.AccountingDate.Value = AccountingDate.Value Then
                    SCSOneDates.Add(SCS, SCS.InternalRef.Value, Nothing, Nothing)
                End If
            Next
            Nb = SCSOneDates.Count
        Else
            Nb = 0
        End If

        If Not GGlobal.MSendAD.SCSTransmits Is Nothing Then
            SCSTOneDates = New GSale.GCollectionGSCashState
            For Each SCST As GSale.GSCashState In GGlobal.MSendAD.SCSTransmits
                If SCST.AccountingDate.Value = AccountingDate.Value Then
                    SCSTOneDates.Add(SCST, SCST.InternalRef.Value, Nothing, Nothing)
                End If
            Next
            NbT = SCSTOneDates.Count
        Else
            NbT = 0
        End If

        '----

        X = New GUI.GXArray
        X.AddColumn(GetType(Boolean))
        X.AddColumn(GetType(String), 4)
        X.AddColumn(GetType(Integer))
        X.AddColumn(GetType(String))
        ' Transmitted rows fill indexes 0 to NbT-1 and unsent rows NbT to Nb+NbT-1; for example
        ' NbT=2 and Nb=3 give 5 rows, and row I=2 takes SCSOneDates.Item(1).
        X.NumberOfRows = Nb + NbT

        J = 1
        ' When NbT is 0 this loop does not run, so SCSTOneDates is not read when it was never
        ' created.
        For I = 0 To NbT - 1
            X.Value(I, CREF) = SCSTOneDates.Item(J).InternalRef.Value
            X.Value(I, CCASHIER) = SCSTOneDates.Item(J).UserCode.Value
            X.Value(I, CCASHDESK) = SCSTOneDates.Item(J).CashDeskCode.Value
            X.Value(I, CCASHDESKMODEL) = SCSTOneDates.Item(J).CashDeskModelCode.Value
            X.Value(I, CPOSITION) = SCSTOneDates.Item(J).PositionNumber
            X.Value(I, CSTATUS) = STransmission
            X.Value(I, CCASE) = SCSTOneDates.Item(J).Nick.Value
            J = J + 1
        Next

        For I = NbT To Nb + NbT - 1
            X.Value(I, CREF) = SCSOneDates.Item(I + 1 - NbT).InternalRef.Value
            X.Value(I, CCASHIER) = SCSOneDates.Item(I + 1 - NbT).UserCode.Value
            X.Value(I, CCASHDESK) = SCSOneDates.Item(I + 1 - NbT).CashDeskCode.Value
            X.Value(I, CCASHDESKMODEL) = SCSOneDates.Item(I + 1 - NbT).CashDeskModelCode.Value
            X.Value(I, CPOSITION) = SCSOneDates.Item(I + 1 - NbT).PositionNumber
            X.Value(I, CSTATUS) = SNoTransmission
            ' With bAllSelect every unsent row starts ticked and the cash state's Nick is set as
            ' well, so the selection holds even if the user never touches the grid.
            If bAllSelect Then
                X.Value(I, CCASE) = True
                SCSOneDates.Item(I + 1 - NbT).Nick.Value = True
            Else
                X.Value(I, CCASE) = SCSOneDates.Item(I + 1 - NbT).Nick.Value
            End If
        Next

        ' Binding comes after all values are filled, so the grid shows the finished rows on its
        ' first refresh.
        X.BindToGrid(List)
        List.Refresh()

    End Sub
    Private Sub List_FetchRowStyleEvent(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles List.FetchRowStyle
        Dim I As Short

        I = CShort(eventArgs.Row)
        ' Every row gets a grey background; the text is magenta when AllCashStates is empty,
        ' otherwise red for unsent rows and blue for transmitted ones, chosen by comparing the
        ' status text stored in X.
        If GGlobal.MSendAD.AllCashStates.Count = 0 Then
            eventArgs.CellStyle.ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(255, 0, 255))
            eventArgs.CellStyle.BackColor = GUIGUIGlobal_definst.GU.GGrey
        Else
            If X.Value(I, CSTATUS) = SNoTransmission Then
                eventArgs.CellStyle.ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(255, 0, 0))
                eventArgs.CellStyle.BackColor = GUIGUIGlobal_definst.GU.GGrey
            Else
                eventArgs.CellStyle.ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(0, 0, 255))
                eventArgs.CellStyle.BackColor = GUIGUIGlobal_definst.GU.GGrey
            End If
        End If
    End Sub
    Private Sub List_BeforeColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColUpdateEventArgs) Handles List.BeforeColUpdate
        Dim List As C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Dim sr As String
        Dim sc As GSale.GSCashState

        ' Only the checkbox column is handled; the new cell value decides whether the matching
        ' cash state's Nick flag is set or cleared.
        If (e.ColIndex = CCASE) Then
            List = CType(sender, C1.Win.C1TrueDBGrid.C1TrueDBGrid)
            ' The local List shadows the form's grid, so Me.List supplies the current row's
            ' bookmark, which maps to the same row in X and yields the InternalRef used for the
            ' lookup.
            sr = CStr(X.Value(Me.List.Bookmark, CREF))
            sc = GGlobal.MSendAD.AllCashStates.FindItem(sr)

            If (CBool(List.Columns(e.ColIndex).Value)) Then
                ' Ticking a state that SCSTransmits holds at a positive index is refused unless
                ' bAllowSendAgain is set; e.Cancel keeps the old checkbox value and leaves Nick
                ' unchanged.
                If Not bAllowSendAgain And GGlobal.MSendAD.SCSTransmits.IndexOf(sc) > 0 Then
                    e.Cancel = True
                Else
                    sc.Nick.Value = True
                End If
            Else
                ' Unticking is always accepted and clears Nick, so that state is no longer
                ' selected.
                sc.Nick.Value = False
            End If
        End If
    End Sub
End Class
