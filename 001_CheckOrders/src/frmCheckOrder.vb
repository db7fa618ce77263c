' Clears the payment and order rows of orders that lack an SOCurrentOrder partner, and purges the
' cash-desk position files created while they are re-integrated. cmdBegin_Click runs the whole job
' on the UI thread: list orders, pause, snapshot, restore, pause, purge. It waits for the operator
' between stages by polling _step, which only cmdContinue_Click advances. companyCode links the
' stages: getCashDeskCode sets it, and getCashStates and deleteCash both use it to build the
' folder path. The file snapshot must be taken before RestoreOrders, so only files that appear
' afterwards can be deleted.
#Region "Imports directives"
Imports GBasic
Imports DallaBex
Imports GDta
Imports System.IO
#End Region

Public Class frmCheckOrder

    Friend MyGbasic As New GBGlobal
    Friend MyDallaBex As New GGCGlobal
    ''' <summary>
    ''' Stage counter for the operator pauses: 0 while waiting for the first Continue, 1 while
    ''' waiting for the second, and 2 once the purge may run.
    ''' </summary>
    Private _step As Integer

    ' Stays empty when no order finds its partner and contract: no company folder is then read or purged.
    Private companyCode As String = String.Empty

    Private Sub frmCheckOrder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Res As Boolean

        Me.cmdContinue.Visible = False
        Me.cmdContinue.Enabled = False

        ' Each Init runs only if the previous one succeeded, so the first failure skips the rest.
        Res = MyGbasic.GB.Init(True, String.Empty, String.Empty)
        If Res Then
            Res = MyDallaBex.GGC.Init(False, String.Empty)
        End If
        If Res Then Res = GDta.GGDta.Init()

        If Not Res Then
            Me.txtResult.AppendText("Initialisation échouée" & vbCrLf)
            ' With cmdBegin disabled, Quit is the only action left on a failed start.
            Me.cmdBegin.Enabled = False
        End If
    End Sub

    Private Sub cmdQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQuit.Click
        End
    End Sub

    Private Sub cmdBegin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBegin.Click
        Dim OrderReferences As List(Of String)
        Dim cashes As List(Of String)
        Dim ExistingCashes As List(Of String)

        'Initialisation de l'interface
        Me.txtResult.Text = String.Empty
        Me.cmdBegin.Enabled = False
        _step = 0

        'Recherche des commandes sans paiement
        OrderReferences = GetEmptyOrders()
        ' Nothing means the query failed: a database error. cmdBegin stays disabled, so the check cannot be run
        ' again on this form. A non-empty list is also required by the IN lists built later, since
        ' an empty one would give "IN ()".
        If OrderReferences Is Nothing OrElse OrderReferences.Count = 0 Then
            Me.txtResult.AppendText(If(OrderReferences Is Nothing, "Erreur de la base de données", "Il n'y a pas de commandes en erreur") & vbCrLf)
            Exit Sub
        End If

        'Affichage des commandes a supprimer
        DisplayOrders(OrderReferences)

        'Attente arret du webservice
        Do While (_step = 0)
            ' DoEvents lets cmdContinue_Click run while this handler is still on the stack, and
            ' Sleep keeps the loop from spinning the CPU.
            Application.DoEvents()
            System.Threading.Thread.Sleep(500)
        Loop

        'On désactive la touche abandon pour plus s'y tromper
        Me.cmdQuit.Enabled = False

        'Recuperation des positions de caisse à supprimer
        cashes = getCashDeskCode(OrderReferences)

        'Recuperation des positions avant purge
        ExistingCashes = getCashStates()

        'On effectue le travail
        RestoreOrders(OrderReferences)

        'Attente redemarrage du webservice
        Do While (_step = 1)
            Application.DoEvents()
            System.Threading.Thread.Sleep(500)
        Loop

        'Purge des positions de caisse
        deleteCash(ExistingCashes, cashes)

        'Reactivation de la touche abandonner
        Me.cmdQuit.Enabled = True
    End Sub

    Private Function GetEmptyOrders() As List(Of String)
        Dim request As String
        Dim result As Boolean
        Dim rs As GMDBResultSet = Nothing
        Dim OrderReference As GBString
        Dim res As New List(Of String)

        'Constitution de la requete
        request = "SELECT ExternalRef FROM CurrentOrder"
        ' Keeps only orders with no matching row in SOCurrentOrder, and drops those with a null
        ' ExternalRef, which could not be matched later.
        request += " WHERE Code NOT IN (SELECT Order_Code FROM SOCurrentOrder)"
        request += " AND ExternalRef IS NOT NULL"
        result = MyDallaBex.GGC.ExecuteQueryWithResultNoNbr(request, rs)
        ' Nothing tells the caller the query failed. An empty list means the query worked but
        ' found no orders.
        If Not result Then Return Nothing

        'Chargement des commandes
        Do While Not rs.EOF
            OrderReference = New GBString
            OrderReference.SQLToVB(rs.rdoColumns("ExternalRef").Value)
            res.Add(OrderReference.Value)
            rs.MoveNext()
        Loop

        Return res
    End Function

    Private Function getCashDeskCode(ByVal orderRefs As List(Of String)) As List(Of String)
        Dim res As List(Of String)
        Dim result As Boolean
        Dim rs As GMDBResultSet = Nothing
        Dim request As String
        Dim Order As GDta.GOrder
        Dim Orders As List(Of GDta.GOrder)
        Dim CashDeskCode As String
        Dim CashDeskModelCode As String
        Dim UserCode As String
        Dim SDC As String

        ' ConfirmationNumber in this database holds the same values as ExternalRef in
        ' CurrentOrder, so one reference list serves both databases.
        request = "SELECT * FROM [Order]"
        request += " WHERE ConfirmationNumber IN ("
        Dim first As Boolean = True
        For Each ref As String In orderRefs
            If first Then
                first = False
            Else
                request += ","
            End If
            request += GBString.VBtoSQL(ref)
        Next
        request += ")"

        result = GDta.GGDta.ExecuteQueryWithResultNoNbr(request, rs)
        ' On failure an empty list is returned, so deleteCash then has no patterns and deletes
        ' nothing.
        If Not result Then Return New List(Of String)

        Orders = New List(Of GDta.GOrder)
        Do While Not rs.EOF
            Order = New GDta.GOrder
            InitWithResult(rs, Order)
            Orders.Add(Order)
            rs.MoveNext()
        Loop

        res = New List(Of String)
        For Each Order In Orders
            CashDeskCode = String.Empty
            CashDeskModelCode = String.Empty
            UserCode = String.Empty
            If GetCashStateCodes(Order, CashDeskCode, CashDeskModelCode, UserCode) Then
                ' Each order overwrites companyCode, so the folder that is read and purged belongs
                ' to the last order whose partner and contract were both found.
                companyCode = Order.Contract_CompanyCode.Value
                ' For example, company "C1", user "U2", model "M3" and desk "D4" give
                ' "C1-U2-M3-D4". Orders that share a desk give the same key, which is added only
                ' once.
                SDC = companyCode & "-" & UserCode & "-" & CashDeskModelCode & "-" & CashDeskCode
                If Not res.Contains(SDC) Then res.Add(SDC)
            End If
        Next

        Return res
    End Function

    Private Function getCashStates() As List(Of String)
        Dim res As List(Of String)
        Dim path As String

        path = System.IO.Path.Combine(Me.MyGbasic.GB.GPath, "DB")
        path = System.IO.Path.Combine(path, companyCode)
        path = System.IO.Path.Combine(path, Now.ToString("yyyyMMdd"))
        ' Nothing means the folder did not exist. deleteCash then keeps no files as pre-existing.
        If Not Directory.Exists(path) Then Return Nothing

        Dim files() As String
        files = Directory.GetFiles(path)
        res = New List(Of String)
        For Each file As String In files
            ' Strips the folder and its separator so that only the file name is kept. These names
            ' are then compared by deleteCash.
            res.Add(file.Remove(0, path.Length + 1))
        Next
        Return res
    End Function

    ''' <summary>
    ''' existingCashs is the snapshot taken before the restore. patterns are the desk keys from
    ''' getCashDeskCode. A file is deleted only if it is not in the snapshot and its name starts
    ''' with one of the keys followed by "-".
    ''' </summary>
    Private Sub deleteCash(ByVal existingCashs As List(Of String), ByVal patterns As List(Of String))
        Dim path As String

        path = System.IO.Path.Combine(Me.MyGbasic.GB.GPath, "DB")
        path = System.IO.Path.Combine(path, companyCode)
        ' Today's folder is built the same way as in getCashStates, so the short names match the
        ' snapshot.
        path = System.IO.Path.Combine(path, Now.ToString("yyyyMMdd"))
        If Not Directory.Exists(path) Then Return

        Dim files() As String = Directory.GetFiles(path)
        Dim ShortName As String
        For Each longName As String In files
            ' Same name stripping as in getCashStates, so Contains compares like with like.
            ShortName = longName.Remove(0, path.Length + 1)
            ' Files that already existed before RestoreOrders are kept, whatever their name.
            If existingCashs IsNot Nothing AndAlso existingCashs.Contains(ShortName) Then Continue For
            For Each pattern As String In patterns
                ' The file name starts with "company-user-model-desk-", so a desk whose code only begins alike keeps its files.
                If ShortName.StartsWith(pattern & "-") Then
                    Me.txtResult.AppendText("Suppression de la position : " & longName & vbCrLf)
                    File.Delete(System.IO.Path.Combine(path, longName))
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Copies each column into the GOrder field of the same name through SQLToVB. DeliveryMode is
    ''' assigned directly without conversion.
    ''' </summary>
    Private Sub InitWithResult(ByVal result As GMDBResultSet, ByRef Order As GDta.GOrder)
        With Order
            .Partner_CompanyCode.SQLToVB(result.rdoColumns("Partner_CompanyCode").Value)
            .Partner_Code.SQLToVB(result.rdoColumns("Partner_Code").Value)
            .Contract_CompanyCode.SQLToVB(result.rdoColumns("Contract_CompanyCode").Value)
            .Contract_Code.SQLToVB(result.rdoColumns("Contract_Code").Value)
            .InternalRef.SQLToVB(result.rdoColumns("InternalRef").Value)
            .Contact_CompanyCode.SQLToVB(result.rdoColumns("Contact_CompanyCode").Value)
            .Contact_ContactID.SQLToVB(result.rdoColumns("Contact_ContactID").Value)

            .TicketSellerID.SQLToVB(result.rdoColumns("TicketSellerID").Value)
            .TicketSellerName.SQLToVB(result.rdoColumns("TicketSellerName").Value)
            .OrderDate.SQLToVB(result.rdoColumns("OrderDate").Value)
            .AccountingDate.SQLToVB(result.rdoColumns("AccountingDate").Value)
            .InsertDate.SQLToVB(result.rdoColumns("InsertDate").Value)
            .PaymentTransactionCode.SQLToVB(result.rdoColumns("PaymentTransactionCode").Value)
            .VoucherNumber.SQLToVB(result.rdoColumns("VoucherNumber").Value)
            .OrderID.SQLToVB(result.rdoColumns("OrderID").Value)
            .CanceledOrderId.SQLToVB(result.rdoColumns("CanceledOrderId").Value)
            .ConfirmationNumber.SQLToVB(result.rdoColumns("ConfirmationNumber").Value)
            .DeliveryMode = result.rdoColumns("DeliveryMode").Value

        End With
    End Sub

    ''' <summary>
    ''' Renvoit les références de la caisse
    ''' </summary>
    ''' <param name="ST">La commande</param>
    ''' <param name="CashDeskCode">renvoyé</param>
    ''' <param name="CashDeskModelCode">renvoyé</param>
    ''' <param name="UserCode">renvoyé</param>

    Private Function GetCashStateCodes(ByVal ST As Gdta.GOrder, ByRef CashDeskCode As String, ByRef CashDeskModelCode As String, ByRef UserCode As String) As Boolean
        Dim Partner As New GPartner
        Dim Contract As New GContract
        Dim res As Boolean

        ' The partner gives the desk and user codes. If it is not found, the order yields no key
        ' and getCashDeskCode skips it.
        res = Partner.Find(ST.Partner_CompanyCode, ST.Partner_Code)
        If res Then
            CashDeskCode = Partner.CashDeskCode.Value
            UserCode = Partner.UserCode.Value
        Else
            Return False
        End If
        ' The contract gives the model code. If it is not found, False is returned even though
        ' CashDeskCode and UserCode were already set. The caller ignores them in that case.
        res = Contract.Find(ST.Contract_CompanyCode, ST.Contract_Code)
        If res Then
            CashDeskModelCode = Contract.CashDeskModelCode.Value
        Else
            Return False
        End If

        Return res
    End Function

    ''' <summary>
    ''' Opens a transaction on the GGC database first, then one on GGDta only after both deletes
    ''' succeed. Any failure before that rolls back GGC alone.
    ''' </summary>
    Private Sub RestoreOrders(ByVal orderRefs As List(Of String))
        Dim res As Boolean

        res = MyDallaBex.GGC.BeginTransaction()
        If Not res Then
            Me.txtResult.AppendText("Erreur de la base de données" & vbCrLf)
            Me.cmdQuit.Enabled = True
            Return
        End If

        'Suppression des payments
        Me.txtResult.AppendText("Suppression des payments" & vbCrLf)
        ' Payments are deleted before the orders, within the same GGC transaction.
        res = DelPayment(orderRefs)
        If res Then
            Me.txtResult.AppendText("OK" & vbCrLf)
        Else
            Me.txtResult.AppendText("Erreur de la base de données" & vbCrLf)
            MyDallaBex.GGC.EndTransaction(False)
            Me.cmdQuit.Enabled = True
            Return
        End If

        Me.txtResult.AppendText("Suppression des commandes" & vbCrLf)
        res = DelOrder(orderRefs)
        If res Then
            Me.txtResult.AppendText("OK" & vbCrLf)
        Else
            Me.txtResult.AppendText("Erreur de la base de données" & vbCrLf)
            MyDallaBex.GGC.EndTransaction(False)
            Me.cmdQuit.Enabled = True
            Return
        End If


        ' A failure here must also roll back the GGC deletes, which have not been committed yet.
        res = GGDta.BeginTransaction
        If Not res Then
            Me.txtResult.AppendText("Erreur de la base de données" & vbCrLf)
            MyDallaBex.GGC.EndTransaction(False)
            Me.cmdQuit.Enabled = True
            Return
        End If

        Me.txtResult.AppendText("Déflagage des commandes" & vbCrLf)
        res = UnflagOrder(orderRefs)
        If res Then
            Me.txtResult.AppendText("OK" & vbCrLf)
        Else
            ' The failure is not returned at once. res is passed to both EndTransaction calls
            ' below, which then roll back.
            Me.txtResult.AppendText("Erreur de la base de données" & vbCrLf)
        End If

        ' Both transactions end with the same flag: both commit on success, both roll back on
        ' failure. GGDta is ended first.
        GGDta.EndTransaction(res)
        MyDallaBex.GGC.EndTransaction(res)

        If Not res Then
            Me.txtResult.AppendText("L'opération a échoué, consultez les logs des BDD" & vbCrLf)
            Me.cmdQuit.Enabled = True
            Exit Sub
        End If

        Me.txtResult.AppendText(vbCrLf & vbCrLf)
        Me.txtResult.AppendText("Intégrez les commandes en attente puis redémarrez le Web service DORMEVO" & vbCrLf)
        Me.txtResult.AppendText(vbCrLf & vbCrLf)
        Me.txtResult.AppendText("Cliquez sur le bouton continuer quand vous aurez fini" & vbCrLf)

        'on autorise un clique de 'continuer'
        Me.cmdContinue.Enabled = True
    End Sub


    ''' <summary>
    ''' Deletes the EncashPaymentOrder rows whose ExternalRef is in the list. Each value is quoted
    ''' by GBString.VBtoSQL.
    ''' </summary>
    Private Function DelPayment(ByVal orderRef As List(Of String)) As Boolean
        Dim request As String

        request = "DELETE FROM EncashPaymentOrder"
        request += " WHERE ExternalRef IN ("
        Dim first As Boolean = True
        For Each ref As String In orderRef
            If first Then
                first = False
            Else
                request += ","
            End If
            request += GBString.VBtoSQL(ref)
        Next
        request += ")"
        Return MyDallaBex.GGC.ExecuteQuery(request)
    End Function

    ''' <summary>
    ''' Deletes the CurrentOrder rows themselves. Once they are gone, the orders no longer appear in
    ''' GetEmptyOrders.
    ''' </summary>
    Private Function DelOrder(ByVal orderRef As List(Of String)) As Boolean
        Dim request As String

        request = "DELETE FROM CurrentOrder"
        request += " WHERE ExternalRef IN ("
        Dim first As Boolean = True
        For Each ref As String In orderRef
            If first Then
                first = False
            Else
                request += ","
            End If
            request += GBString.VBtoSQL(ref)
        Next
        request += ")"
        Return Me.MyDallaBex.GGC.ExecuteQuery(request)
    End Function

    Private Function UnflagOrder(ByVal orderRef As List(Of String)) As Boolean
        Dim nul As New GBDate
        Dim request As String

        ' The null date is formatted for the database type given by GGDta.BaseType, so the UPDATE
        ' clears AccountingDate rather than writing a real date.
        nul.SetDateNull()
        request = "UPDATE [Order] SET" & _
            " AccountingDate = " & nul.DateVBtoSQL(GDta.GGDta.BaseType)

        ' Rows are matched on ConfirmationNumber, the same key used by getCashDeskCode.
        request += " WHERE ConfirmationNumber IN ("
        Dim first As Boolean = True
        For Each ref As String In orderRef
            If first Then
                first = False
            Else
                request += ","
            End If
            request += GBString.VBtoSQL(ref)
        Next
        request += ")"
        Return GGDta.ExecuteQuery(request)
    End Function

    Private Sub DisplayOrders(ByVal orderReferences As List(Of String))
        Me.txtResult.AppendText("Il y a " & orderReferences.Count & " commandes en erreur" & vbCrLf)
        Dim cpt As Integer = 0
        For Each ref As String In orderReferences
            Me.txtResult.AppendText(ref)
            cpt += 1
            ' Six references per line. For example, with 7 references, the sixth ends its line and
            ' the seventh is followed by ", " before the two blank lines.
            If cpt Mod 6 = 0 Then
                Me.txtResult.AppendText(vbCrLf)
            Else
                Me.txtResult.AppendText(", ")
            End If
        Next
        Me.txtResult.AppendText(vbCrLf & vbCrLf)
        Me.txtResult.AppendText("Arretez le web service DORMEVO et intégrez les commandes en attente" & vbCrLf)
        Me.txtResult.AppendText(vbCrLf & vbCrLf)
        Me.txtResult.AppendText("Cliquez sur le bouton continuer quand vous aurez fini" & vbCrLf)
        ' Shows and enables Continue for the first pause. The click moves _step from 0 to 1.
        Me.cmdContinue.Visible = True
        Me.cmdContinue.Enabled = True
    End Sub

    Private Sub cmdContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdContinue.Click
        ' Each click advances _step by one stage. Disabling the button stops a double click from
        ' skipping the second pause.
        _step += 1
        Me.cmdContinue.Enabled = False
    End Sub

End Class
