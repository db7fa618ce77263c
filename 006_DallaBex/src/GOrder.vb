' GOrder holds one order as wrapped field values and hands every database action to MOrder, and
' every lookup of its sale operations to MSOOrder, passing itself in. GOrderItem groups one main
' sale operation with the linked operations that point to it, and loads the price group, ticket
' and attribute rows each one needs. PrepareOrderForReedition refuses to run unless WorkTable is
' EOWTEdit. It then builds items through LoadOrderItems and stops early if nothing is printable.
' Otherwise it deletes every operation and rewrites it as separate printed and not-printed copies.
' One insertNum counter is shared across all these rewrites.
Imports GBasic
Imports GData
Imports GSale
Imports System.Collections.Generic
Imports GBasic.GDeclaration
Imports GDeclaration

Public Class GOrder

    Private mvarCompanyCode As GBString
    Private mvarCode As GBString
    Private mvarClient_Code As GBString
    Private mvarOrderDate As GBDate
    Private mvarOrderSource_ListCode As GBString
    Private mvarSendToHome As GBBoolean
    Private mvarSaleCashDeskModel As GBString
    Private mvarAddress1 As GBString
    Private mvarAddress2 As GBString
    Private mvarAddress3 As GBString
    Private mvarPostCode As GBString
    Private mvarTown As GBString
    Private mvarCountry_ListCode As GBString
    Private mvarExpectedSaleDate As GBDate
    Private mvarEditionDate As GBDate
    Private mvarInsertDate As GBDate
    Private mvarCancelDate As GBDate
    Private mvarCancelReason_ListCode As GBString
    Private mvarTotalAmount As GBDouble
    Private mvarExternalRef As GBString
    Private mvarComment As GBString
    Private mvarStatus_ListCode As GBString
    ''' <summary>
    ''' The only field not created in New, so it stays 0 until set.
    ''' </summary>
    Private mvarInternalStatus As Byte
    Private mvarContractCustomer_Code As GBString
    Private mvarContractCustomer_CompanyCode As GBString
    Private mvarVoucher As GBString
    Private mvarIsQuote As GBBoolean
    Private mvarExpiryDate As GBDate

    ''' <summary>
    ''' Set to EOWTCurrent by Class_Initialize_Renamed; PrepareOrderForReedition only works when
    ''' this is EOWTEdit.
    ''' </summary>
    Public WorkTable As EOrderWorkTable

    Public Property CompanyCode() As GBString
        Get
            Return mvarCompanyCode
        End Get
        Set(ByVal Value As GBString)
            mvarCompanyCode = Value
        End Set
    End Property

    Public Property Code() As GBString
        Get
            Return mvarCode
        End Get
        Set(ByVal Value As GBString)
            mvarCode = Value
        End Set
    End Property

    Public Property Client_Code() As GBString
        Get
            Return mvarClient_Code
        End Get
        Set(ByVal Value As GBString)
            mvarClient_Code = Value
        End Set
    End Property

    Public Property OrderDate() As GBDate
        Get
            Return mvarOrderDate
        End Get
        Set(ByVal Value As GBDate)
            mvarOrderDate = Value
        End Set
    End Property

    Public Property OrderSource_ListCode() As GBString
        Get
            Return mvarOrderSource_ListCode
        End Get
        Set(ByVal Value As GBString)
            mvarOrderSource_ListCode = Value
        End Set
    End Property

    Public Property SendToHome() As GBBoolean
        Get
            Return mvarSendToHome
        End Get
        Set(ByVal Value As GBBoolean)
            mvarSendToHome = Value
        End Set
    End Property

    Public Property SaleCashDeskModel() As GBString
        Get
            Return mvarSaleCashDeskModel
        End Get
        Set(ByVal Value As GBString)
            mvarSaleCashDeskModel = Value
        End Set
    End Property

    Public Property Address1() As GBString
        Get
            Return mvarAddress1
        End Get
        Set(ByVal Value As GBString)
            mvarAddress1 = Value
        End Set
    End Property

    Public Property Address2() As GBString
        Get
            Return mvarAddress2
        End Get
        Set(ByVal Value As GBString)
            mvarAddress2 = Value
        End Set
    End Property

    Public Property Address3() As GBString
        Get
            Return mvarAddress3
        End Get
        Set(ByVal Value As GBString)
            mvarAddress3 = Value
        End Set
    End Property

    Public Property PostCode() As GBString
        Get
            Return mvarPostCode
        End Get
        Set(ByVal Value As GBString)
            mvarPostCode = Value
        End Set
    End Property

    Public Property Town() As GBString
        Get
            Return mvarTown
        End Get
        Set(ByVal Value As GBString)
            mvarTown = Value
        End Set
    End Property

    Public Property Country_ListCode() As GBString
        Get
            Return mvarCountry_ListCode
        End Get
        Set(ByVal Value As GBString)
            mvarCountry_ListCode = Value
        End Set
    End Property

    Public Property ExpectedSaleDate() As GBDate
        Get
            Return mvarExpectedSaleDate
        End Get
        Set(ByVal Value As GBDate)
            mvarExpectedSaleDate = Value
        End Set
    End Property

    Public Property EditionDate() As GBDate
        Get
            Return mvarEditionDate
        End Get
        Set(ByVal Value As GBDate)
            mvarEditionDate = Value
        End Set
    End Property

    Public Property InsertDate() As GBDate
        Get
            Return mvarInsertDate
        End Get
        Set(ByVal Value As GBDate)
            mvarInsertDate = Value
        End Set
    End Property

    Public Property CancelDate() As GBDate
        Get
            Return mvarCancelDate
        End Get
        Set(ByVal Value As GBDate)
            mvarCancelDate = Value
        End Set
    End Property

    Public Property CancelReason_ListCode() As GBString
        Get
            Return mvarCancelReason_ListCode
        End Get
        Set(ByVal Value As GBString)
            mvarCancelReason_ListCode = Value
        End Set
    End Property

    Public Property TotalAmount() As GBDouble
        Get
            Return mvarTotalAmount
        End Get
        Set(ByVal Value As GBDouble)
            mvarTotalAmount = Value
        End Set
    End Property

    Public Property ExternalRef() As GBString
        Get
            Return mvarExternalRef
        End Get
        Set(ByVal Value As GBString)
            mvarExternalRef = Value
        End Set
    End Property

    Public Property Comment() As GBString
        Get
            Return mvarComment
        End Get
        Set(ByVal Value As GBString)
            mvarComment = Value
        End Set
    End Property

    Public Property Status_ListCode() As GBString
        Get
            Return mvarStatus_ListCode
        End Get
        Set(ByVal Value As GBString)
            mvarStatus_ListCode = Value
        End Set
    End Property

    Public Property InternalStatus() As Byte
        Get
            Return mvarInternalStatus
        End Get
        Set(ByVal Value As Byte)
            mvarInternalStatus = Value
        End Set
    End Property

    Public Property ContractCustomer_Code() As GBString
        Get
            Return mvarContractCustomer_Code
        End Get
        Set(ByVal Value As GBString)
            mvarContractCustomer_Code = Value
        End Set
    End Property

    Public Property ContractCustomer_CompanyCode() As GBString
        Get
            Return mvarContractCustomer_CompanyCode
        End Get
        Set(ByVal Value As GBString)
            mvarContractCustomer_CompanyCode = Value
        End Set
    End Property

    Public Property Voucher() As GBString
        Get
            Return mvarVoucher
        End Get
        Set(ByVal Value As GBString)
            mvarVoucher = Value
        End Set
    End Property

    Public Property IsQuote() As GBBoolean
        Get
            Return mvarIsQuote
        End Get
        Set(ByVal Value As GBBoolean)
            mvarIsQuote = Value
        End Set
    End Property

    Public Property ExpiryDate() As GBDate
        Get
            Return mvarExpiryDate
        End Get
        Set(ByVal Value As GBDate)
            mvarExpiryDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Runs last in New, after mvarIsQuote has been created; setting its Value before that would
    ''' hit a Nothing reference.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()

        WorkTable = EOrderWorkTable.EOWTCurrent
        mvarIsQuote.Value = False

    End Sub

    ''' <summary>
    ''' Creates every wrapper so callers can read or assign .Value on any property without a null
    ''' check.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        mvarCompanyCode = New GBString
        mvarCode = New GBString
        mvarClient_Code = New GBString
        mvarOrderDate = New GBDate
        mvarOrderSource_ListCode = New GBString
        mvarSendToHome = New GBBoolean
        mvarSaleCashDeskModel = New GBString
        mvarAddress1 = New GBString
        mvarAddress2 = New GBString
        mvarAddress3 = New GBString
        mvarPostCode = New GBString
        mvarTown = New GBString
        mvarCountry_ListCode = New GBString
        mvarExpectedSaleDate = New GBDate
        mvarEditionDate = New GBDate
        mvarInsertDate = New GBDate
        mvarCancelDate = New GBDate
        mvarCancelReason_ListCode = New GBString
        mvarTotalAmount = New GBDouble
        mvarExternalRef = New GBString
        mvarComment = New GBString
        mvarStatus_ListCode = New GBString
        mvarContractCustomer_Code = New GBString
        mvarContractCustomer_CompanyCode = New GBString
        mvarVoucher = New GBString
        mvarIsQuote = New GBBoolean
        mvarExpiryDate = New GBDate
        Class_Initialize_Renamed()

    End Sub

    ''' <summary>
    ''' The persistence calls below pass Me and GCommit on to MOrder; the Boolean result is MOrder's
    ''' success flag.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean

        AddNew = MOrder.AddNew(Me, GCommit)

    End Function

    Public Function Delete(ByRef GCommit As Boolean) As Boolean

        Delete = MOrder.DeleteAllOrder(Me, GCommit)

    End Function

    Public Function DeleteAllSOOrder(ByRef GCommit As Boolean) As Boolean

        DeleteAllSOOrder = MOrder.DeleteAllSOOrder(Me, GCommit)

    End Function

    Public Function Update(ByRef GCommit As Boolean) As Boolean

        Update = MOrder.Update(Me, GCommit)

    End Function

    ''' <summary>
    ''' On success MOrder fills this instance from the record found in the given work table. The
    ''' ByRef parameter WorkTable shadows the public field of the same name.
    ''' </summary>
    Public Function Find(ByRef WorkTable As EOrderWorkTable, ByRef CompanyCode As GBString, ByRef Code As GBString) As Boolean

        Find = MOrder.Find(WorkTable, CompanyCode, Code, Me)

    End Function

    Public Function FindFromRef(WorkTable As EOrderWorkTable, CompanyCode As GBString, Ref As GBString) As Boolean

        FindFromRef = MOrder.FindFromRef(WorkTable, CompanyCode, Ref, Me)

    End Function

    Public Function Transfer(ByRef NewWorkTable As EOrderWorkTable, ByRef GCommit As Boolean) As Boolean

        Transfer = MOrder.Transfer(Me, NewWorkTable, GCommit)

    End Function

    Public Function GetTableName(ByRef WorkTable As EOrderWorkTable) As String

        GetTableName = MOrder.GetTableName(WorkTable)

    End Function

    Public Function FindFirstSOOrder(ByRef SOOrder As GSOOrder) As Boolean

        FindFirstSOOrder = MSOOrder.FindFirstSOOrderFromOrder(Me, SOOrder)

    End Function

    ''' <summary>
    ''' Takes no order argument, so it relies on a preceding FindFirstSOOrder call to have set the
    ''' position.
    ''' </summary>
    Public Function FindNextSOOrder(ByRef SOOrder As GSOOrder) As Boolean

        FindNextSOOrder = MSOOrder.FindNextSOOrderFromOrder(SOOrder)

    End Function

    Public Function FindSOOrder(ByRef InternalRef As GBDouble, ByRef SOOrder As GSOOrder) As Boolean

        FindSOOrder = MSOOrder.FindSOOrderFromOrder(Me, InternalRef, SOOrder)

    End Function

    ''' <summary>
    ''' The count comes back through nbr; the return value only reports whether the count succeeded.
    ''' </summary>
    Public Function CountSOOrder(ByRef nbr As Integer, Optional ByRef OnlyNotEdited As Boolean = False) As Boolean

        CountSOOrder = MSOOrder.CountSOOrderFromOrder(Me, nbr, OnlyNotEdited)

    End Function

    Public Function CalculateTotalAmount(ByRef TotalAmount As GBDouble) As Boolean

        CalculateTotalAmount = MSOOrder.CalculateTotalAmountFromOrder(Me, TotalAmount)

    End Function

    ''' <summary>
    ''' Collects all operations by running the FindFirst/FindNext pair until one returns False. With
    ''' no operations the result is an empty array.
    ''' </summary>
    Public Function GetSOOrders() As GSOOrder()
        Dim SO As New GSOOrder()
        Dim ret As New List(Of GSOOrder)

        Dim b As Boolean = FindFirstSOOrder(SO)
        While b
            ret.Add(SO)
            ' A fresh object is needed each pass; reusing SO would put the same reference into the
            ' list several times.
            SO = New GSOOrder()
            b = FindNextSOOrder(SO)
        End While
        Return ret.ToArray()
    End Function

    ''' <summary>
    ''' Returns an empty array both when loading fails and when nothing is printable, so callers
    ''' cannot tell the two apart.
    ''' </summary>
    Public Function GetSOOrdersForReedition() As GSOOrder()
        Dim orderItems As GOrderItem() = Nothing
        If Not LoadOrderItems(orderItems) Then Return New GSOOrder() {}

        'Ajout tous les operation à reimprimer dans une liste
        Dim list As New List(Of GSOOrder)

        For Each item In orderItems
            list.AddRange(item.GetPrintableOperations())
        Next
        Return list.ToArray()
    End Function

    ''' <summary>
    ''' When GCommit is False the caller owns the transaction, and a failure leaves any deletes
    ''' already done inside it.
    ''' </summary>
    Public Function PrepareOrderForReedition(GCommit As Boolean) As Boolean
        If WorkTable <> EOrderWorkTable.EOWTEdit Then
            GGCI.Error.InitWithString("Cannot reedit this order: must be in EOWTEdit state", , Me.GetType().Name, Reflection.MethodBase.GetCurrentMethod().Name, "", "", 0, "")
            Return False
        End If

        'Chargement d'un tableau d'items
        Dim orderItems As GOrderItem() = Nothing
        If Not LoadOrderItems(orderItems) Then Return False

        'Si aucune opérations imprimables ont été exportées on ne fait rien
        Dim b As Boolean = True
        For Each item In orderItems
            If item.GetPrintableOperations().Length > 0 Then
                b = False
                Exit For
            End If
        Next

        If b Then Return True

        'Debut de la transaction
        If GCommit AndAlso Not GGCI.BeginTransaction() Then Return False

        'Suppression de toutes les opérations
        For Each item In orderItems
            If Not item.DeleteAll() Then
                GoTo Cancel
            End If
        Next

        'Reécriture de toutes les operations
        Dim insertNum As Integer = 0
        For Each item In orderItems
            If Not item.RewriteAll(insertNum) Then
                GoTo Cancel
            End If
        Next

        'Si GCommit on valide la transaction
        If GCommit Then
            GGCI.EndTransaction(True)
        End If
        Return True

        'Sinon on annule la transaction
Cancel:
        ' Rolls back only the transaction this method opened itself.
        If GCommit Then
            GGCI.EndTransaction(False)
        End If
        Return False

    End Function

    ''' <summary>
    ''' Groups operations into trees. The first remaining operation becomes a main item and takes
    ''' every operation whose MainInternalRef equals its InternalRef. For example, A (ref 10), B
    ''' (main 10) and C (ref 20) give two items: A with B, and C alone. If any Init fails,
    ''' orderItems is left untouched.
    ''' </summary>
    Private Function LoadOrderItems(ByRef orderItems As GOrderItem()) As Boolean
        'Chargement d'une liste contenant toutes les opérations
        Dim SOOrders As New List(Of GSOOrder)(GetSOOrders)

        Dim mainOperations As New List(Of GOrderItem)

        While (SOOrders.Count > 0)
            Dim op As GSOOrder = SOOrders.Item(0)
            'Suppression de l'opération principale
            SOOrders.Remove(op)
            'Chargement d'une liste d'opération liées
            Dim linkedOperations As New List(Of GSOOrder)
            ' Iterates over a copy because linked operations are removed from SOOrders inside the
            ' loop.
            For Each linkedOp As GSOOrder In SOOrders.ToArray()
                If linkedOp.MainInternalRef = op.InternalRef Then
                    linkedOperations.Add(linkedOp)
                    SOOrders.Remove(linkedOp)
                End If
            Next

            'Create and init item
            Dim OrderItem As New GOrderItem(op)
            If Not OrderItem.Init(linkedOperations) Then Return False
            mainOperations.Add(OrderItem)


        End While
        orderItems = mainOperations.ToArray()

        Return True
    End Function

    ''' <summary>
    ''' True only when the order source matches the configured queue source; a Nothing or empty
    ''' source gives False.
    ''' </summary>
    Public Function IsBasketFiller() As Boolean
        If String.IsNullOrEmpty(mvarOrderSource_ListCode.Value) Then Return False
        If mvarOrderSource_ListCode.Value = GGCI.CConfig.OSourceForQueue.Value Then Return True
        Return False
    End Function

End Class

''' <summary>
''' A main item's linked children are created through the private constructor and initialised with
''' Nothing, so the tree is at most two levels deep.
''' </summary>
Friend Class GOrderItem

    Private _operation As GSOOrder
    Private _Ticket As GTicket
    Private _PriceGroup As GPriceGroup
    Private _Attributes As New List(Of GSMIOrder)
    Private _LinkedOperations As New List(Of GOrderItem)
    Private _Parent As GOrderItem
    ''' <summary>
    ''' Only meaningful for child items; IsPrintable ignores it when _Parent is Nothing.
    ''' </summary>
    Private _LinkPrintable As Boolean

    Public Sub New(ByVal so As GSOOrder)
        Me.New(so, Nothing, False)
    End Sub

    Private Sub New(ByVal so As GSOOrder, ByVal parent As GOrderItem, ByVal linkPrintable As Boolean)
        _operation = so
        _Parent = parent
        _LinkPrintable = linkPrintable
    End Sub

    ''' <summary>
    ''' Returns False as soon as the price group or ticket cannot be found, leaving the item partly
    ''' loaded.
    ''' </summary>
    Friend Function Init(ByVal linkedOperations As List(Of GSOOrder)) As Boolean

        'Chargement du price group
        _PriceGroup = GDataProxy.GetPriceGroup(_operation.CompanyCode, _operation.PriceGroupCode)
        If _PriceGroup Is Nothing Then Return False
        'Chargement du ticket
        _Ticket = GDataProxy.GetTicket(_PriceGroup.PriceGroupCodeAndCompany, _
                                New GTicketCodeUsage(_operation.CompanyCode.Value, _
                                                     _operation.TicketCode.Value, _
                                                     _operation.TicketUsage))
        If _Ticket Is Nothing Then Return False

        Dim SMIOrder As New GSMIOrder()
        Dim b As Boolean = _operation.FindFirstSMIOrder(SMIOrder)
        While (b)
            _Attributes.Add(SMIOrder)
            ' New object per pass, for the same reason as in GetSOOrders.
            SMIOrder = New GSMIOrder()
            b = _operation.FindNextSMIOrder(SMIOrder)
        End While

        If linkedOperations IsNot Nothing Then
            'Chargement des ticket liés
            Dim LinkedTickets() As GLinkTicket = _Ticket.FindAllLinkTicketsInPG(_PriceGroup)

            For Each op As GSOOrder In linkedOperations
                Dim linkPrintable As Boolean = False
                If LinkedTickets IsNot Nothing Then
                    For Each lt As GLinkTicket In LinkedTickets
                        ' A linked operation matches a link ticket on ticket code, company and
                        ' minimum unit. The first match decides; with no match linkPrintable stays
                        ' False.
                        If op.TicketCode.Value = lt.Ticket.Code.Value And _
                        op.CompanyCode.Value = lt.Ticket.CompanyCode.Value AndAlso _
                        op.TicketMinUnit = lt.Ticket.MinUnit Then
                            ' A linked ticket printed on the main ticket gets no print of its own.
                            linkPrintable = Not lt.PrintedOnMainTicket
                            Exit For
                        End If
                    Next
                End If
                Dim oi As New GOrderItem(op, Me, linkPrintable)

                If Not oi.Init(Nothing) Then Return False
                _LinkedOperations.Add(oi)
            Next
        End If


        Return True

    End Function

    Public ReadOnly Property Operation() As GSOOrder
        Get
            Return _operation
        End Get
    End Property

    Public ReadOnly Property Attributes() As GSMIOrder()
        Get
            Return _Attributes.ToArray()
        End Get
    End Property

    ''' <summary>
    ''' A main item depends only on its ticket's Printable flag; a linked item also needs
    ''' _LinkPrintable.
    ''' </summary>
    Public ReadOnly Property IsPrintable() As Boolean
        Get

            If _Parent Is Nothing Then
                Return _Ticket IsNot Nothing AndAlso _Ticket.Printable.Value
            Else
                Return _LinkPrintable AndAlso _Ticket IsNot Nothing AndAlso _Ticket.Printable.Value
            End If

        End Get
    End Property

    Public ReadOnly Property LinkedOperations() As GOrderItem()
        Get
            Return _LinkedOperations.ToArray()
        End Get
    End Property

    Public ReadOnly Property MainAndLinkedOperations() As GOrderItem()
        Get
            Dim list As New List(Of GOrderItem)
            list.Add(Me)
            list.AddRange(_LinkedOperations)
            Return list.ToArray()
        End Get
    End Property

    ''' <summary>
    ''' The main operation is included when it still has units to print. A linked operation is
    ''' included when it is non-printable and rides along with an included main, or when it has
    ''' units of its own to print.
    ''' </summary>
    Friend Function GetPrintableOperations() As GSOOrder()
        Dim list As New List(Of GSOOrder)


        Dim main As Boolean = SomethingToPrint()
        If main Then list.Add(Operation)

        'Récupération des operations liées
        For Each li As GOrderItem In LinkedOperations
            If (main And Not li.IsPrintable) Or li.SomethingToPrint() Then
                list.Add(li.Operation)
            End If
        Next

        Return list.ToArray()

    End Function

    ''' <summary>
    ''' For example, with Quantity 3 and RealNumberOfPrinted 2 this is True; with 3 of 3 printed it
    ''' is False.
    ''' </summary>
    Friend Function SomethingToPrint() As Boolean
        Return IsPrintable And Operation.RealNumberOfPrinted < Operation.Quantity
    End Function

    Friend Function DeleteAll() As Boolean

        ' Passes False so the delete joins the surrounding transaction; the first failure stops
        ' the loop.
        If Not Operation.Delete(False) Then Return False
        For Each li As GOrderItem In LinkedOperations
            If Not li.Operation.Delete(False) Then Return False
        Next
        Return True

    End Function

    Friend Function RewriteAll(ByRef insertNum As Integer) As Boolean
        Return RewriteOperation(insertNum, Nothing, 0, RewriteOperationModeEnum.All)
    End Function

    ''' <summary>
    ''' Combined flags: All (3) makes RewriteOperation write both the printed and the not-printed
    ''' copy.
    ''' </summary>
    <Flags()> _
    Private Enum RewriteOperationModeEnum
        Printed = 1
        NotPrinted = 2
        All = Printed Or NotPrinted
    End Enum

    ''' <summary>
    ''' Replaces one operation with up to two new rows: a printed copy holding the units already
    ''' printed and a not-printed copy holding the rest. Non-printable linked operations are
    ''' attached to the matching copy of their main. Linked items have no children, so the recursion
    ''' is one level deep.
    ''' </summary>
    Private Function RewriteOperation(ByRef insertNum As Integer, main As GSOOrder, mainRealPrinted As Short, mode As RewriteOperationModeEnum) As Boolean
        Dim printed As Short = Operation.RealNumberOfPrinted
        ' A non-printable linked operation under a main copy derives its printed count from the
        ' main. For example, main printed 2 and LinkQuantity 2 give 4, which is capped at a
        ' Quantity of 3.
        If main IsNot Nothing And Not IsPrintable Then
            printed = CShort(mainRealPrinted * Operation.LinkQuantity)
            If printed > Operation.Quantity Then
                printed = Operation.Quantity
            End If
        End If

        If (mode And RewriteOperationModeEnum.Printed) = RewriteOperationModeEnum.Printed And printed > 0 Then

            Dim copy As New GSOOrder()

            'Copy of the dot/null operation amd insertion in DB
            Operation.Clone(copy)
            ' Incremented before use, so the first copy of the order gets InsertNum 1.
            insertNum += 1
            copy.InsertNum = CShort(insertNum)
            copy.Quantity = printed
            copy.RealNumberOfPrinted = printed
            ' The copy gets a new internal reference; linked copies point at it through
            ' MainInternalRef.
            copy.InternalRef = GBasicGBGlobal_definst.GB.InternalRef()
            ' For example, 2 printed units at a TicketPrice of 15 give an Amount of 30.
            copy.Amount.Value = copy.Quantity * copy.TicketPrice.Value

            'Internal ref si c une ope principale sinon on repete ceux de l'operation 
            'principal en ca qui est auto-genere
            If main IsNot Nothing Then
                copy.MainInternalRef = main.InternalRef
            Else
                ' A top-level copy is written as a main operation: no link quantity and no main
                ' reference.
                copy.LinkQuantity = 0
                copy.MainInternalRef = 0
            End If

            If Not copy.AddNew(False) Then Return False

            'Rewrite Attributes
            If Not RewriteAttributes(copy, 1, printed) Then Return False


            For Each linked In LinkedOperations
                If Not linked.IsPrintable Then
                    ' Non-printable linked operations follow the printed copy and receive its
                    ' printed count.
                    If Not linked.RewriteOperation(insertNum, copy, printed, RewriteOperationModeEnum.Printed) Then Return False
                End If
            Next

        End If

        ' For example, Quantity 5 with 2 printed leaves 3 units for the not-printed copy.
        Dim notprinted As Integer = CShort(Operation.Quantity - printed)
        If (mode And RewriteOperationModeEnum.NotPrinted) = RewriteOperationModeEnum.NotPrinted And notprinted > 0 Then

            Dim copy As New GSOOrder()

            'Copy of the main operation
            Operation.Clone(copy)
            insertNum += 1
            copy.InsertNum = CShort(insertNum)
            copy.Quantity = CShort(notprinted)
            copy.RealNumberOfPrinted = 0
            copy.InternalRef = GBasicGBGlobal_definst.GB.InternalRef()
            copy.Amount.Value = copy.Quantity * copy.TicketPrice.Value
            ' These units were never printed, so ticket numbers and cash state are cleared.
            copy.NumFirstTicket = 0
            copy.NumControlTicket = 0
            copy.SCashState_InternalRef.Value = ""
            If main IsNot Nothing Then
                copy.MainInternalRef = main.InternalRef
            Else
                copy.LinkQuantity = 0
                copy.MainInternalRef = 0
            End If
            If Not copy.AddNew(False) Then Return False

            ' For example, with 2 printed and Quantity 5, attributes 3, 4 and 5 are renumbered 1,
            ' 2 and 3.
            If Not RewriteAttributes(copy, printed + 1, Operation.Quantity) Then Return False

            For Each linked In LinkedOperations
                ' A linked operation also joins the not-printed copy when neither it nor the main
                ' has printed anything.
                If (Not linked.IsPrintable) Or (linked.Operation.RealNumberOfPrinted = 0 And printed = 0) Then
                    If Not linked.RewriteOperation(insertNum, copy, printed, RewriteOperationModeEnum.NotPrinted) Then Return False
                End If
            Next

        End If
        ' Printable linked operations not attached above are rewritten on their own as main
        ' operations (main is Nothing). The skip test is the same as the attach test in the
        ' not-printed pass.
        For Each linked In LinkedOperations
            If Not linked.IsPrintable Or linked.Operation.RealNumberOfPrinted = 0 And printed = 0 Then
                Continue For
            End If
            If Not linked.RewriteOperation(insertNum, Nothing, 0, RewriteOperationModeEnum.All) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Copies the attributes whose NumOrder lies in minNumOrder..maxNumOrder and renumbers them
    ''' from 1. An empty range (min &gt; max) copies nothing and returns True.
    ''' </summary>
    Private Function RewriteAttributes(soOrder As GSOOrder, minNumOrder As Integer, maxNumOrder As Integer) As Boolean
        'Rewrite Attribute
        For Each att In Attributes
            If att.NumOrder >= minNumOrder And att.NumOrder <= maxNumOrder Then
                Dim attributeCopy = att.Clone()
                attributeCopy.NumOrder = CShort(att.NumOrder - minNumOrder + 1)
                If Not soOrder.AddNewSMIOrder(attributeCopy, False) Then Return False
            End If
        Next
        Return True
    End Function

End Class
