Imports Microsoft.Win32

''' <summary>
''' A workstation of its own for the order check (001), in the folder Root: the suite's registry
''' folders point at it; GData.ini, DallaBex.ini, GDta.ini and the model database as shipped, the
''' two ini naming the DSNs given; a DallaBex and a DTA database (Access DSNs to Root/DB, or SQL
''' Server DSNs to the MariaDB databases DallaBex and GDta) holding three web orders of company 1,
''' each with its payment and accounted in the DTA database: two without a sale line (unpaid) and
''' one with its line (paid); and today's position files (GPath/DB/1/yyyyMMdd) of the web cash
''' desk and of another cash desk. NewRun writes the files that the web service's new run makes.
''' </summary>
Public Class CheckOrdersWorkstation
    Private Const General As String = ".Default\Software\IXNOREL\GENERAL"
    Public Shared ReadOnly Unpaid() As String = {"WEB-1001", "WEB-1002"}
    Public Const Paid As String = "WEB-1003"
    ''' <summary>Company-user-model-desk of the web orders' partner and contract, and of another cash desk.</summary>
    Public Const WebDesk As String = "1-WEB-INTERNET-90"
    Public Const OtherDesk As String = "1-ANNA-CAISSE-01"

    Public Shared Sub Setup(ByVal root As String, ByVal sqlServer As Boolean, ByVal dallaBexDsn As String, ByVal dtaDsn As String)
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In {"G7Path", "GPath", "GLocalPath"}
                key.SetValue(name, root)
            Next
        End Using
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        For Each folder As String In {"ini", "LocalIni", "ModelDB", Path.Combine("Model", "ActionPad")}
            Directory.CreateDirectory(Path.Combine(root, folder))
        Next
        File.Copy(Path.Combine(bin, "DB", "GData.ini"), Path.Combine(root, "ini", "GData.ini"), True)
        File.Copy(Path.Combine(bin, "GDta.ini"), Path.Combine(root, "ini", "GDta.ini"), True)
        File.Copy(Path.Combine(bin, "DallaBex.ini"), Path.Combine(root, "LocalIni", "DallaBex.ini"), True)
        File.Copy(Path.Combine(bin, "ModelDB", "DallaBex.mdb"), Path.Combine(root, "ModelDB", "DallaBex.mdb"), True)
        Call New GConfig(Path.Combine(root, "ini", "GDta.ini")).WriteString("Database", "GDta", dtaDsn)
        Dim dallaBexIni As New GConfig(Path.Combine(root, "LocalIni", "DallaBex.ini"))
        dallaBexIni.WriteString("Database", "DallaBex", dallaBexDsn)
        dallaBexIni.WriteString("LocalDatabase", "DallaBexLocal", dallaBexDsn & "Local")
        If sqlServer Then
            GDsn.MakeDsnSQLServer(dallaBexDsn, "(local)", "DallaBex").Save(False)
            GDsn.MakeDsnSQLServer(dtaDsn, "(local)", "GDta").Save(False)
        Else
            GDsn.MakeDsnAccess(dallaBexDsn, Path.Combine(root, "DB", "DallaBex.MDB")).Save(False)
            GDsn.MakeDsnAccess(dtaDsn, Path.Combine(root, "DB", "GDta.MDB")).Save(False)
        End If
        GBGlobal.GB.Init(False)

        Dim refs() As String = {Unpaid(0), Unpaid(1), Paid}
        Using dallaBex As New GMDB, dta As New GMDB
            Check(dallaBex.Init(dallaBexDsn) AndAlso dta.Init(dtaDsn) AndAlso dta.ExecuteQuery("DELETE FROM [Order]"))
            For i As Integer = 0 To refs.Length - 1
                Dim code As String = "01000100" & i
                Check(dallaBex.ExecuteQueryWithParameters("DELETE FROM SOCurrentOrder WHERE Order_Code = @p0", code) AndAlso
                      dallaBex.ExecuteQueryWithParameters("DELETE FROM CurrentOrder WHERE Code = @p0", code) AndAlso
                      dallaBex.ExecuteQueryWithParameters("DELETE FROM EncashPaymentOrder WHERE ExternalRef = @p0", refs(i)))
                Check(dallaBex.ExecuteQueryWithParameters("INSERT INTO CurrentOrder (CompanyCode, Code, ExternalRef, OrderDate, TotalAmount) VALUES ('1', @p0, @p1, @p2, 45)", code, refs(i), Today) AndAlso
                      dallaBex.ExecuteQueryWithParameters("INSERT INTO EncashPaymentOrder (CompanyCode, Code, ExternalRef, Amount, PaymentDate) VALUES ('1', @p0, @p1, 45, @p2)", code, refs(i), Today) AndAlso
                      dta.ExecuteQueryWithParameters("INSERT INTO [Order] (InternalRef, Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code, OrderDate, AccountingDate, InsertDate, ConfirmationNumber, DeliveryMode) VALUES (@p0, '1', 'WEBSHOP', '1', 'WEB', @p1, @p1, @p1, @p2, 0)", i + 1, Today, refs(i)))
                If refs(i) = Paid Then Check(dallaBex.ExecuteQueryWithParameters("INSERT INTO SOCurrentOrder (CompanyCode, InternalRef, Order_CompanyCode, Order_Code, ExternalRef, TicketLabel, Quantity, Amount) VALUES ('1', @p0, '1', @p1, @p2, 'Day pass', 1, 45)", i + 1, code, refs(i)))
            Next
            Check(dta.ExecuteQuery("DELETE FROM Partner") AndAlso dta.ExecuteQuery("DELETE FROM Contract") AndAlso
                  dta.ExecuteQuery("INSERT INTO Partner (CompanyCode, Code, CashDeskCode, UserCode) VALUES ('1', 'WEBSHOP', '90', 'WEB')") AndAlso
                  dta.ExecuteQuery("INSERT INTO Contract (CompanyCode, Code, CashDeskModelCode) VALUES ('1', 'WEB', 'INTERNET')"))
        End Using
        Dim day As String = PositionFolder(root)
        If Directory.Exists(day) Then Directory.Delete(day, True)
        WritePositions(root, "1")
    End Sub

    ''' <summary>The position files that the web service's new run writes after the orders are taken again.</summary>
    Public Shared Sub NewRun(ByVal root As String)
        WritePositions(root, "2")
    End Sub

    Public Shared Function PositionFolder(ByVal root As String) As String
        Return Path.Combine(root, "DB", "1", Now.ToString("yyyyMMdd"))
    End Function

    Private Shared Sub WritePositions(ByVal root As String, ByVal run As String)
        Directory.CreateDirectory(PositionFolder(root))
        For Each desk As String In {WebDesk, OtherDesk}
            File.WriteAllText(Path.Combine(PositionFolder(root), desk & "-" & run & ".pos"), "position " & run & " of " & desk)
        Next
    End Sub

    Private Shared Sub Check(ByVal ok As Boolean)
        If Not ok Then Throw New InvalidOperationException(GBGlobal.GB.Error.ToString())
    End Sub
End Class
