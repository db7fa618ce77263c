''' <summary>Entry point of the customer reports: the one GGReportClient of the process.</summary>
Public Class GRCGlobal
    Private Shared ReadOnly mvarGRC As New GGReportClient

    Public ReadOnly Property GRC() As GGReportClient
        Get
            Return mvarGRC
        End Get
    End Property
End Class

''' <summary>
''' The customer reports: the mailing file and the reports (Crystal, through GUI.GReportDoc) of a
''' customer's follow-up, of orders and of payment orders, on the customer database of DallaBex.
''' Report files are G7Path\DesignReport\&lt;name&gt;.rpt; the mailing file is
''' G7Path\WorkDb\MailingClient.csv (one customer a line, fields separated by ";").
''' </summary>
Public Class GGReportClient
    Public [Error] As New GBasic.GError

    Friend ReadOnly Property Session() As DallaBex.GDallaBex
        Get
            Return New DallaBex.GGCGlobal().GGC
        End Get
    End Property

    Friend Shared ReadOnly Property MailingFile() As String
        Get
            Dim gb As GBasic.GGBasic = GBasic.GBGlobal.GB
            Return gb.ConcatDirectoryFile(gb.G7Path, "WorkDb\MailingClient.csv")
        End Get
    End Property

    ''' <summary>True when the customer database is connected.</summary>
    Public Function Init() As Boolean
        If Session.IsConnected Then Return True
        [Error].InitWithString("The customer database is not connected", GBasic.GDeclaration.EErrorLevel.ELError, "GGReportClient", "Init")
        Return False
    End Function

    ''' <summary>Starts the mailing file: anew with its header line when Replace, else kept when it exists.</summary>
    Public Function CreateMailingClientTable(ByVal Replace As Boolean) As Boolean
        Try
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(MailingFile))
            If Replace OrElse Not IO.File.Exists(MailingFile) Then
                IO.File.WriteAllText(MailingFile, String.Join(";", GMailingClient.Header) & Environment.NewLine)
            End If
            Return True
        Catch ex As Exception
            [Error].InitWithString(ex.Message, GBasic.GDeclaration.EErrorLevel.ELError, "GGReportClient", "CreateMailingClientTable", MailingFile)
            Return False
        End Try
    End Function

    ''' <summary>Copies the customer's name and address into the mailing line.</summary>
    Public Function CopyClientToMailingClient(ByVal Client As DallaBex.GClient, ByVal MailingClient As GMailingClient) As Boolean
        If Client Is Nothing Then Return False
        MailingClient.Values = New String() {Client.Code.Value, Client.Name.Value, Client.SurName.Value, Client.Address1.Value, Client.Address2.Value, Client.Address3.Value,
                                             Client.Address4.Value, Client.PostCode.Value, Client.Town.Value, Client.Country_ListCode.Value, Client.Mail.Value}
        Return True
    End Function

    ''' <summary>Replaces the view Name of the customer database by Query (as 024 makes its CClient view).</summary>
    Friend Function MakeView(ByVal Name As String, ByVal Query As String) As Boolean
        If Session.BaseType = GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess Then
            Session.ExecuteQuery("DROP TABLE " & Name)
        Else
            Session.ExecuteQuery("DROP VIEW " & Name)
        End If
        If Session.ExecuteQuery("CREATE VIEW " & Name & " AS (" & Query & ")") Then Return True
        [Error] = Session.Error
        Return False
    End Function

    ''' <summary>The view Name holds the one row of TableName of that code; False without a code.</summary>
    Friend Function MakeDetailView(ByVal Name As String, ByVal TableName As String, ByVal Code As GBasic.GBString) As Boolean
        If Code Is Nothing Then Return False
        Return MakeView(Name, "SELECT * FROM " & TableName & " WHERE Code" & Code.VBtoSQLEgal)
    End Function

    ''' <summary>Runs the report File on the customer database, with Selection and Formulas, to Destination.</summary>
    Friend Sub Run(ByVal File As String, ByVal Title As String, ByVal Selection As String, ByVal Destination As GUI.GReportViewer.DestinationEnum, ByVal ParamArray Formulas() As String)
        Dim gb As GBasic.GGBasic = GBasic.GBGlobal.GB
        Using report As New GUI.GReportDoc
            report.ReportFileName = gb.ConcatDirectoryFile(gb.G7Path, "DesignReport\" & File)
            report.WindowTitle = Title
            report.ReportTitle = Title
            report.Connect = "DSN=" & Session.DSN & ";UID=" & gb.UserName & ";PWD=" & gb.Password & ";"
            If Selection <> "" Then report.SelectionFormula = Selection
            For i As Integer = 0 To Formulas.Length - 1
                report.FFormulas(CShort(i)) = Formulas(i)
            Next
            report.Destination = Destination
            report.Action = 1
        End Using
    End Sub
End Class

''' <summary>The order list of the report (the type of GGlobal.MROrderList).</summary>
Public Class GMROrderList
End Class

''' <summary>One line of the mailing file: a customer's name and address.</summary>
Public Class GMailingClient
    Friend Shared ReadOnly Header() As String = {"Code", "Name", "SurName", "Address1", "Address2", "Address3", "Address4", "PostCode", "Town", "Country", "Mail"}
    Friend Values() As String = {}

    ''' <summary>Appends the line to the mailing file.</summary>
    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        Try
            IO.File.AppendAllText(GGReportClient.MailingFile, String.Join(";", Array.ConvertAll(Values, Function(v) If(v, "").Replace(";", ","))) & Environment.NewLine)
            Return True
        Catch ex As Exception
            Dim grc As GGReportClient = New GRCGlobal().GRC
            grc.Error.InitWithString(ex.Message, GBasic.GDeclaration.EErrorLevel.ELError, "GMailingClient", "AddNew", GGReportClient.MailingFile)
            Return False
        End Try
    End Function
End Class

''' <summary>A customer's follow-up: the sale operations of the customer (ClientFollowup.rpt).</summary>
Public Class GReportClientFollowup
    ''' <summary>True when the customer has sale operations to show.</summary>
    Public Function Make(ByVal ClientCode As GBasic.GBString) As Boolean
        Dim grc As GGReportClient = New GRCGlobal().GRC
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim count As Integer
        Return grc.Session.ExecuteQueryWithResult("SELECT InternalRef FROM ClientSaleOperation WHERE ClientCompanyCode" & grc.Session.CompanyCode.VBtoSQLEgal & " AND ClientCode" & ClientCode.VBtoSQLEgal, rs, count) AndAlso count > 0
    End Function

    Public Sub Edit(ByVal ClientCode As GBasic.GBString, ByVal Destination As GUI.GReportViewer.DestinationEnum)
        Dim grc As GGReportClient = New GRCGlobal().GRC
        grc.Run("ClientFollowup.rpt", ClientCode.Value, "{ClientSaleOperation.ClientCode}='" & ClientCode.Value & "'", Destination)
    End Sub
End Class

''' <summary>The orders of a list (the view ROrderList, OrderList.rpt) or one order (OrderDetail.rpt).</summary>
Public Class GReportOrderList
    ''' <summary>The report's orders become the rows of Query; NoStatus: the company keeps no order status list.</summary>
    Public Function Make(ByVal Query As String, ByVal NoStatus As Boolean) As Boolean
        Return New GRCGlobal().GRC.MakeView("ROrderList", Query)
    End Function

    Public Function MakeDetail(ByVal TableName As String, ByVal Code As GBasic.GBString) As Boolean
        Return New GRCGlobal().GRC.MakeDetailView("ROrderList", TableName, Code)
    End Function

    Public Sub Edit(ByVal Kind As String, ByVal Name As String, ByVal StatusLabel As String, ByVal Code As GBasic.GBString, ByVal Destination As GUI.GReportViewer.DestinationEnum, ByVal Title As GBasic.GBString, ByVal ByOrder As Boolean)
        Call New GRCGlobal().GRC.Run(If(Kind = "2", "OrderDetail.rpt", "OrderList.rpt"), Title.Value, "", Destination,
                                     "FStatus='" & StatusLabel & "'", "FName='" & Name & "'", "FOrder='" & If(Code Is Nothing, "", Code.Value) & "'", "FByOrder=" & If(ByOrder, "1", "0"))
    End Sub
End Class

''' <summary>The payment orders of a list (the view RPaymentOrderList, PaymentOrderList.rpt) or one of them (PaymentOrderDetail.rpt).</summary>
Public Class GReportPaymentOrderList
    Public Function Make(ByVal Query As String) As Boolean
        Return New GRCGlobal().GRC.MakeView("RPaymentOrderList", Query)
    End Function

    Public Function MakeDetail(ByVal TableName As String, ByVal Code As GBasic.GBString) As Boolean
        Return New GRCGlobal().GRC.MakeDetailView("RPaymentOrderList", TableName, Code)
    End Function

    Public Sub Edit(ByVal Kind As String, ByVal Name As String, ByVal StatusLabel As String, ByVal Code As GBasic.GBString, ByVal Destination As GUI.GReportViewer.DestinationEnum)
        Call New GRCGlobal().GRC.Run(If(Kind = "2", "PaymentOrderDetail.rpt", "PaymentOrderList.rpt"), StatusLabel, "", Destination,
                                     "FStatus='" & StatusLabel & "'", "FName='" & Name & "'", "FPaymentOrder='" & If(Code Is Nothing, "", Code.Value) & "'")
    End Sub
End Class
