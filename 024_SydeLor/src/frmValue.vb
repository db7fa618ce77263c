Option Strict Off
Option Explicit On

''' <summary>
''' The values a criterion of a limit can take (frmLimitCriteria's select button): the items of the
''' list behind the criterion, code and label. OK gives the code chosen in LimitCriteria.Val; Cancel
''' or a criterion without a list leaves it empty.
''' </summary>
Friend Class frmValue
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must be set before the form loads. Load reads RefCriteria.Code, and OK and Cancel write Val.
    ''' </summary>
    Public LimitCriteria As DallaBex.GLimitCriteria

    Private Sub frmValue_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim Mdb As New GBasic.GMDB
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim Count As Integer
        Dim Req As String = ""
        ' Starts as the current company. Info-list cases replace it with the company configured
        ' for that list, and table cases keep it.
        Dim ListCompany As GBasic.GBString = GGC.CompanyCode
        Dim List As GBasic.GBString = Nothing

        cmdOK.Text = MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDfrmValue, 0)
        cmdCancel.Text = MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDfrmValue, 1)

        With GGC.CConfig
            ' Cases that set List read InfoListItem filtered by list code. Table cases query their
            ' own table. Any other code leaves both List and Req empty.
            Select Case LimitCriteria.RefCriteria.Code
                Case DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCACountry
                    List = .InfoListCountry : ListCompany = .ILCountry_CompanyCode
                Case DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCANationality
                    List = .InfoListNationality : ListCompany = .ILNationality_CompanyCode
                Case DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAOrderSource
                    List = .OrderSourceList : ListCompany = .OSource_CompanyCode
                Case DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAOrderStatus
                    List = .OrderStatusList : ListCompany = .OStatus_CompanyCode
                Case DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAOrderCancelReason, DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAPayOrderCancelReason
                    List = .OrderCancelReasonList : ListCompany = .OCancelReason_CompanyCode
                Case DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAContractCustomerCode
                    Req = "SELECT Code, Name AS Label FROM ContractCustomer"
                Case DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAPriceGroup
                    Req = "SELECT Code, Label FROM PriceGroup"
                Case DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCATicket, DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAOrderTicket
                    Req = "SELECT Code, Label FROM Ticket"
                Case DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAPaymentType, DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAPayOrderPaymentType
                    Req = "SELECT Code, Label FROM PaymentType"
            End Select
        End With
        ' Every info-list case ends up here, because those cases set only List and not Req.
        If List IsNot Nothing Then Req = "SELECT Code, Label FROM InfoListItem"
        ' Exits before the columns are added, so a criterion with no list shows no headers and no
        ' rows.
        If Req = "" Then Exit Sub

        lvwValue.Columns.Add(MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDfrmValue, 2), 120)
        lvwValue.Columns.Add(MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDfrmValue, 3), 280)
        ' The country case gives "SELECT Code, Label FROM InfoListItem WHERE CompanyCode=@p0 AND
        ' InfoList_Code=@p1 ORDER BY Code". The price group case gives "SELECT Code, Label FROM
        ' PriceGroup WHERE CompanyCode=@p0 ORDER BY Code".
        Req = Req & " WHERE CompanyCode=@p0" & IIf(List Is Nothing, "", " AND InfoList_Code=@p1") & " ORDER BY Code"
        ' The parameter array matches the placeholders: one value without a list and two with one.
        ' The connection uses GD.DSN.
        If Mdb.Init(GD.DSN) AndAlso Mdb.ExecuteQueryWithParameters(Req, rs, Count, CType(IIf(List Is Nothing, New Object() {ListCompany}, New Object() {ListCompany, List}), Object())) Then
            Do While Not rs.EOF
                ' Code is trimmed, so the value OK copies into Val carries no padding. Label is
                ' shown as read.
                lvwValue.Items.Add(Trim(GBasic.GBString.ConvertFromSQL(rs.rdoColumns("Code").Value))).SubItems.Add(GBasic.GBString.ConvertFromSQL(rs.rdoColumns("Label").Value))
                rs.MoveNext()
            Loop
            rs.Close()
        End If
        Mdb.Dispose()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' With nothing selected, OK does nothing and the form stays open.
        If lvwValue.SelectedItems.Count = 0 Then Exit Sub
        LimitCriteria.Val.Value = lvwValue.SelectedItems(0).Text
        Close()
    End Sub

    Private Sub lvwValue_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lvwValue.DoubleClick
        ' A double click acts as OK on the current selection.
        cmdOK_Click(cmdOK, New System.EventArgs)
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Cancel clears Val, so the caller sees an empty value.
        LimitCriteria.Val.Value = ""
        Close()
    End Sub

End Class
