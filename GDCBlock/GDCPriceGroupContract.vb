''' <summary>
''' A contract that holds its one price group and its ticket in its own row of Contract (bed-day
''' and reservation contracts), as GData reads them (PriceGroup_CompanyCode, PriceGroup_Code).
''' </summary>
Public Class GDCPriceGroupContract
    Inherits GDCContract

    ''' <summary>
    ''' The price group and the ticket are columns of this contract's own Contract row, not rows of
    ''' a link table.
    ''' </summary>
    Public Property PriceGroup_CompanyCode As New GBasic.GBString
    Public Property PriceGroup_Code As New GBasic.GBString
    Public Property Ticket_CompanyCode As New GBasic.GBString
    Public Property Ticket_Code As New GBasic.GBString
    Public Property Ticket_MinUnit As New GBasic.GBLong

    Public Sub New(ByVal Component As GDCComponent)
        MyBase.New(Component)
    End Sub

    Protected Overrides Function Fields() As List(Of KeyValuePair(Of String, Object))
        ' The columns are appended after the base ones, so the key stays at indexes 0 and 1. They
        ' take @p5 to @p9 in AddNew, and Update sets them as well.
        Dim list As List(Of KeyValuePair(Of String, Object)) = MyBase.Fields()
        list.Add(New KeyValuePair(Of String, Object)("PriceGroup_CompanyCode", PriceGroup_CompanyCode.Value))
        list.Add(New KeyValuePair(Of String, Object)("PriceGroup_Code", PriceGroup_Code.Value))
        list.Add(New KeyValuePair(Of String, Object)("Ticket_CompanyCode", Ticket_CompanyCode.Value))
        list.Add(New KeyValuePair(Of String, Object)("Ticket_Code", Ticket_Code.Value))
        ' When LongIsNull holds, Nothing is passed instead of Value.
        list.Add(New KeyValuePair(Of String, Object)("Ticket_MinUnit", If(Ticket_MinUnit.LongIsNull, Nothing, CObj(Ticket_MinUnit.Value))))
        Return list
    End Function

    Friend Overrides Sub Read(ByVal rs As GBasic.GMDBResultSet)
        MyBase.Read(rs)
        PriceGroup_CompanyCode.SQLToVB(rs.rdoColumns("PriceGroup_CompanyCode").Value)
        PriceGroup_Code.SQLToVB(rs.rdoColumns("PriceGroup_Code").Value)
        Ticket_CompanyCode.SQLToVB(rs.rdoColumns("Ticket_CompanyCode").Value)
        Ticket_Code.SQLToVB(rs.rdoColumns("Ticket_Code").Value)
        Ticket_MinUnit.SQLToVB(rs.rdoColumns("Ticket_MinUnit").Value)
    End Sub

    ''' <summary>
    ''' There are no ContractPriceGroup rows to remove, so Delete deletes only the Contract row.
    ''' </summary>
    Protected Overrides Function DeleteLinks() As Boolean
        Return True
    End Function

    Public Overrides Function GetSalePriceGroupeList(ByRef SPGList As GBasic.GCollectionGCodeAndCompany) As Boolean
        If SPGList Is Nothing Then SPGList = New GBasic.GCollectionGCodeAndCompany
        ' An empty code means the contract has no price group and the list is left unchanged;
        ' otherwise exactly one pair is appended.
        If PriceGroup_Code.Value <> "" Then SPGList.Add(New GBasic.GCodeAndCompany(PriceGroup_Code.Value, PriceGroup_CompanyCode.Value))
        Return True
    End Function
End Class
