' Provides the administration layer that starts the dependent modules, connects its own Access
' database and moves data locations while the modules' connections are closed. GGAdmin initializes
' the modules in a fixed order and stops at the first failure. It then reads GAdmin.ini to find
' the message file, connects GAdmin.mdb through a DSN and loads the admin configuration. Its
' constructor fills the shared objects in the GGlobal module, which its methods and the module's
' helpers then use. LogFile sends every log line through one trace source. GGlobal also offers
' file and database maintenance helpers, such as rebuilding the invoicing database from its model,
' emptying tables and shifting calendar periods.
Imports GBasic
Imports GData
Imports GSale
Imports GAccount
Imports GTransmission
Imports GInvoicing
Imports GUI_GEski = GUIGeski
Imports SydeLor

Public Class GGAdmin
#Region "Attributes"
	Const TRANSMITTED As Short = 4
	Public Cashier As GData.GCashier
	Public CashDesk As GData.GCashDesk
	Public [Error] As GBasic.GError
	Public ADMConfig As GADMConfig
	Public ControlSale As GControlSale
	Public IsCentral As Boolean
	''' <summary>
	''' Relative name of the message file, read by Init from the Database/Message key and joined to
	''' G7Path.
	''' </summary>
	Private PathFile As String
#End Region
	'------------------------------------------------------------------------------------------------------------------------
	'Initialization of classes and connection to the Database
	'------------------------------------------------------------------------------------------------------------------------
	Function Init() As Boolean
		' Once InitOK is set, Init returns True at once, so later calls do nothing. Each step runs
		' only if the previous one succeeded, and InitOK keeps the final outcome, so a failed Init
		' runs again in full on the next call.
		Init = True
		If Not InitOK Then
			Init = GBasicGBGlobal_definst.GB.Init(True)
			If Init Then Init = GUIGUIGlobal_definst.GU.Init()
			If Init Then Init = GDataGDGlobal_definst.GD.Init()
			If Init Then Init = GUIGeskiGUIGlobal_definst.GUG.Init()
			If Init Then Init = GSaleGSLGlobal_definst.GSL.Init()
			' Captured whether or not the module initializations succeeded, so callers can read
			' the failure details.
			[Error] = GBasicGBGlobal_definst.GB.Error
			If Init Then
				' Uses the module-level config created in the constructor; the result of its Init
				' is not checked, so a bad ini path shows up as a failed read just below.
				config.Init(GBasicGBGlobal_definst.GB.GLocalPath & "\Admin\GAdmin.ini")
			End If
			If Init Then
				Init = config.ReadString("Database", "Message", "", PathFile, False)
				If Init Then
					Init = MMessage.Init(GBasicGBGlobal_definst.GB.G7Path & "\" & PathFile)
					If Not Init Then
						GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EIMessage) & " GAdmin", Me.GetType.Name, Reflection.MethodInfo.GetCurrentMethod.Name, "")
					End If
				Else
					GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EIMCannotInitFromIniFile) & " GAdmin.ini", Me.GetType.Name, Reflection.MethodInfo.GetCurrentMethod.Name, "")
				End If
			End If
			If Init Then
				' ConnectDB replaces the MDB object created in the constructor with one bound to
				' the GAdmin DSN.
				Init = ConnectDB()
				If Not Init Then GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EIMCannotInitFromIniFile) & " GAdmin.mdb", Me.GetType.Name, Reflection.MethodInfo.GetCurrentMethod.Name, "")
			End If
			' The admin configuration is loaded last; its result becomes the stored InitOK.
			If Init Then Init = MADMConfig.FindConfig(ADMConfig)
			InitOK = Init
		End If
	End Function

	''' <summary>
	''' Copies the active season's start and end dates into the shared configuration and saves it;
	''' when no active season is found, nothing is changed or logged.
	''' </summary>
	Public Sub UpdateActiveSeasonPeriod()
		Dim wasFound As Boolean
		Dim seasontoUpdate As GSeason
		seasontoUpdate = New GSeason
		wasFound = seasontoUpdate.FindActive()
		If wasFound Then
			Dim data As GData.GConfig = GDataGDGlobal_definst.GD.GDConfig
			data.StartDate.Value = seasontoUpdate.StartDate.Value
			data.EndDate.Value = seasontoUpdate.EndDate.Value
			data.Update(True)
			LogFile.Log(GBasicCS.TraceLevel.Info, String.Format("Update active season period to [{0}]-[{1}]", data.StartDate.DateFormatString, data.EndDate.DateFormatString))
			data = Nothing
		End If
	End Sub

	''' <summary>
	''' InitGA, InitGI and InitGT only forward to the matching module's Init for the given company
	''' and return its result.
	''' </summary>
	Function InitGA(ByRef Company As GBasic.GBString) As Boolean
		InitGA = GAccountGAGlobal_definst.GA.Init(Company)
	End Function
	Function InitGI(ByRef Company As GBasic.GBString) As Boolean
		InitGI = GInvoicingGIGlobal_definst.GI.Init(Company)
	End Function
	Function InitGT() As Boolean
		InitGT = GTransmissionGTGlobal_definst.GT.Init()
	End Function
	'------------------------------------------------------------------------------------------------------------------------
	'Functions used in treatment of the messages
	'------------------------------------------------------------------------------------------------------------------------
	Function BeginTransaction() As Boolean
		' These database wrappers all use the module-level MDB, so they need ConnectDB to have
		' run; after DisconnectDB, MDB is Nothing.
		BeginTransaction = MDB.BeginTransaction
	End Function
	Function EndTransaction(ByRef result As Boolean) As Boolean
		EndTransaction = MDB.EndTransaction(result)
	End Function
	Function ExecuteQueryWithResult(ByRef Query As String, ByRef result As GMDBResultSet, ByRef nbr As Integer) As Boolean
		ExecuteQueryWithResult = MDB.ExecuteQueryWithResult(Query, result, nbr)
	End Function
	Function ExecuteQuery(ByRef Query As String) As Boolean
		ExecuteQuery = MDB.ExecuteQuery(Query)
	End Function
	''' <summary>
	''' Looks for GAdmin.mdb in the Admin folder under GCurrentPath, registers an Access DSN named
	''' GAdmin that points to it, then opens a new GMDB through that DSN name.
	''' </summary>
	Function ConnectDB() As Boolean
		Const FILENAME As String = "GAdmin.mdb"
		Const DSN_NAME As String = "GAdmin"
		Dim smDataBase As String = IO.Path.Combine(GBasicGBGlobal_definst.GB.GCurrentPath, "Admin", FILENAME)
		' A missing file sets the error and returns before the DSN or MDB is touched.
		If Not IO.File.Exists(smDataBase) Then
			GBasicGBGlobal_definst.GB.Error.InitWithString("File GAdmin not found", GBasic.GDeclaration.EErrorLevel.ELError, "GGAdmin", "ConnectDB", smDataBase)
			Return False
		End If
		Dim defineDsn As GDsn = GDsn.MakeDsnAccess(DSN_NAME, smDataBase)
		If Not defineDsn.Save(False) Then Return False
		' A new instance replaces MDB without disposing the old one, so callers that reconnect run
		' DisconnectDB first, as ChangeTarget does.
		MDB = New GMDB()
		Return MDB.Init(DSN_NAME)
	End Function
	Sub DisconnectDB()
		' After the first call MDB is Nothing, so a second call does nothing.
		If Not MDB Is Nothing Then
			MDB.Dispose()
			MDB = Nothing
		End If
	End Sub
	Private Sub Class_Initialize_Renamed()
		config = New GBasic.GConfig
		MMessage = New GBasic.GMMessage
		MDB = New GBasic.GMDB
		MSeason = New GMSeason
		MFileSeason = New GMFileSeason
		' GADMI points to the most recently constructed GGAdmin, which module code such as
		' ChangeTarget uses for error reporting.
		GADMI = Me
		ADMConfig = New GADMConfig
		MADMConfig = New GMADMConfig
		ControlSale = New GControlSale
		MCCashState = New GMCCashState
		MLockDatabase = New GMLockDatabase
		Cashier = New GData.GCashier
		CashDesk = New GData.GCashDesk
	End Sub
	Public Sub New()
		Class_Initialize_Renamed()
	End Sub
	''' <summary>
	''' The transmission module is disconnected in both branches; invoicing and accounting are
	''' disconnected only when IsCentral is set. The forced collection and finalizer wait run last,
	''' so released connection objects are finalized before the caller works on the database files.
	''' </summary>
	Public Sub DisconnectAll()
		SydeLorGWGCGlobal_definst.GWGC.DisconnectAll()
		GUIGeskiGUIGlobal_definst.GUG.DisconnectDB()
		GDataGDGlobal_definst.GD.DisconnectDB()
		GSaleGSLGlobal_definst.GSL.DisconnectDB()
		If Not GSDControl.GAccessControl.CurrentAccessControl Is Nothing Then GSDControl.GAccessControl.CurrentAccessControl.DisconnectDB()
		If IsCentral Then
			GInvoicingGIGlobal_definst.GI.DisconnectDB()
			GAccountGAGlobal_definst.GA.DisconnectDB()
			GTransmissionGTGlobal_definst.GT.DisconnectDB()
		Else
			GTransmissionGTGlobal_definst.GT.DisconnectDB()
		End If
		System.GC.Collect()
		System.GC.WaitForPendingFinalizers()
	End Sub
	''' <summary>
	''' Reconnects in the same order as DisconnectAll; IsCentral must have the same value as at the
	''' disconnect for the same modules to come back.
	''' </summary>
	Public Sub ConnectAll()
		GUIGeskiGUIGlobal_definst.GUG.ConnectDB()
		GDataGDGlobal_definst.GD.ConnectDB()
		GSaleGSLGlobal_definst.GSL.ConnectDB()
		If Not GSDControl.GAccessControl.CurrentAccessControl Is Nothing Then GSDControl.GAccessControl.CurrentAccessControl.ConnectDB()
		If IsCentral Then
			GInvoicingGIGlobal_definst.GI.ConnectDB()
			GAccountGAGlobal_definst.GA.ConnectDB()
			GTransmissionGTGlobal_definst.GT.ConnectDB()
		Else
			GTransmissionGTGlobal_definst.GT.ConnectDB()
		End If
	End Sub
	''' <summary>
	''' Needs a current season. Disconnects everything, optionally moves the season data, checks
	''' that dest\DB and dest\INI are reachable, then rewrites the active season's DSN, GPath and
	''' GCurrentPath. Every failure reconnects and returns False, but steps already done are not
	''' undone; for example, a failure in ChangeGPath leaves the DSN already pointing at dest.
	''' </summary>
	Function ChangeTarget(ByVal dest As String, ByVal moveData As Boolean) As Boolean
		Dim Season As GSeason
		Season = New GSeason
		If Not Season.FindCurrent() Then
			GADMI.Error.InitWithString("La saison courante n'existe pas", GBasic.GDeclaration.EErrorLevel.ELError, "GGAdmin", "ChangeTarget")
			Return False
		End If
		LogFile.LogSection("Change target: Start")
		DisconnectAll()
		' The own database is closed as well, because every exit path calls ConnectDB, which
		' creates a new MDB.
		DisconnectDB()
		If moveData Then
			' The move runs before the directory checks, so those checks see dest as the move left
			' it.
			If Not GGlobal.MFileSeason.MoveSeason(Season, dest, GDeclaration.MoveSeasonMode.ChangeTarget) Then
				ConnectDB() : ConnectAll()
				Return False
			End If
		End If
		' For dest "D:\Data", both "D:\Data\DB" and "D:\Data\INI" must be reachable.
		If Not GBasicGBGlobal_definst.GB.DirIsAccessible(dest & "\DB") Then
			ConnectDB() : ConnectAll()
			Return False
		End If
		If Not GBasicGBGlobal_definst.GB.DirIsAccessible(dest & "\INI") Then
			ConnectDB() : ConnectAll()
			Return False
		End If
		If Not GGlobal.MFileSeason.ChangeDSN(GBasicGBGlobal_definst.GB.ActiveSeasonCode, dest) Then
			ConnectDB() : ConnectAll()
			Return False
		End If
		If Not GGlobal.MFileSeason.ChangeGPath(dest) Then
			ConnectDB() : ConnectAll()
			Return False
		End If
		If Not GGlobal.MFileSeason.ChangeGCurrentPath(dest) Then
			ConnectDB() : ConnectAll()
			Return False
		End If
		ConnectDB() : ConnectAll()
		LogFile.LogSection("Change target: End")
		Return True
	End Function
	''' <summary>
	''' Reads the DSN names and database file names from the SharedDB section, and requires every
	''' file to be reachable under dest\DB before anything changes. Only the sale module is
	''' disconnected around the shared path change. The result of ChangeDSN_SharedDB is not used, so
	''' the return value reflects the path change alone.
	''' </summary>
	Function ChangeGSharedTarget(ByRef dest As String) As Boolean
		Dim Ok As Boolean
		Dim counter As Short, sectionLatCount As Short
		Dim value As New GBasic.GBString
		Dim dsnNames() As String = Nothing, databaseFiles() As String = Nothing
		Dim myDsn As GDsn
		myDsn = New GDsn()
		'Titre
		LogFile.LogSection("Change shared target: Start")
		'SharedDB 
		Ok = config.ReadSection("SharedDB", sectionLatCount, dsnNames, databaseFiles)
		'be sure all dsn are accessible
		counter = 0
		' Stops at the first unreachable file. With an empty section nothing is checked, and Ok
		' keeps ReadSection's result.
		Do While Ok And counter < sectionLatCount
			' For dest "E:\G" and an entry file "GShared.mdb", this checks "E:\G\DB\GShared.mdb".
			Ok = GBasicGBGlobal_definst.GB.FileIsAccessible(dest & "\DB\" & databaseFiles(counter))
			counter += 1S
		Loop
		If Ok Then
			'Disconnectdb
			GSaleGSLGlobal_definst.GSL.DisconnectDB()
			Ok = GGlobal.MFileSeason.ChangeGSharedPath(dest)
			'Reconnect DB
			If Ok Then GGlobal.MFileSeason.ChangeDSN_SharedDB(dest)
			' Runs whether or not the path change succeeded, so the sale module is always
			' reconnected once it was disconnected.
			GSaleGSLGlobal_definst.GSL.ConnectDB()
		End If
		LogFile.LogSection("Change shared target: End")
		ChangeGSharedTarget = Ok
	End Function
	'------------------------------------------------------------------------------------------------------------------------
	'Treatments of the batches on the Database
	'------------------------------------------------------------------------------------------------------------------------
	Function UnLockAccount() As Boolean
		' UnLockAccount and UnLockCashState pass straight through to MLockDatabase.
		UnLockAccount = MLockDatabase.UnLockAccount
	End Function
	Function UnLockCashState(ByRef companyCode As GBasic.GBString, ByRef d As GBasic.GBDate) As Boolean
		UnLockCashState = MLockDatabase.UnLockCashState(companyCode, d)
	End Function
	''' <summary>
	''' Cross-checks a cash-state ini file against the SCashState table. When a matching row is
	''' found, its creation date, status and computed turnover are written into the file. Otherwise
	''' the file's Trans/Sender value is copied into Trans/Receiver.
	''' </summary>
	Function CheckSCashState(ByRef p_companyCode As GBasic.GBString, ByRef p_theCashStateFile As GBasic.GConfig) As Boolean
		Dim LP_Amount As Double
		Dim LP_CashDate As New GBasic.GBDate
		Dim LP_Register As GBasic.GBString
		Dim LP_Value As GBasic.GBString
		Dim LP_Model As GBasic.GBString
		Dim LP_Turnover As Double
		Dim LP_Status As Boolean
		Dim LP_CoherenceStr1, LP_CoherenceStr2, LP_CoherenceStr3, LP_CoherenceStr4 As String
		Dim SCNumber As String
		Dim SCStatus As String

		'Initialization
		LP_Register = New GBasic.GBString
		LP_CoherenceStr1 = ""
		LP_Value = New GBasic.GBString
		LP_CoherenceStr2 = ""
		LP_Model = New GBasic.GBString
		LP_CoherenceStr3 = ""
		LP_CoherenceStr4 = ""
		SCNumber = ""
		SCStatus = ""
		LP_Status = True

		' VB And does not short-circuit, so all five reads run even after one fails; any failure
		' makes the function return False without writing.
		LP_Status = p_theCashStateFile.ReadDate("General", "AccountingDate", LP_CashDate.Value)
		LP_Status = LP_Status And p_theCashStateFile.ReadString("General", "User", "", LP_CoherenceStr1, False)
		LP_Status = LP_Status And p_theCashStateFile.ReadString("General", "CashDesk", "", LP_CoherenceStr2, False)
		LP_Status = LP_Status And p_theCashStateFile.ReadString("General", "CashDeskModel", "", LP_CoherenceStr3, False)
		LP_Status = LP_Status And p_theCashStateFile.ReadString("General", "PositionNumber", "", LP_CoherenceStr4, False)

		If Not LP_Status Then
			'The GCashState.ini file is corrupted, we won't be able to check its coherence
			CheckSCashState = LP_Status
			Exit Function
		End If
		LP_Register.Value = Trim(LP_CoherenceStr1)
		LP_Value.Value = Trim(LP_CoherenceStr2)
		LP_Model.Value = Trim(LP_CoherenceStr3)
		'Look if the cash state exists in the table SCashState 
		If GSaleGSLGlobal_definst.GSL.GetSCashState(p_companyCode, LP_CashDate, LP_Register, LP_Model, LP_Value, CShort(LP_CoherenceStr4)) Then
			LP_Status = p_theCashStateFile.WriteDate("General", "CreationDate", GSaleGSLGlobal_definst.GSL.SCashState.CreationDate.Value)
			LP_Status = LP_Status And p_theCashStateFile.WriteString("General", "Status", GSaleGSLGlobal_definst.GSL.SCashState.Status)
			' The turnover and amount come back by reference; only the turnover is written to the
			' file.
			GSaleGSLGlobal_definst.GSL.CalculateTurnOver(GDataGDGlobal_definst.GD.MainCurrency, GDataGDGlobal_definst.GD.SecondCurrency, LP_Turnover, LP_Amount)
			LP_Status = LP_Status And p_theCashStateFile.WriteDouble("General", "Turnover", LP_Turnover)
		Else
			LP_Status = True
			' General/Status is read only to confirm the key exists; its value is not used.
			LP_Status = p_theCashStateFile.ReadString("Trans", "Sender", "", SCNumber, False)
			LP_Status = LP_Status And p_theCashStateFile.ReadString("General", "Status", "", SCStatus, False)
			If LP_Status Then
				'The cash state is not in the table SCashState , we don't have the information about the turnover
				LP_Status = p_theCashStateFile.WriteString("Trans", "Receiver", SCNumber)
			End If
		End If
		CheckSCashState = LP_Status
	End Function

	Sub ShowCSAnalyserList(ByRef companyCode As GBasic.GBString)
		' The analyser forms are shown modally with the given company code, so these methods
		' return only when the form closes.
		Dim form As New frmCSAnalyserList
		form.CompanyCode = companyCode
		form.ShowDialog()
	End Sub
	Sub ShowAccountAnalyser(ByRef companyCode As GBasic.GBString)
		Dim form As New frmAccountAnalyser
		form.CompanyCode = companyCode
		form.ShowDialog()
	End Sub
	''' <summary>
	''' Forwards everything to frmDBConfig.ShowMe; BackupLocation is passed by reference, so the
	''' form can change the caller's object.
	''' </summary>
	Public Sub ShowDBConfig(ByVal id As GData.GDeclaration.EDatabaseDescriptor, ByVal CompanyCode As GBasic.GBString, ByVal Component As GBasic.IDatabaseConfigurator, ByVal CreateMode As GDeclaration.EDBCreateMode, ByVal AllowChangeAccessLocation As Boolean, ByVal DBTitle As String, ByRef BackupLocation As GBasic.GBString)
		Dim frmDBConfig As frmDBConfig
		frmDBConfig = New frmDBConfig
		frmDBConfig.ShowMe(id, CompanyCode, Component, CreateMode, AllowChangeAccessLocation, DBTitle, BackupLocation)
	End Sub

	Public Sub ShowDBCreate()
		Dim newTransfert As New GBasic.GBBoolean
		Dim Title As New GBasic.GBString
		Dim sharedpath As New GBasic.GBString
		Dim frmDBCreate As New frmDBCreate
		System.Windows.Forms.Application.DoEvents() 'To update the titles
		' Uses the cashier's company code in create mode; the title, shared path and transfer flag
		' objects are created fresh and are not read afterwards.
		frmDBCreate.ShowMe(Cashier.CompanyCode, True, "", sharedpath, "", Title, GDeclaration.EDBCreateMode.EDBCCreate, GBasic.GDeclaration.EDBJob.None, newTransfert)
	End Sub

	Public Sub ShowDBTransfert()
		Dim frmDBTransfert As New frmDBTransfert
		System.Windows.Forms.Application.DoEvents() 'To update the titles
		frmDBTransfert.ShowMe(True, "", "", "", "")
	End Sub

	Sub ShowToolsEncryption()
		Dim form As New frmEncryption
		form.ShowDialog()
	End Sub
	Sub Trace()

	End Sub
End Class

''' <summary>
''' Every log line goes through one shared trace object tied to the GAdmin trace source.
''' </summary>
Public Class LogFile
	Private Shared trace As New GBasicCS.GTrace(GBasicCS.TraceSourceEnum.GAdmin)

	Public Shared Sub Log(ByVal level As GBasicCS.TraceLevel, ByVal msg As String)
		trace.Print(level, msg)
	End Sub

	Public Shared Sub Log(ByVal level As GBasicCS.TraceLevel, ByVal format As String, ByVal ParamArray args() As Object)
		trace.Print(level, format, args)
	End Sub

	''' <summary>
	''' On failure the message is always logged at Error level, whatever level was requested.
	''' </summary>
	Public Shared Sub LogStatus(ByVal level As GBasicCS.TraceLevel, ByVal msg As String, ByVal StatusOK As Boolean)
		If StatusOK Then
			Log(level, msg)
		Else
			Log(GBasicCS.TraceLevel.Error, msg)
		End If
	End Sub

	''' <summary>
	''' The banner lines and titles are logged at Error level, so they are written whenever errors
	''' are.
	''' </summary>
	Public Shared Sub LogChapter(ByVal title As String)
		Log(GBasicCS.TraceLevel.Error, New String("-"c, 65))
		Log(GBasicCS.TraceLevel.Error, title)
	End Sub

	Public Shared Sub LogSection(ByVal title As String)
		Log(GBasicCS.TraceLevel.Error, New String("="c, 80))
		Log(GBasicCS.TraceLevel.Error, title)
		Log(GBasicCS.TraceLevel.Error, New String("="c, 80))
	End Sub

End Class

''' <summary>
''' Shared state used by GGAdmin and the helpers below; the GGAdmin constructor creates most of it.
''' </summary>
Module GGlobal
	Public InitOK As Boolean
	Public MADMConfig As GMADMConfig
	Public MMessage As GBasic.GMMessage
	Public config As GBasic.GConfig
	Public MDB As GBasic.GMDB
	Public MSeason As GMSeason
	Public MFileSeason As GAdmin.GMFileSeason
	Public GADMI As GGAdmin
	Public MLockDatabase As GMLockDatabase
	Public MCCashState As GMCCashState


	''' <summary>
	''' Copies the model GInvoicing.mdb into the temp folder, imports six configuration tables from
	''' the database at path through Jet's IN clause, then copies the result over path. Any other
	''' tables are left as they are in the model. Single quotes are doubled because the path sits
	''' inside a quoted literal; for example, C:\O'Neil\GI.mdb becomes C:\O''Neil\GI.mdb.
	''' </summary>
	Public Function CleanInvoicing(ByRef path As String) As Boolean
		Dim gcMdb As New GBasic.GMDBDAO
		Dim command As String = ""
		Dim newDB As String = ""
		Dim sourceDB As String = Replace(path, "'", "''")
		LogFile.Log(GBasicCS.TraceLevel.Error, "Clean invoicing data")
		CleanInvoicing = GBasicGBGlobal_definst.GB.MakeDirectory(GBasicGBGlobal_definst.GB.Temp)
		If CleanInvoicing Then
			newDB = GBasicGBGlobal_definst.GB.Temp + "\GInvoicing.mdb"
			CleanInvoicing = CopyFile(GBasicGBGlobal_definst.GB.G7Path + "\ModelDB\GInvoicing.mdb", newDB)
		End If
		If CleanInvoicing Then CleanInvoicing = gcMdb.Init(newDB)
		' Each import runs only if all earlier steps succeeded, so the first failure skips the
		' rest and leaves the file at path unchanged.
		If CleanInvoicing Then
			command = "INSERT INTO Config SELECT * FROM Config in '" + sourceDB + "'"
			CleanInvoicing = gcMdb.ExecuteQuery(command)
			LogFile.LogStatus(GBasicCS.TraceLevel.Info, "Restore Config", CleanInvoicing)
		End If
		If CleanInvoicing Then
			command = "INSERT INTO AdjAccount SELECT * FROM AdjAccount in '" + sourceDB + "'"
			CleanInvoicing = gcMdb.ExecuteQuery(command)
			LogFile.LogStatus(GBasicCS.TraceLevel.Info, "Restore AdjAccount", CleanInvoicing)
		End If
		If CleanInvoicing Then
			command = "INSERT INTO GroupConfig SELECT * FROM GroupConfig in '" + sourceDB + "'"
			CleanInvoicing = gcMdb.ExecuteQuery(command)
			LogFile.LogStatus(GBasicCS.TraceLevel.Info, "Restore GroupConfig", CleanInvoicing)
		End If
		If CleanInvoicing Then
			command = "INSERT INTO PaymentDateCalculation SELECT * FROM PaymentDateCalculation in '" + sourceDB + "'"
			CleanInvoicing = gcMdb.ExecuteQuery(command)
			LogFile.LogStatus(GBasicCS.TraceLevel.Info, "Restore PaymentDateCalculation", CleanInvoicing)
		End If
		If CleanInvoicing Then
			command = "INSERT INTO StartPaymentDateCalculation SELECT * FROM StartPaymentDateCalculation in '" + sourceDB + "'"
			CleanInvoicing = gcMdb.ExecuteQuery(command)
			LogFile.LogStatus(GBasicCS.TraceLevel.Info, "Restore StartPaymentDateCalculation", CleanInvoicing)
		End If
		If CleanInvoicing Then
			command = "INSERT INTO LetterConfig SELECT * FROM LetterConfig in '" + sourceDB + "'"
			CleanInvoicing = gcMdb.ExecuteQuery(command)
			LogFile.LogStatus(GBasicCS.TraceLevel.Info, "Restore LetterConfig", CleanInvoicing)
		End If
		' Disposed before the copy so the temp database is closed when it is copied over path.
		gcMdb.Dispose()
		If CleanInvoicing Then
			CleanInvoicing = CopyFile(newDB, path)
		End If
	End Function

	''' <summary>
	''' VB And evaluates both sides, so all three DELETE statements run even if one fails; the
	''' result is True only if all of them succeeded.
	''' </summary>
	Public Function CleanTransmission(ByVal path As String) As Boolean
		Dim gcMdb As New GBasic.GMDBDAO
		Dim command As String
		CleanTransmission = gcMdb.Init(path)
		If CleanTransmission Then
			command = "DELETE FROM AccountState"
			CleanTransmission = gcMdb.ExecuteQuery(command)
			command = "DELETE FROM SCTransmissionState"
			CleanTransmission = CleanTransmission And gcMdb.ExecuteQuery(command)
			command = "DELETE FROM TransmissionState"
			CleanTransmission = CleanTransmission And gcMdb.ExecuteQuery(command)
		End If
		gcMdb.Dispose()
	End Function

	Public Function CleanLastTicketNumber(ByVal ResetLastTicketProduced As Boolean) As Boolean
		If ResetLastTicketProduced Then
			' When the registry reset is requested and fails, the ticket table in GDevice.MDB is
			' not cleaned.
			If Not CleanLastTicketNumberInRegistry() Then Return False
		End If
		Return CleanLastTicketNumberInGDeviceMDB(GBasicGBGlobal_definst.GB.GPath)
	End Function

	Public Function CleanLastTicketNumberInRegistry() As Boolean
		'For GBasic
		CleanLastTicketNumberInRegistry = GBasicGBGlobal_definst.GB.LastTicketProducedStore(0)
		LogFile.LogStatus(GBasicCS.TraceLevel.Error, "Clean last ticket number in registry", CleanLastTicketNumberInRegistry)
	End Function

	Public Function CleanLastTicketNumberInGDeviceMDB(ByVal path As String) As Boolean
		Dim gcMdb As New GBasic.GMDBDAO
		Dim fullPath As String
		Dim command As String

		' For a path "C:\G", this opens "C:\G\DB\GDevice.MDB".
		fullPath = IO.Path.Combine(path, "DB\GDevice.MDB")
		CleanLastTicketNumberInGDeviceMDB = gcMdb.Init(fullPath)
		If CleanLastTicketNumberInGDeviceMDB Then
			command = "DELETE FROM LastTicketNumber"
			CleanLastTicketNumberInGDeviceMDB = gcMdb.ExecuteQuery(command)
		End If
		gcMdb.Dispose()
		LogFile.LogStatus(GBasicCS.TraceLevel.Error, "Delete last ticket number", CleanLastTicketNumberInGDeviceMDB)
	End Function

	''' <summary>
	''' Shifts every period's start and end by nbDays, deletes the periods that start at or after
	''' the season boundary, and cuts the remaining end dates at that boundary. EndSeason is ByRef
	''' and is changed for the caller.
	''' </summary>
	Public Function TranslateAllPeriods(ByRef path As String, ByRef nbDays As Integer, ByRef EndSeason As GBasic.GBDate) As Boolean
		Dim gcMdb As New GBasic.GMDBDAO
		Dim command As String

		LogFile.Log(GBasicCS.TraceLevel.Error, String.Format("Translate calendar perdiods ({0} days)", nbDays))
		TranslateAllPeriods = gcMdb.Init(path)
		If TranslateAllPeriods Then
			' Moves the boundary to the last second of the season's last day: day D at 00:00
			' becomes day D+1 at 00:00, then day D at 23:59:59.
			EndSeason.Value = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, EndSeason.Value)
			EndSeason.Value = DateAdd(Microsoft.VisualBasic.DateInterval.Second, -1, EndSeason.Value)
			gcMdb.BeginTransaction()
			'translate all periods of nbDays
			command = "UPDATE Period SET StartDate=dateadd('d'," & nbDays & ",Period.StartDate)"
			TranslateAllPeriods = gcMdb.ExecuteQuery(command)
			If TranslateAllPeriods Then
				command = "UPDATE Period SET EndDate=dateadd('d'," & nbDays & ",Period.EndDate)"
				TranslateAllPeriods = gcMdb.ExecuteQuery(command)
			End If

			'remove periods after EndDate
			If TranslateAllPeriods Then
				' A period starting exactly at the boundary second is also deleted, because the
				' test is >=.
				command = "DELETE FROM Period WHERE StartDate >=" & EndSeason.DateTimeVBtoSQL(gcMdb.BaseType)
				TranslateAllPeriods = gcMdb.ExecuteQuery(command)
			End If
			If TranslateAllPeriods Then
				'end the last period correctly
				command = "UPDATE Period SET EndDate=" & EndSeason.DateTimeVBtoSQL(gcMdb.BaseType)
				command = command & " WHERE EndDate >" & EndSeason.DateTimeVBtoSQL(gcMdb.BaseType)
				TranslateAllPeriods = gcMdb.ExecuteQuery(command)
			End If

			' The combined result of the four statements is passed to EndTransaction.
			gcMdb.EndTransaction(TranslateAllPeriods)
		End If
		gcMdb.Dispose()

	End Function


	''' <summary>
	''' Reads path\ini\ginvoicing.ini, where DriverType defaults to ACCESS. It returns False for
	''' ACCESS and also when a read fails. Otherwise SQLServer receives the Server value, which
	''' defaults to "(local)".
	''' </summary>
	Public Function IsInvoicingSQL(ByRef path As String, ByRef SQLServer As String) As Boolean
		'Checks if the DataBase GInvoicing is an SQL DataBase
		'If an SQL Database is identified, the connection string is placed in SQLServer
		Dim config As GBasic.GConfig
		Dim typeDB As String
		Dim Ok As Boolean

		config = New GBasic.GConfig
		typeDB = ""
		config.Init(path & "\ini\ginvoicing.ini")

		Ok = config.ReadString("Database", "DriverType", "ACCESS", typeDB, False)
		If Ok Then
			If typeDB = "ACCESS" Then
				Return False
			End If
			Ok = config.ReadString("Database", "Server", "(local)", SQLServer, False)
		End If
		Return Ok
	End Function

	''' <summary>
	''' A missing directory counts as success, and any exception turns into False. The existence
	''' check uses GGBasic.LocalPath(path), while the deletion receives path unchanged.
	''' </summary>
	Public Function DeleteAllDirectory(ByVal path As String) As Boolean
		'Delete a directory and all its contents
		DeleteAllDirectory = True
		Try
			If IO.Directory.Exists(GGBasic.LocalPath(path)) Then
				DeleteAllDirectory = GBasicGBGlobal_definst.GB.DeleteAllDirectory(path)
			End If
		Catch ex As Exception
			DeleteAllDirectory = False
		End Try
		LogFile.LogStatus(GBasicCS.TraceLevel.Info, String.Format("Delete directory [{0}]", path), DeleteAllDirectory)
	End Function

	Public Function CopyAllDirectory(ByVal root As String, ByVal dest As String, ByVal directory As String) As Boolean
		' For root "C:\A", dest "D:\B" and directory "INI", this copies "C:\A\INI" to "D:\B\INI".
		Return CopyAllDirectory(IO.Path.Combine(root, directory), IO.Path.Combine(dest, directory))
	End Function
	Public Function CopyAllDirectory(ByVal rootPath As String, ByVal destPath As String) As Boolean
		'copy a directory and all its contents
		Try
			' When the source does not exist, the function falls through to return True and logs
			' nothing.
			If IO.Directory.Exists(GGBasic.LocalPath(rootPath)) Then
				Dim res As Boolean = GBasicGBGlobal_definst.GB.CopyAllDirectory(rootPath, destPath, "*.*", True)
				LogFile.LogStatus(GBasicCS.TraceLevel.Info, String.Format("Copy directory from [{0}] to [{1}]", rootPath, destPath), res)
				Return res
			End If
		Catch ex As Exception
			Return False
		End Try
		Return True
	End Function
	Public Sub CopyFilesInDirectory(ByVal rootPath As String, ByVal destPath As String, ByVal pattern As String)
		LogFile.Log(GBasicCS.TraceLevel.Info, String.Format("Copy {0} files from [{1}] to [{2}]", pattern, rootPath, destPath))
		GBasicGBGlobal_definst.GB.CopyFilesInDirectory(rootPath, destPath, pattern)
	End Sub
	Public Sub DeleteFilesInDirectory(ByVal path As String, ByVal pattern As String, ByVal exceptFiles As Collection)
		LogFile.Log(GBasicCS.TraceLevel.Info, String.Format("Delete {0} files in [{1}]", pattern, path))
		GBasicGBGlobal_definst.GB.DeleteFilesInDirectory(path, pattern, exceptFiles)
	End Sub
	Public Sub DeleteFilesInDirectory(ByVal path As String, ByVal pattern As String)
		LogFile.Log(GBasicCS.TraceLevel.Info, String.Format("Delete {0} files in [{1}]", pattern, path))
		GBasicGBGlobal_definst.GB.DeleteFilesInDirectory(path, pattern, Nothing)
	End Sub

	Public Function CopyFile(ByVal sourceFile As String, ByVal destFile As String) As Boolean
		'copy a file 
		CopyFile = GBasicGBGlobal_definst.GB.CopyFile(sourceFile, destFile, True)
		LogFile.LogStatus(GBasicCS.TraceLevel.Info, String.Format("Copy file from [{0}] to [{1}]", sourceFile, destFile), CopyFile)
	End Function

	''' <summary>
	''' A missing file counts as success; only an exception from the delete returns False.
	''' </summary>
	Public Function DeleteFile(ByVal path As String) As Boolean
		'Delete a file
		DeleteFile = True
		Try
			If IO.File.Exists(path) Then
				IO.File.Delete(path)
			End If
		Catch ex As Exception
			DeleteFile = False
		End Try
		LogFile.LogStatus(GBasicCS.TraceLevel.Info, String.Format("Delete file [{0}]", path), DeleteFile)
	End Function

	Public Sub DeleteDirInDirectory(ByVal path As String)
		LogFile.Log(GBasicCS.TraceLevel.Info, String.Format("Delete all directories in [{0}]", path))
		GBasicGBGlobal_definst.GB.DeleteDirInDirectory(path)
	End Sub

End Module
