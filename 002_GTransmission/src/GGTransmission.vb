Imports System.IO

''' <summary>
''' The transmission library: its settings database (the cash desk's transmission configuration
''' and partial transmission dates), the destinations (TransNet), the mail settings, the partial
''' accounting and invoicing exports and imports, the sending of cash states and the journal.
''' GTransmission reads GLocalPath\LocalIni\GTransmission.ini ([Database] GTransmission = the DSN,
''' default GTransmission); a DSN that does not exist becomes an Access DSN to
''' GLocalPath\LocalDB\GTransmission.MDB (schema GTransmission.sql).
''' </summary>
Public Class GGTransmission
    Private ReadOnly mvarError As New GError
    Private ReadOnly mvarTransNet As New GTransNet
    Private ReadOnly mvarConfigMail As New GConfigMail
    Private ReadOnly mvarLog As New GLogFile
    Private mvarMDB As GMDB
    Private mvarDSN As String = ""
    Private mvarLogEnabled As Boolean

    ''' <summary>The transfer file of the partial exports and imports (Model\PartialDataTransfer under G7Path).</summary>
    Friend Shared ReadOnly Property TransferFile() As String
        Get
            Return GBGlobal.GB.G7Path & "\Model\PartialDataTransfer\GImportExport.mdb"
        End Get
    End Property

    ''' <summary>A path as the code writes it (backslashes) as the path of the file here.</summary>
    Friend Shared Function LocalPath(ByVal WindowsPath As String) As String
        Return If(Path.DirectorySeparatorChar = "\"c, WindowsPath, WindowsPath.Replace("\"c, "/"c))
    End Function

#Region "Start-up and database"
    Public Function Init() As Boolean
        Dim config As New GConfig(GBGlobal.GB.ConcatDirectoryFile(GBGlobal.GB.GLocalPath, "LocalIni\GTransmission.ini"))
        config.ReadString("Database", "GTransmission", "GTransmission", mvarDSN)
        If GDsn.GetDSN(mvarDSN) Is Nothing Then
            GDsn.MakeDsnAccess(mvarDSN, GBGlobal.GB.ConcatDirectoryFile(GBGlobal.GB.GLocalPath, "LocalDB\GTransmission.MDB")).Save(False)
        End If
        Return ConnectDB()
    End Function

    ''' <summary>Opens the accounting database of the company (partial accounting exports and imports).</summary>
    Public Function InitGA(ByVal CompanyCode As GBString) As Boolean
        Return GAccount.GAGlobal.GA.Init(CompanyCode)
    End Function

    ''' <summary>Opens the invoicing database of the company (partial invoicing exports and imports).</summary>
    Public Function InitGI(ByVal CompanyCode As GBString) As Boolean
        Return GInvoicing.GIGlobal.GI.Init(CompanyCode)
    End Function

    Public ReadOnly Property [Error]() As GError
        Get
            Return mvarError
        End Get
    End Property

    Public ReadOnly Property DSN() As String
        Get
            Return mvarDSN
        End Get
    End Property

    Public ReadOnly Property TransNet() As GTransNet
        Get
            Return mvarTransNet
        End Get
    End Property

    Public ReadOnly Property ConfigMail() As GConfigMail
        Get
            Return mvarConfigMail
        End Get
    End Property

    Public Function ConnectDB() As Boolean
        DisconnectDB()
        mvarMDB = New GMDB
        If mvarMDB.Init(mvarDSN) Then Return True
        SetError(GBGlobal.GB.Error.message.Message, "ConnectDB", mvarDSN)
        mvarMDB = Nothing
        Return False
    End Function

    Public Sub DisconnectDB()
        If mvarMDB IsNot Nothing Then mvarMDB.Dispose()
        mvarMDB = Nothing
    End Sub

    Public Function BeginTransaction() As Boolean
        Return mvarMDB.BeginTransaction()
    End Function

    Public Function EndTransaction(ByVal Result As Boolean) As Boolean
        Return mvarMDB.EndTransaction(Result)
    End Function

    ''' <summary>A statement on the transmission database with parameters @p0, @p1...; a failure goes to Error.</summary>
    Friend Function ExecuteQuery(ByVal Method As String, ByVal Query As String, ByVal ParamArray Values() As Object) As Boolean
        If mvarMDB IsNot Nothing AndAlso mvarMDB.ExecuteQueryWithParameters(Query, Values) Then Return True
        SetError(GBGlobal.GB.Error.message.Message, Method, Query)
        Return False
    End Function

    Friend Function ExecuteQueryWithResult(ByVal Method As String, ByVal Query As String, ByRef Result As GMDBResultSet, ByRef Count As Integer, ByVal ParamArray Values() As Object) As Boolean
        If mvarMDB IsNot Nothing AndAlso mvarMDB.ExecuteQueryWithParameters(Query, Result, Count, Values) Then Return True
        SetError(GBGlobal.GB.Error.message.Message, Method, Query)
        Return False
    End Function

    Friend Sub SetError(ByVal Message As String, ByVal Method As String, Optional ByVal Info As String = "")
        mvarError.InitWithString(Message, GBasic.GDeclaration.EErrorLevel.ELError, "GGTransmission", Method, Info)
    End Sub

    ''' <summary>Deletes the company's transmission configuration (frmConfig saves it again row by row).</summary>
    Public Function DeleteAllTransmissionConfig(ByVal CompanyCode As GBString, ByVal GCommit As Boolean) As Boolean
        If GCommit Then BeginTransaction()
        Dim ok As Boolean = ExecuteQuery("DeleteAllTransmissionConfig", "DELETE FROM TransmissionConfig WHERE CompanyCode = @p0", CompanyCode)
        If GCommit Then EndTransaction(ok)
        Return ok
    End Function
#End Region

#Region "Cash desks"
    ''' <summary>The cash desks of the company that have a transmission configuration, this one left out.</summary>
    Public Function GetAllConfiguredCashDesks(ByVal CompanyCode As GBString, ByVal CashDeskCode As GBString, ByRef CashDesks As GCollectionGCashDeskList) As Boolean
        Dim rs As GMDBResultSet = Nothing
        Dim n As Integer
        If Not ExecuteQueryWithResult("GetAllConfiguredCashDesks", "SELECT CashDeskCode, CurrentTransmission FROM TransmissionConfig WHERE CompanyCode = @p0 AND CashDeskCode <> @p1 ORDER BY CashDeskCode", rs, n, CompanyCode, CashDeskCode) Then Return False
        CashDesks = New GCollectionGCashDeskList
        Do While Not rs.EOF
            Dim item As New GCashDeskList
            item.CashDeskCode.SQLToVB(rs.rdoColumns("CashDeskCode").Value)
            item.TMethod = CType(CInt(rs.rdoColumns("CurrentTransmission").Value), GDeclaration.ECurrentTransmission)
            Dim desk As New GData.GCashDesk
            If New GData.GDGlobal().GD.FindCashDesk(CompanyCode, item.CashDeskCode, desk) Then item.CashDeskLabel.Value = desk.Label.Value
            CashDesks.Add(item, item.CashDeskCode.Value)
            rs.MoveNext()
        Loop
        Return True
    End Function

    ''' <summary>The cash desks of the company in GData, this one left out, each with the means of its configuration.</summary>
    Public Function GetGDCashDesks(ByVal CompanyCode As GBString, ByVal CashDeskCode As GBString, ByRef CashDesks As GCollectionGCashDeskList) As Boolean
        Dim rs As GMDBResultSet = Nothing
        Dim n As Integer
        Dim sql As String = "SELECT Code, Label FROM CashDesk WHERE CompanyCode" & CompanyCode.VBtoSQLEgal & " AND Code" & CashDeskCode.VBtoSQLDiff & " ORDER BY Code"
        If Not New GData.GDGlobal().GD.ExecuteQueryWithResult(sql, rs, n) Then
            SetError(GBGlobal.GB.Error.message.Message, "GetGDCashDesks", sql)
            Return False
        End If
        CashDesks = New GCollectionGCashDeskList
        Do While Not rs.EOF
            Dim item As New GCashDeskList
            item.CashDeskCode.SQLToVB(rs.rdoColumns("Code").Value)
            item.CashDeskLabel.SQLToVB(rs.rdoColumns("Label").Value)
            Dim config As New GTransmissionConfig
            If GTransmissionConfig.FindByCashDeskCode(CompanyCode, item.CashDeskCode, config) Then item.TMethod = config.Current
            CashDesks.Add(item, item.CashDeskCode.Value)
            rs.MoveNext()
        Loop
        Return True
    End Function

    ''' <summary>The local WorkTrans folder, where packages and cash states sent to this site arrive.</summary>
    Public Function GetLocalWorkTrans() As String
        Return GBGlobal.GB.ConcatDirectoryFile(GBGlobal.GB.GPath, "WorkTrans")
    End Function

    ''' <summary>Cleans the cash desk for a new start: the files left in its WorkTrans folder (and its packages) are deleted.</summary>
    Public Function ScrubCashDesk(ByVal CompanyCode As GBString, ByVal CashDeskCode As GBString) As Boolean
        If GBGlobal.GB.DeleteAllDirectory(GetLocalWorkTrans()) AndAlso GBGlobal.GB.MakeDirectory(GetLocalWorkTrans()) Then Return True
        SetError(GBGlobal.GB.Error.message.Message, "ScrubCashDesk", CashDeskCode.Value)
        Return False
    End Function
#End Region

#Region "Partial exports and imports"
    Public Function FindPartialTransDate(ByVal CompanyCode As GBString, ByVal TFunction As GDeclaration.ETypeOfTransmission, ByRef PartialTransDate As GPartialTransDate) As Boolean
        Return PartialTransDate.Find(CompanyCode, TFunction)
    End Function

    ''' <summary>
    ''' The range of the next partial export: from the day after the last one (the season's start
    ''' when there was none) to yesterday.
    ''' </summary>
    Public Function GetDatesFromPTD(ByVal CompanyCode As GBString, ByVal TFunction As GDeclaration.ETypeOfTransmission, ByRef StartDate As GBDate, ByRef EndDate As GBDate) As Boolean
        Dim ptd As New GPartialTransDate
        If ptd.Find(CompanyCode, TFunction) Then
            StartDate.Value = ptd.TransmissionDate.Value.Date.AddDays(1)
        Else
            StartDate.Value = New GData.GDGlobal().GD.GDConfig.StartDate.Value.Date
        End If
        EndDate.Value = Today.AddDays(-1)
        If EndDate.Value < StartDate.Value Then EndDate.Value = StartDate.Value
        Return True
    End Function

    Public Function CreateAccountingPEBase(ByRef CompanyCode As GBString, ByRef StartDate As GBDate, ByRef EndDate As GBDate) As GDeclaration.EFunctionReturn
        Return ReportFailure(New GMAccountSQLPE().CreatePartialExportBase(CompanyCode, StartDate, EndDate), "CreateAccountingPEBase")
    End Function

    Public Function MarkAndSaveAccounting(ByRef CompanyCode As GBString, ByRef PartialTransDate As GPartialTransDate, ByRef StartDate As GBDate, ByRef EndDate As GBDate) As Boolean
        If New GMAccountSQLPE().MarkAndSave(CompanyCode, PartialTransDate, StartDate, EndDate) Then Return True
        If mvarError.message.Message = "" Then SetError(GBGlobal.GB.Error.message.Message, "MarkAndSaveAccounting")
        Return False
    End Function

    ''' <summary>CheckInvoices: an invoice that the accounting data of the range refers to and that invoicing lacks gives eExceptionInvoicingMissing.</summary>
    Public Function CreateInvoicingPEBase(ByRef CompanyCode As GBString, ByRef StartDate As GBDate, ByRef EndDate As GBDate, ByVal CheckInvoices As Boolean) As GDeclaration.EFunctionReturn
        Return ReportFailure(New GMInvoicingSQLPE().CreatePartialExportBase(CompanyCode, StartDate, EndDate, CheckInvoices), "CreateInvoicingPEBase")
    End Function

    Public Function MarkAndSaveInvoicing(ByRef CompanyCode As GBString, ByRef PartialTransDate As GPartialTransDate, ByRef StartDate As GBDate, ByRef EndDate As GBDate) As Boolean
        If New GMInvoicingSQLPE().MarkAndSave(CompanyCode, PartialTransDate, StartDate, EndDate) Then Return True
        If mvarError.message.Message = "" Then SetError(GBGlobal.GB.Error.message.Message, "MarkAndSaveInvoicing")
        Return False
    End Function

    Private Function ReportFailure(ByVal Result As GDeclaration.EFunctionReturn, ByVal Method As String) As GDeclaration.EFunctionReturn
        If Result = GDeclaration.EFunctionReturn.EInternalError Then SetError(GBGlobal.GB.Error.message.Message, Method, GBGlobal.GB.Error.Info)
        Return Result
    End Function

    ''' <summary>Zips the transfer file (compacted first) into ZipFile; MultiVolume as ZIPFiles takes it.</summary>
    Public Function BasicZipImportExport(ByVal BasePath As String, ByVal ZipFile As String, ByVal MultiVolume As Boolean) As Boolean
        Dim files As New GCollectionString
        GBGlobal.GB.CompactDatabase(TransferFile, False)
        files.Add(TransferFile)
        If GBGlobal.GB.ZIPFiles(BasePath, files, ZipFile, MultiVolume, False) Then Return True
        SetError(GBGlobal.GB.Error.message.Message, "BasicZipImportExport", ZipFile)
        Return False
    End Function

    ''' <summary>
    ''' Imports the next partial accounting export (GAExp*.zip) found in the local WorkTrans folder,
    ''' or on the removable drive in disk mode, into the accounting database. FileName receives the
    ''' file; it is deleted once imported.
    ''' </summary>
    Public Function ImportBaseInAccounting(ByVal Mode As GDeclaration.ETransMode, ByVal CompanyCode As GBString, ByRef FileName As String) As GDeclaration.EFunctionReturn
        Return ImportBase(Mode, CompanyCode, FileName, "GAExp*.zip", GAccount.GAGlobal.GA.MDB, "SELECT VersionNumber FROM Geski", AccountingTables, "ImportBaseInAccounting")
    End Function

    ''' <summary>The same for a partial invoicing export (GIExp*.zip) into the invoicing database.</summary>
    Public Function ImportBaseInInvoicing(ByVal Mode As GDeclaration.ETransMode, ByVal CompanyCode As GBString, ByRef FileName As String) As GDeclaration.EFunctionReturn
        Return ImportBase(Mode, CompanyCode, FileName, "GIExp*.zip", GInvoicing.GIGlobal.GI.MDB, Nothing, InvoicingTables, "ImportBaseInInvoicing")
    End Function

    ''' <summary>The tables of a partial export, each with the column that ties its rows to a closing (an invoice); the first row's third column is the key of the closing (invoice).</summary>
    Private Shared ReadOnly AccountingTables As String(,) = {{"CashState", "InternalRef", "InternalRef"}, {"Stock", "CashState_InternalRef", ""}, {"PaperManagement", "CashState_InternalRef", ""}, {"CreditTemposki", "CashState_InternalRef", ""}, {"SErrors", "SCashState_InternalRef", ""}, {"RecycledKeycard", "SCashState_InternalRef", ""}, {"PaymentOperation", "CashState_InternalRef", ""}, {"PaymentMoreInfo", "PaymentOperation_CashStateRef", ""}, {"PaymentOperationInvoice", "PaymentOperation_CashStateRef", ""}, {"SaleOperation", "CashState_InternalRef", ""}, {"SaleMoreInfo", "SaleOperation_CashStateRef", ""}, {"SaleOperationInvoice", "SaleOperation_CashStateRef", ""}, {"SaleOperationDiscountInvoice", "SaleOperation_CashStateRef", ""}, {"OrderOperation", "CashState_InternalRef", ""}, {"OrderMoreInfo", "OrderOperation_CashStateRef", ""}, {"OrderOperationInvoice", "OrderOperation_CashStateRef", ""}, {"OrderOperationDiscountInvoice", "OrderOperation_CashStateRef", ""}, {"SaleCancel", "CCashState_InternalRef", ""}}
    Private Shared ReadOnly InvoicingTables As String(,) = {{"Invoice", "Code", "Code"}, {"InvoiceLine", "Invoice_Code", ""}}

    Private Function ImportBase(ByVal Mode As GDeclaration.ETransMode, ByVal CompanyCode As GBString, ByRef FileName As String, ByVal Pattern As String, ByVal Target As GMDB, ByVal VersionQuery As String, ByVal Tables As String(,), ByVal Method As String) As GDeclaration.EFunctionReturn
        Dim folder As String = LocalPath(If(Mode = GDeclaration.ETransMode.ETransModeDisk, GBGlobal.GB.Drive, GetLocalWorkTrans()))
        Dim found As String() = If(Directory.Exists(folder), Directory.GetFiles(folder, Pattern), New String() {})
        If found.Length = 0 Then Return GDeclaration.EFunctionReturn.ENoFile
        Array.Sort(found, StringComparer.OrdinalIgnoreCase)
        FileName = found(0)
        If Not GBGlobal.GB.UnZIPFiles(FileName, GBGlobal.GB.G7Path & "\Model\PartialDataTransfer", "*.*") Then
            SetError(GBGlobal.GB.Error.message.Message, Method, FileName)
            Return GDeclaration.EFunctionReturn.EInternalError
        End If
        Dim dsn As GDsn = GDsn.MakeDsnAccess("_TMP", TransferFile)
        dsn.Save(False)
        Dim source As New GMDB
        Try
            Dim rs As GMDBResultSet = Nothing
            Dim n As Integer
            If Not source.Init(dsn.Name) OrElse Not source.ExecuteQueryWithResult("SELECT CompanyCode, SeasonCode, G7Version FROM OwnerCompany", rs, n) Then Return Failed(Method)
            If n = 0 OrElse Trim(CStr(rs.rdoColumns("CompanyCode").Value)) <> CompanyCode.Value Then Return GDeclaration.EFunctionReturn.EWrongCompagnyCode
            If Trim(GBString.ConvertFromSQL(rs.rdoColumns("SeasonCode").Value)) <> GBGlobal.GB.ActiveSeasonCode Then Return GDeclaration.EFunctionReturn.EWrongSeasonCode
            Dim version As String = Trim(GBString.ConvertFromSQL(rs.rdoColumns("G7Version").Value))
            If VersionQuery IsNot Nothing Then
                Dim own As GMDBResultSet = Nothing
                If Not Target.ExecuteQueryWithResult(VersionQuery, own, n) Then Return Failed(Method)
                If n > 0 AndAlso Trim(GBString.ConvertFromSQL(own.rdoColumns("VersionNumber").Value)) <> version Then Return GDeclaration.EFunctionReturn.EWrongG7VersionNumber
            End If
            ' The rows of the closings (or invoices) of the file replace those already here.
            Dim keyColumn As String = Tables(0, 2)
            If Not source.ExecuteQueryWithResult("SELECT " & keyColumn & " FROM " & Tables(0, 0), rs, n) Then Return Failed(Method)
            Dim keys As New List(Of Object)
            Do While Not rs.EOF
                keys.Add(rs.rdoColumns(keyColumn).Value)
                rs.MoveNext()
            Loop
            Dim ok As Boolean = Target.BeginTransaction()
            For i As Integer = 0 To Tables.GetLength(0) - 1
                If Not ok Then Exit For
                For Each key As Object In keys
                    ok = ok AndAlso Target.ExecuteQueryWithParameters("DELETE FROM " & Tables(i, 0) & " WHERE " & Tables(i, 1) & " = @p0", key)
                Next
                ok = ok AndAlso source.ExecuteQueryWithResult("SELECT * FROM " & Tables(i, 0), rs, n)
                ok = ok AndAlso GTI.CopyDataForPartialTrans(Method, Tables(i, 0), rs, Target)
            Next
            Target.EndTransaction(ok)
            If Not ok Then Return Failed(Method)
        Finally
            source.Dispose()
            dsn.Delete()
        End Try
        File.Delete(FileName)
        Return GDeclaration.EFunctionReturn.eOK
    End Function

    Private Function Failed(ByVal Method As String) As GDeclaration.EFunctionReturn
        SetError(GBGlobal.GB.Error.message.Message, Method, GBGlobal.GB.Error.Info)
        Return GDeclaration.EFunctionReturn.EInternalError
    End Function

    ''' <summary>
    ''' Copies the rows of Result into Table of the database Target: each row is inserted with the
    ''' columns that Table has there, as parameters. Database names the source (for the error).
    ''' </summary>
    Public Function CopyDataForPartialTrans(ByVal Database As String, ByVal Table As String, ByVal Result As GMDBResultSet, ByVal Target As GMDB) As Boolean
        Dim columns As DataTable = Nothing
        If Not Target.ExecuteQueryWithResultNoNbr("SELECT * FROM " & Table & " WHERE 1 = 0", columns) Then Return False
        Dim names As New List(Of String)
        For Each column As DataColumn In columns.Columns
            names.Add(column.ColumnName)
        Next
        Dim insert As String = "INSERT INTO " & Table & " (" & String.Join(", ", names) & ") VALUES (" & String.Join(", ", names.Select(Function(name, i) "@p" & i)) & ")"
        Result.MoveFirst()
        Do While Not Result.EOF
            Dim values As Object() = names.Select(Function(name) Result.rdoColumns(name).Value).ToArray()
            If Not Target.ExecuteQueryWithParameters(insert, values) Then
                GBGlobal.GB.Error.Info = Database & "." & Table
                Return False
            End If
            Result.MoveNext()
        Loop
        Return True
    End Function
#End Region

#Region "Cash states"
    ''' <summary>
    ''' Sends each cash state's database, zipped as &lt;company&gt;-CashState-&lt;destination
    ''' desk&gt;-&lt;season&gt;-&lt;yyyyMMdd&gt;-&lt;file&gt;.g7data, to the WorkTrans folder of the
    ''' destination that TransNet has selected, or to the removable drive when Destination is
    ''' Nothing; each one sent is marked transmitted.
    ''' </summary>
    Public Function CopyCashState(ByVal Destination As GTransmissionConfig, ByVal CashStates As GSale.GCollectionGSCashState, ByVal CashDeskCode As GBString, ByVal BatchMode As Boolean) As Boolean
        For Each cs As GSale.GSCashState In CashStates
            Dim name As String = cs.CompanyCode.Value & "-CashState-" & If(Destination Is Nothing, "", Destination.CashDeskCode.Value) & "-" & GBGlobal.GB.ActiveSeasonCode & "-" & cs.AccountingDate.Value.ToString("yyyyMMdd") & "-" & Path.GetFileNameWithoutExtension(cs.GetFileNameWithOutPath()) & ".g7data"
            Dim zip As String = GBGlobal.GB.ConcatDirectoryFile(GBGlobal.GB.Temp, name)
            Dim files As New GCollectionString
            files.Add(cs.FileName)
            Dim ok As Boolean = GBGlobal.GB.ZIPFiles("", files, zip, False, False)
            If ok AndAlso Destination Is Nothing Then
                ok = GBGlobal.GB.CopyFile(zip, GBGlobal.GB.ConcatDirectoryFile(GBGlobal.GB.Drive, name), True)
            ElseIf ok Then
                ok = mvarTransNet.IsDestinationOK(GDeclaration.EPathType.EPTWorkTrans, "", "") AndAlso mvarTransNet.SendFile(GDeclaration.EPathType.EPTWorkTrans, zip, name, GTransNet.ECheckCopy.ECCNone, BatchMode)
            End If
            If ok Then ok = cs.SetStatus(cs.Status Or GSale.GDeclaration.EStatus.eStatusSCashStateTransmit)
            File.Delete(LocalPath(zip))
            If Not ok Then
                If mvarError.message.Message = "" OrElse Destination Is Nothing Then SetError(GBGlobal.GB.Error.message.Message, "CopyCashState", name)
                Return False
            End If
        Next
        Return True
    End Function
#End Region

#Region "Journal"
    ''' <summary>The journal GLocalPath\Log\GTransmission.log; Enabled False keeps it closed (check-only batch runs).</summary>
    Public Sub InitLogFile(ByVal Enabled As Boolean)
        mvarLogEnabled = Enabled
        mvarLog.Init("GTransmission.log")
    End Sub

    ''' <summary>The journal's full path (the program's journal window reads it).</summary>
    Public ReadOnly Property LogFileName As String
        Get
            Return mvarLog.GetFilePath
        End Get
    End Property

    Public Sub LogMessage(ByVal Message As String, ByVal WithDate As Boolean, ByVal NewLine As Boolean)
        If mvarLogEnabled Then mvarLog.Log(Message, WithDate, NewLine)
    End Sub

    Public Sub LogSkipLine()
        If mvarLogEnabled Then mvarLog.Log("", False, True)
    End Sub
#End Region
End Class
