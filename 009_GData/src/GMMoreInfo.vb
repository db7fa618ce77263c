Friend Class GMMoreInfo

    ''' <summary>
    ''' Domain key passed with Error_Renamed.EMoreInfo to the message lookup in ControlLink to get
    ''' the text prefixed to each linked info code.
    ''' </summary>
    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGMMoreInfo

    ''' <summary>
    ''' Members take the default values 0, 1, 2 and so on in declaration order, and those numbers
    ''' are what reach FindMessage and Error.Init, so inserting or reordering members changes which
    ''' message each failure reports.
    ''' </summary>
    Private Enum Error_Renamed
        EFindMoreInfo
        EFindInfoList
        EFindInfoListItem
        EFindFirstInfoListItem
        EMoreInfo
        EFindLinkMoreInfo
    End Enum

    ''' <summary>
    ''' Open cursor shared by FindFirstTicketLinkMoreInfo and FindNextTicketLinkMoreInfo; it stays
    ''' open between calls and is closed by whichever of them reaches zero rows or the end.
    ''' </summary>
    Private TicketLinkMoreInfoResult As GBasic.GMDBResultSet
    ''' <summary>
    ''' Open cursor shared by FindFirstPaymentLinkMoreInfo and FindNextPaymentLinkMoreInfo, with the
    ''' same open-until-end lifetime as the ticket link cursor.
    ''' </summary>
    Private PaymentLinkMoreInfoResult As GBasic.GMDBResultSet

    ''' <summary>
    ''' Cursor kept open between FindFirst and FindNext; a second FindFirst on the same instance
    ''' replaces it, so interleaved enumerations on one instance interfere with each other.
    ''' </summary>
    Private Result As GBasic.GMDBResultSet
    ''' <summary>
    ''' Cursor kept open between FindFirstInfoListItem and FindNextInfoListItem; InitInfoListItem
    ''' has a parameter of the same name, so inside that method the name refers to whatever result
    ''' set is passed in.
    ''' </summary>
    Private FindResult As GBasic.GMDBResultSet
    ''' <summary>
    ''' Shared by every instance and filled lazily by MakeSystemInfoListList on the first
    ''' GetSystemInfoList call; none of the InfoList write methods in this class reset it, so it
    ''' keeps the contents read at that first load.
    ''' </summary>
    Private Shared SystemInfoListList As GBasic.GCollectionGCodeAndCompany

    ''' <summary>
    ''' Collects every MoreInfo that points at the given InfoList through InfoListCode and
    ''' InfoList_CompanyCode, as readable "prefix : Code" lines. List is replaced with a fresh
    ''' collection before the query runs, so the caller gets an empty collection both when nothing
    ''' is linked and when the query fails; the method gives no other sign of failure.
    ''' </summary>
    Public Sub ControlLink(ByVal InfoList As GInfoList, ByRef List As GBasic.GCollectionString)
        Dim rc As Boolean
        Dim SQLQuery As String
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim prefix As String
        List = New GBasic.GCollectionString
        prefix = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.EMoreInfo)

        SQLQuery = "SELECT CompanyCode,Code"
        SQLQuery = SQLQuery & " FROM MoreInfo"
        ' VBtoSQLEgal supplies the comparison together with the literal, which is why the column
        ' name is written with no operator after it.
        SQLQuery = SQLQuery & " WHERE InfoListCode" & InfoList.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND InfoList_CompanyCode" & InfoList.CompanyCode.VBtoSQLEgal

        ' The NoNbr variant returns no row count, so the loop below relies on EOF alone; when rc
        ' is False the loop is skipped and RS is not touched.
        rc = GGlobal.MDB.ExecuteQueryWithResultNoNbr(SQLQuery, RS)

        Do While rc AndAlso Not RS.EOF
            ' With a prefix P and a linked info coded AGE, the entry added is "P : AGE"; only Code
            ' is used, although CompanyCode is selected too.
            List.Add(prefix & " : " & RS.rdoColumns("Code").Value, Nothing, Nothing, Nothing)
            RS.MoveNext()
        Loop
        If rc Then RS.Close()

    End Sub


    ''' <summary>
    ''' Inserts a new MoreInfo row with both InsertDate and UpdateDate set to the current time.
    ''' NormalizeValues runs before the SQL text is built, so every field it resets is read only
    ''' after the reset. Returns the success of the transaction begin and the insert.
    ''' </summary>
    Public Function AddNewMoreInfo(ByVal MoreInfo As GMoreInfo, ByVal GCommit As Boolean) As Boolean
        Dim SQLQuery As String
        Dim Now As GBasic.GBDate = New GBasic.GBDate
        Dim rc As Boolean = True

        ' One timestamp is taken and written to both date columns, so a freshly inserted row has
        ' equal InsertDate and UpdateDate.
        Now.Value = DateAndTime.Now
        NormalizeValues(MoreInfo)
        SQLQuery = " INSERT INTO MoreInfo (CompanyCode,Code,InfoListCode,InfoList_CompanyCode,Label,"
        SQLQuery = SQLQuery & "MinLength,MaxLength,Format,RegExp,Type,FreeEdit,MultiLine,ProcessType,"
        SQLQuery = SQLQuery & "InfoSys,Visible,MIDefaultValue,MinValue,MaxValue,InsertDate,UpdateDate,ExternalRef)"
        SQLQuery = SQLQuery & " VALUES (" & MoreInfo.CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & MoreInfo.Code.VBtoSQL
        SQLQuery = SQLQuery & "," & MoreInfo.InfoListCode.VBtoSQL
        SQLQuery = SQLQuery & "," & MoreInfo.InfoList_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & MoreInfo.Label.VBtoSQL
        ' Integer lengths and the MIType and ProcessType enums are written as their numeric text
        ' through CStr, with no quoting.
        SQLQuery = SQLQuery & "," & CStr(MoreInfo.MinLength)
        SQLQuery = SQLQuery & "," & CStr(MoreInfo.MaxLength)
        SQLQuery = SQLQuery & "," & MoreInfo.Format.VBtoSQL
        SQLQuery = SQLQuery & "," & MoreInfo.RegExp.VBtoSQL
        SQLQuery = SQLQuery & "," & CStr(MoreInfo.MIType)
        ' Boolean columns are converted with the database BaseType because their literal form
        ' depends on the kind of database connected.
        SQLQuery = SQLQuery & "," & MoreInfo.FreeEdit.VBtoSQL(GGlobal.MDB.BaseType)
        SQLQuery = SQLQuery & "," & MoreInfo.MultiLine.VBtoSQL(GGlobal.MDB.BaseType)
        SQLQuery = SQLQuery & "," & CStr(MoreInfo.ProcessType)
        SQLQuery = SQLQuery & "," & MoreInfo.InfoSys.VBtoSQL(GGlobal.MDB.BaseType)
        SQLQuery = SQLQuery & "," & MoreInfo.Visible.VBtoSQL(GGlobal.MDB.BaseType)
        SQLQuery = SQLQuery & "," & MoreInfo.DefaultValue.VBtoSQL
        SQLQuery = SQLQuery & "," & MoreInfo.MinValue.VBtoSQL
        SQLQuery = SQLQuery & "," & MoreInfo.MaxValue.VBtoSQL
        SQLQuery = SQLQuery & "," & Now.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        SQLQuery = SQLQuery & "," & Now.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        SQLQuery = SQLQuery & "," & MoreInfo.ExternalRef.VBtoSQL
        SQLQuery = SQLQuery & ")"
        ' Transaction pattern used by all write methods: begin only when GCommit is True, skip the
        ' statement if the begin failed, then hand the outcome rc to EndTransaction so the same
        ' call ends the transaction on both success and failure.
        If GCommit Then rc = GGlobal.MDB.BeginTransaction
        If rc Then rc = GGlobal.MDB.ExecuteQuery(SQLQuery)
        If GCommit Then GGlobal.MDB.EndTransaction(rc)
        If Not rc Then
            ' Only Class, Method and Info are written here; any other Error fields keep whatever
            ' they held before.
            GGlobal.GDI.Error.Class = "GMMoreInfo"
            GGlobal.GDI.Error.Method = "AddNewMoreInfo"
            GGlobal.GDI.Error.Info = MoreInfo.CompanyCode.Value & " " & MoreInfo.Code.Value
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Rewrites every editable MoreInfo column and refreshes UpdateDate, leaving InsertDate
    ''' untouched. CompanyCode and Code form the WHERE key and are never in the SET list, so an
    ''' update can't rename an info; an update that matches no row is decided by ExecuteQuery alone.
    ''' </summary>
    Public Function UpdateMoreInfo(ByVal MoreInfo As GMoreInfo, ByVal GCommit As Boolean) As Boolean
        Dim SQLQuery As String
        Dim Now As GBasic.GBDate = New GBasic.GBDate
        Dim rc As Boolean = True

        Now.Value = DateAndTime.Now
        ' Normalizing before the SET list is built keeps an updated row under the same type rules
        ' as an inserted or loaded one.
        NormalizeValues(MoreInfo)
        SQLQuery = " UPDATE MoreInfo SET Label = " & MoreInfo.Label.VBtoSQL
        SQLQuery = SQLQuery & ", InfoListCode = " & MoreInfo.InfoListCode.VBtoSQL
        SQLQuery = SQLQuery & ", InfoList_CompanyCode= " & MoreInfo.InfoList_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & ", MinLength = " & CStr(MoreInfo.MinLength)
        SQLQuery = SQLQuery & ", MaxLength = " & CStr(MoreInfo.MaxLength)
        SQLQuery = SQLQuery & ", Format = " & MoreInfo.Format.VBtoSQL
        SQLQuery = SQLQuery & ", RegExp = " & MoreInfo.RegExp.VBtoSQL
        SQLQuery = SQLQuery & ", Type = " & CStr(MoreInfo.MIType)
        SQLQuery = SQLQuery & ", FreeEdit = " & MoreInfo.FreeEdit.VBtoSQL(GGlobal.MDB.BaseType)
        SQLQuery = SQLQuery & ", MultiLine = " & MoreInfo.MultiLine.VBtoSQL(GGlobal.MDB.BaseType)
        SQLQuery = SQLQuery & ", ProcessType = " & CStr(MoreInfo.ProcessType)
        SQLQuery = SQLQuery & ", InfoSys = " & MoreInfo.InfoSys.VBtoSQL(GGlobal.MDB.BaseType)
        SQLQuery = SQLQuery & ", Visible = " & MoreInfo.Visible.VBtoSQL(GGlobal.MDB.BaseType)
        SQLQuery = SQLQuery & ", MIDefaultValue = " & MoreInfo.DefaultValue.VBtoSQL
        SQLQuery = SQLQuery & ", MinValue = " & MoreInfo.MinValue.VBtoSQL
        SQLQuery = SQLQuery & ", MaxValue = " & MoreInfo.MaxValue.VBtoSQL
        SQLQuery = SQLQuery & ", UpdateDate = " & Now.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        SQLQuery = SQLQuery & ",ExternalRef=" & MoreInfo.ExternalRef.VBtoSQL
        SQLQuery = SQLQuery & " WHERE CompanyCode" & MoreInfo.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Code" & MoreInfo.Code.VBtoSQLEgal
        If GCommit Then rc = GGlobal.MDB.BeginTransaction
        If rc Then rc = GGlobal.MDB.ExecuteQuery(SQLQuery)
        If GCommit Then GGlobal.MDB.EndTransaction(rc)
        If Not rc Then
            GGlobal.GDI.Error.Class = "GMMoreInfo"
            GGlobal.GDI.Error.Method = "UpdateMoreInfo"
            GGlobal.GDI.Error.Info = MoreInfo.CompanyCode.Value & " " & MoreInfo.Code.Value
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Removes a MoreInfo after its localized labels; both statements run in one transaction when
    ''' GCommit is True, and the row delete is skipped if the label delete fails.
    ''' </summary>
    Public Function DeleteMoreInfo(ByVal MoreInfo As GMoreInfo, ByVal GCommit As Boolean) As Boolean

        Dim SQLQuery As String
        Dim rc As Boolean = True

        If GCommit Then rc = GGlobal.MDB.BeginTransaction
        'Supprimer les libellés internes associés à l'info
        If rc Then rc = MLocalizedLabel.DeleteAll(MoreInfo.CompanyCode, MoreInfo.Code, 0, GDeclaration.ELocalizationObjectType.EMoreInfo, False)
        If rc Then
            SQLQuery = " DELETE FROM MoreInfo "
            SQLQuery = SQLQuery & " WHERE CompanyCode" & MoreInfo.CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Code" & MoreInfo.Code.VBtoSQLEgal
            ' The row is matched on CompanyCode and Code only, the same key UpdateMoreInfo uses.
            rc = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(rc)
        If Not rc Then
            GGlobal.GDI.Error.Class = "GMMoreInfo"
            GGlobal.GDI.Error.Method = "DeleteMoreInfo"
            GGlobal.GDI.Error.Info = MoreInfo.CompanyCode.Value & " " & MoreInfo.Code.Value
        End If
        Return rc
    End Function


    ''' <summary>
    ''' Opens an ordered cursor over one InfoList's items and loads the first into InfoListItem;
    ''' FindNextInfoListItem then walks the rest. The list is matched on its CompanyCode and Code
    ''' against the item's CompanyCode and InfoList_Code.
    ''' </summary>
    Public Function FindFirstInfoListItem(ByVal InfoList As GInfoList, ByRef InfoListItem As GInfoListItem) As Boolean
        Dim SQLQuery As String
        Dim rc As Boolean
        Dim NbItem As Integer

        SQLQuery = " SELECT CompanyCode, InfoList_Code, Code, Label,ExternalRef"
        SQLQuery = SQLQuery & " FROM InfoListItem "
        SQLQuery = SQLQuery & " WHERE CompanyCode" & InfoList.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND InfoList_Code" & InfoList.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " ORDER BY Code"
        rc = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, FindResult, NbItem)
        ' A successful query with no rows still counts as failure: with NbItem 0, rc becomes False
        ' and the error below is raised.
        rc = rc And (NbItem > 0)
        If rc Then
            InitInfoListItem(FindResult, InfoListItem)
        Else
            ' Error.Init records the message domain, the enum id, the error level and the company
            ' and list code that failed.
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 7, Error_Renamed.EFindFirstInfoListItem, GBasic.GDeclaration.EErrorLevel.ELError, "GMMoreInfo", "FindFirstInfoListItem", InfoList.CompanyCode.Value & " " & InfoList.Code.Value, "", 0, "")
        End If
        FindFirstInfoListItem = rc
    End Function

    ''' <summary>
    ''' Moves the cursor opened by FindFirstInfoListItem and fills the next item; it returns False
    ''' and closes the cursor once past the last row, so it must not be called again after that.
    ''' </summary>
    Public Function FindNextInfoListItem(ByRef InfoListItem As GInfoListItem) As Boolean
        Dim rc As Boolean

        rc = True
        FindResult.MoveNext()
        If FindResult.EOF Then
            rc = False
            FindResult.Close()
        End If
        If rc Then
            InitInfoListItem(FindResult, InfoListItem)
        End If
        FindNextInfoListItem = rc
    End Function

    ''' <summary>
    ''' Copies the five item columns of the current row into InfoListItem; any query passed here
    ''' must select CompanyCode, InfoList_Code, Code, Label and ExternalRef under those names.
    ''' </summary>
    Private Sub InitInfoListItem(ByVal FindResult As GBasic.GMDBResultSet, ByRef InfoListItem As GInfoListItem)
        With InfoListItem
            .CompanyCode.SQLToVB(FindResult.rdoColumns("CompanyCode").Value)
            .InfoList_Code.SQLToVB(FindResult.rdoColumns("InfoList_Code").Value)
            .Code.SQLToVB(FindResult.rdoColumns("Code").Value)
            .Label.SQLToVB(FindResult.rdoColumns("Label").Value)
            .ExternalRef.SQLToVB(FindResult.rdoColumns("ExternalRef").Value)
        End With
    End Sub

    ''' <summary>
    ''' Opens a cursor over the MoreInfo rows matched by the company's filter, ordered by Code, and
    ''' loads the first into MoreInfo for FindNext to continue. The company condition comes from
    ''' Company.ConfigCodeToSQLEgal, which receives WithSuppliers and returns the comparison text
    ''' appended after MI.CompanyCode.
    ''' </summary>
    Public Function FindFirst(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef MoreInfo As GMoreInfo) As Boolean
        Dim rc As Boolean = True
        Dim SQLQuery As String
        Dim NbItem As Integer

        SQLQuery = " SELECT " & GetMoreInfoFieldList()
        SQLQuery = SQLQuery & " FROM MoreInfo as MI"
        SQLQuery = SQLQuery & " WHERE MI.CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        SQLQuery = SQLQuery & " ORDER BY MI.Code"
        rc = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, Result, NbItem)
        ' With no rows the cursor is closed at once and False returned, so FindNext must only
        ' follow a True result.
        If NbItem = 0 Then
            Result.Close()
            rc = False
        End If
        If rc Then
            InitWithResult(Result, MoreInfo)
        End If
        ' No row has been loaded at this point, so Info shows the company and code that MoreInfo
        ' held when it was passed in.
        If Not rc Then
            GGlobal.GDI.Error.Class = "GMMoreInfo"
            GGlobal.GDI.Error.Method = "FindFirst"
            GGlobal.GDI.Error.Info = MoreInfo.CompanyCode.Value & " " & MoreInfo.Code.Value
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Moves the cursor opened by FindFirst and loads the next MoreInfo; at the end it closes the
    ''' cursor and returns False without touching MoreInfo.
    ''' </summary>
    Public Function FindNext(ByRef MoreInfo As GMoreInfo) As Boolean
        Dim rc As Boolean
        rc = True
        Result.MoveNext()
        If Result.EOF Then
            rc = False
            Result.Close()
        End If
        If rc Then
            InitWithResult(Result, MoreInfo)
        End If
        FindNext = rc
    End Function

    ''' <summary>
    ''' Copies every column of GetMoreInfoFieldList into MoreInfo, read by unprefixed column name.
    ''' Numeric and enum columns are assigned directly and rely on implicit conversion, boolean
    ''' columns are converted with BaseType. NormalizeValues is applied last, so a loaded object
    ''' obeys the type rules even if the stored row does not.
    ''' </summary>
    Private Sub InitWithResult(ByVal MyResult As GBasic.GMDBResultSet, ByRef MoreInfo As GMoreInfo)
        With MoreInfo
            .CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
            .Code.SQLToVB(MyResult.rdoColumns("Code").Value)
            .InfoListCode.SQLToVB(MyResult.rdoColumns("InfoListCode").Value)
            .InfoList_CompanyCode.SQLToVB(MyResult.rdoColumns("InfoList_CompanyCode").Value)
            .Label.SQLToVB(MyResult.rdoColumns("Label").Value)
            .MinLength = MyResult.rdoColumns("MinLength").Value
            .MaxLength = MyResult.rdoColumns("MaxLength").Value
            .Format.SQLToVB(MyResult.rdoColumns("Format").Value)
            .RegExp.SQLToVB(MyResult.rdoColumns("RegExp").Value)
            .MIType = MyResult.rdoColumns("Type").Value
            .FreeEdit.SQLToVB(MyResult.rdoColumns("FreeEdit").Value, GGlobal.MDB.BaseType)
            .MultiLine.SQLToVB(MyResult.rdoColumns("MultiLine").Value, GGlobal.MDB.BaseType)
            .ProcessType = MyResult.rdoColumns("ProcessType").Value
            .InfoSys.SQLToVB(MyResult.rdoColumns("InfoSys").Value, GGlobal.MDB.BaseType)
            .Visible.SQLToVB(MyResult.rdoColumns("Visible").Value, GGlobal.MDB.BaseType)
            .DefaultValue.SQLToVB(MyResult.rdoColumns("MIDefaultValue").Value)
            .MinValue.SQLToVB(MyResult.rdoColumns("MinValue").Value)
            .MaxValue.SQLToVB(MyResult.rdoColumns("MaxValue").Value)
            .InsertDate.SQLToVB(MyResult.rdoColumns("InsertDate").Value)
            .UpdateDate.SQLToVB(MyResult.rdoColumns("UpdateDate").Value)
            .ExternalRef.SQLToVB(MyResult.rdoColumns("ExternalRef").Value)
        End With
        NormalizeValues(MoreInfo)
    End Sub

    ''' <summary>
    ''' Resets every field that has no meaning for the info's MIType and keeps lengths and formats
    ''' consistent, in a fixed order where later steps rely on earlier ones: FreeEdit is forced off
    ''' for non-list types before the FreeEdit length rule, and MultiLine is forced off for non-text
    ''' types before the multiline rule. The empty Case branches are the types that keep the field.
    ''' </summary>
    Private Sub NormalizeValues(ByVal MoreInfo As GMoreInfo)
        With MoreInfo
            ' Only Text and List infos keep their own length range, Format and RegExp; every other
            ' type gets the range 0 to MAX_STORABLE_LENGTH and no format.
            Select Case .MIType
                Case GDeclaration.EMoreInfoType.EMITText
                Case GDeclaration.EMoreInfoType.EMITList
                Case Else
                    .MinLength = 0
                    .MaxLength = GMoreInfo.MAX_STORABLE_LENGTH
                    .Format.Value = String.Empty
                    .RegExp.Value = String.Empty
            End Select
            'Les infos de type texte multiligne, date et datetime sont toujours de longueur 0 ou max
            Select Case .MIType
                ' MultiLine survives only on Text infos.
                Case GDeclaration.EMoreInfoType.EMITText
                Case Else
                    .MultiLine.Value = False
            End Select
            ' FreeEdit survives only on List infos.
            Select Case .MIType
                Case GDeclaration.EMoreInfoType.EMITList
                Case Else
                    .FreeEdit.Value = False
            End Select
            ' The InfoList reference survives only on Show and List infos; for every other type
            ' both parts of the link are emptied.
            Select Case .MIType
                Case GDeclaration.EMoreInfoType.EMITShow
                Case GDeclaration.EMoreInfoType.EMITList
                Case Else
                    .InfoList_CompanyCode.Value = String.Empty
                    .InfoListCode.Value = String.Empty
            End Select
            ' MinValue and MaxValue are kept only for Integer, Long, Ulong, Date and DateTime
            ' infos.
            Select Case .MIType
                Case GDeclaration.EMoreInfoType.EMITInteger
                Case GDeclaration.EMoreInfoType.EMITLong
                Case GDeclaration.EMoreInfoType.EMITUlong
                Case GDeclaration.EMoreInfoType.EMITDate
                Case GDeclaration.EMoreInfoType.EMITDateTime
                Case Else
                    .MinValue.Value = String.Empty
                    .MaxValue.Value = String.Empty
            End Select
            Select Case .MIType
                ' Photo and Show infos take no default value.
                Case GDeclaration.EMoreInfoType.EMITPhoto, GDeclaration.EMoreInfoType.EMITShow
                    .DefaultValue.Value = String.Empty
            End Select
            Select Case .MIType
                ' Photo and Show infos also have their processing set to EMIPNone.
                Case GDeclaration.EMoreInfoType.EMITPhoto, GDeclaration.EMoreInfoType.EMITShow
                    .ProcessType = GDeclaration.EMoreInfoProcess.EMIPNone
            End Select
            '-----------------------
            'Un seul des deux formats doit être renseigné 
            If Not String.IsNullOrEmpty(.Format.Value) Then
                .RegExp.Value = String.Empty
            Else
                If Not String.IsNullOrEmpty(.RegExp.Value) Then
                    .Format.Value = String.Empty
                End If
            End If
            '-----------------------
            If .MinLength < 0 Then
                .MinLength = 0
            End If
            If .MaxLength > GMoreInfo.MAX_STORABLE_LENGTH Then
                .MaxLength = GMoreInfo.MAX_STORABLE_LENGTH
            End If
            ' Pas d'édition libre ==> pas de choix de la longueur (min à 0 et max au maximum)
            If Not .FreeEdit.Value And .MIType <> GDeclaration.EMoreInfoType.EMITText Then
                .MinLength = 0
                .MaxLength = GMoreInfo.MAX_STORABLE_LENGTH
            End If
            ' Champ multiligne ==> pas de longueur limite ni de format
            If .MultiLine.Value Then
                .MinLength = 0
                .MaxLength = GMoreInfo.MAX_STORABLE_LENGTH
                .Format.Value = String.Empty
                .RegExp.Value = String.Empty
            End If
        End With
    End Sub

    ''' <summary>
    ''' Loads one MoreInfo by CompanyCode and Code; zero or several rows both count as failure and
    ''' raise EFindMoreInfo, and RS is closed whenever the query handed one back.
    ''' </summary>
    Public Function FindMoreInfo(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef MoreInfo As GMoreInfo) As Boolean
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim rc As Boolean
        Dim NbItem As Integer
        Dim SQLQuery As String

        rc = True
        SQLQuery = " SELECT " & GetMoreInfoFieldList()
        SQLQuery = SQLQuery & " FROM MoreInfo as MI"
        SQLQuery = SQLQuery & " WHERE MI.CompanyCode" & CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND MI.Code" & Code.VBtoSQLEgal
        rc = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, RS, NbItem)
        If rc Then
            If NbItem <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 7, Error_Renamed.EFindMoreInfo, GBasic.GDeclaration.EErrorLevel.ELError, "GMMoreInfo", "FindMoreInfo", CompanyCode.Value & " " & Code.Value, "", 0, "")
                rc = False
            Else
                InitWithResult(RS, MoreInfo)
            End If
        End If
        If RS IsNot Nothing Then RS.Close()
        FindMoreInfo = rc
    End Function

    ''' <summary>
    ''' Returns every MoreInfo whose ExternalRef matches, each in its own new object. The result is
    ''' Nothing when the query fails and an empty collection when nothing matches, so callers must
    ''' tell these two cases apart.
    ''' </summary>
    Public Function FindMoreInfoByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GMoreInfo)
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim rc As Boolean
        Dim NbItem As Integer
        Dim SQLQuery As String
        Dim MoreInfo As GMoreInfo
        Dim Result As GBasic.GGenericCollection(Of GMoreInfo) = Nothing

        rc = True
        SQLQuery = " SELECT " & GetMoreInfoFieldList()
        SQLQuery = SQLQuery & " FROM MoreInfo as MI"
        SQLQuery = SQLQuery & " WHERE MI.ExternalRef" & ExternalRef.VBtoSQLEgal
        rc = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, RS, NbItem)
        If rc Then
            Result = New GBasic.GGenericCollection(Of GMoreInfo)
            Do While Not RS.EOF
                MoreInfo = New GMoreInfo
                InitWithResult(RS, MoreInfo)
                Result.Add(MoreInfo, Nothing, Nothing, Nothing)
                RS.MoveNext()
            Loop
        End If
        If RS IsNot Nothing Then RS.Close()
        Return Result
    End Function

    ''' <summary>
    ''' Same return convention as FindMoreInfoByExternalRef, but matches ExternalRef with a pattern.
    ''' A key with no "[" is wrapped first, so ABC becomes *[ABC]; a key already containing "[" is
    ''' used as given. The wrapped text is written back into DTAKey.Value.
    ''' </summary>
    Public Function FindMoreInfoByDTAKey(ByVal DTAKey As GBasic.GBString) As GBasic.GGenericCollection(Of GMoreInfo)
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim rc As Boolean
        Dim NbItem As Integer
        Dim SQLQuery As String
        Dim MoreInfo As GMoreInfo
        Dim Result As GBasic.GGenericCollection(Of GMoreInfo) = Nothing

        Result = Nothing
        If Not DTAKey.Value.Contains("[") Then
            DTAKey.Value = "*[" & DTAKey.Value & "]"
        End If
        rc = True
        SQLQuery = " SELECT " & GetMoreInfoFieldList()
        SQLQuery = SQLQuery & " FROM MoreInfo as MI"
        ' CreateSQLLimitation builds the complete condition on MI.ExternalRef from the criterion
        ' that TranslateLikeCriteria derives from the key, so no comparison operator is written
        ' here.
        SQLQuery += " WHERE " & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "MI.ExternalRef", DTAKey.TranslateLikeCriteria(False), False)
        rc = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, RS, NbItem)
        If rc Then
            Result = New GBasic.GGenericCollection(Of GMoreInfo)
            Do While Not RS.EOF
                MoreInfo = New GMoreInfo
                InitWithResult(RS, MoreInfo)
                Result.Add(MoreInfo, Nothing, Nothing, Nothing)
                RS.MoveNext()
            Loop
        End If
        If RS IsNot Nothing Then RS.Close()
        Return Result
    End Function

    ''' <summary>
    ''' Inserts an InfoList with its Type stored as numeric text; the same transaction and error
    ''' pattern as AddNewMoreInfo applies.
    ''' </summary>
    Public Function AddNewInfoList(ByVal InfoList As GInfoList, ByVal GCommit As Boolean) As Boolean
        Dim SQLQuery As String
        Dim rc As Boolean = True

        SQLQuery = " INSERT INTO InfoList (CompanyCode,Code,Label,Type,ExternalRef)"
        SQLQuery = SQLQuery & " VALUES (" & InfoList.CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & InfoList.Code.VBtoSQL
        SQLQuery = SQLQuery & "," & InfoList.Label.VBtoSQL
        SQLQuery = SQLQuery & "," & CStr(InfoList.Type)
        SQLQuery = SQLQuery & "," & InfoList.ExternalRef.VBtoSQL
        SQLQuery = SQLQuery & ")"
        If GCommit Then rc = GGlobal.MDB.BeginTransaction
        If rc Then rc = GGlobal.MDB.ExecuteQuery(SQLQuery)
        If GCommit Then GGlobal.MDB.EndTransaction(rc)
        If Not rc Then
            GGlobal.GDI.Error.Class = "GMMoreInfo"
            GGlobal.GDI.Error.Method = "AddNewInfoList"
            GGlobal.GDI.Error.Info = InfoList.CompanyCode.Value & " " & InfoList.Code.Value
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Changes only Label and ExternalRef; CompanyCode and Code are the key and Type can't be
    ''' changed through this method.
    ''' </summary>
    Public Function UpdateInfoList(ByVal InfoList As GInfoList, ByVal GCommit As Boolean) As Boolean
        Dim rc As Boolean = True
        Dim SQLQuery As String

        SQLQuery = " UPDATE InfoList SET Label = " & InfoList.Label.VBtoSQL
        SQLQuery = SQLQuery & ",ExternalRef=" & InfoList.ExternalRef.VBtoSQL
        SQLQuery = SQLQuery & " WHERE CompanyCode" & InfoList.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Code" & InfoList.Code.VBtoSQLEgal
        If GCommit Then rc = GGlobal.MDB.BeginTransaction
        If rc Then rc = GGlobal.MDB.ExecuteQuery(SQLQuery)
        If GCommit Then GGlobal.MDB.EndTransaction(rc)
        If Not rc Then
            GGlobal.GDI.Error.Class = "GMMoreInfo"
            GGlobal.GDI.Error.Method = "UpdateInfoList"
            GGlobal.GDI.Error.Info = InfoList.CompanyCode.Value & " " & InfoList.Code.Value
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Removes an InfoList in dependency order: unlink the MoreInfo rows that point at it, delete
    ''' its items' localized labels, delete its items, then delete the list. Each step runs only if
    ''' the previous one succeeded, and with GCommit True they all share one transaction.
    ''' </summary>
    Public Function DeleteInfoList(ByVal InfoList As GInfoList, ByVal GCommit As Boolean) As Boolean
        Dim SQLQuery As String
        Dim rc As Boolean = True

        If GCommit Then rc = GGlobal.MDB.BeginTransaction
        ' False makes the unlink join this transaction instead of beginning and ending its own.
        If rc Then rc = UnlinkAllMoreInfoFromInfoList(InfoList, False)
        If rc Then
            'Supprimer les libellés internes associés à l'InfoList et à tous ses items
            SQLQuery = "DELETE FROM LocalizedLabel"
            SQLQuery = SQLQuery & " WHERE CompanyCode" & InfoList.CompanyCode.VBtoSQLEgal
            ' Label codes are matched through a LIKE pattern built from the list code followed by
            ' a hyphen, so for list COL the criterion is derived from "COL-".
            SQLQuery = SQLQuery & " AND Code LIKE " & GBasic.GBString.TranslateLikeCriteria(InfoList.Code.Value & "-", True)
            ' Restricting Type to EInfoListItem keeps labels of other object kinds whose codes
            ' happen to match the same pattern.
            SQLQuery = SQLQuery & " AND Type=" & CStr(GDeclaration.ELocalizationObjectType.EInfoListItem)
            rc = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If rc Then
            SQLQuery = " DELETE FROM InfoListItem "
            SQLQuery = SQLQuery & " WHERE CompanyCode" & InfoList.CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND InfoList_Code" & InfoList.Code.VBtoSQLEgal
            rc = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If rc Then
            SQLQuery = " DELETE FROM InfoList "
            SQLQuery = SQLQuery & " WHERE CompanyCode" & InfoList.CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Code" & InfoList.Code.VBtoSQLEgal
            rc = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(rc)
        If Not rc Then
            GGlobal.GDI.Error.Class = "GMMoreInfo"
            GGlobal.GDI.Error.Method = "DeleteInfoList"
            GGlobal.GDI.Error.Info = InfoList.CompanyCode.Value & " " & InfoList.Code.Value
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Detaches every MoreInfo from the given list by setting both link columns to NULL; the
    ''' MoreInfo rows themselves remain.
    ''' </summary>
    Public Function UnlinkAllMoreInfoFromInfoList(ByVal InfoList As GInfoList, ByVal GCommit As Boolean) As Boolean
        Dim SQLQuery As String
        Dim rc As Boolean = True

        If GCommit Then rc = GGlobal.MDB.BeginTransaction
        SQLQuery = " UPDATE MoreInfo SET InfoListCode=NULL ,InfoList_CompanyCode=NULL"
        SQLQuery = SQLQuery & " WHERE InfoListCode" & InfoList.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND InfoList_CompanyCode" & InfoList.CompanyCode.VBtoSQLEgal
        ' The UPDATE is skipped if the begin failed; an UPDATE that matches no row is decided by
        ' ExecuteQuery alone.
        If rc Then rc = GGlobal.MDB.ExecuteQuery(SQLQuery)
        If GCommit Then GGlobal.MDB.EndTransaction(rc)
        If Not rc Then
            GGlobal.GDI.Error.Class = "GMMoreInfo"
            GGlobal.GDI.Error.Method = "UnlinkAllMoreInfoFromInfoList"
            GGlobal.GDI.Error.Info = InfoList.CompanyCode.Value & " " & InfoList.Code.Value
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Loads one InfoList by CompanyCode and Code; zero or several rows raise EFindInfoList and
    ''' return False.
    ''' </summary>
    Public Function FindInfoList(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef InfoList As GInfoList) As Boolean
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim rc As Boolean
        Dim NbItem As Integer
        Dim SQLQuery As String

        rc = True
        SQLQuery = " SELECT CompanyCode,Code,Label,Type,ExternalRef"
        SQLQuery = SQLQuery & " FROM InfoList "
        SQLQuery = SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Code" & Code.VBtoSQLEgal
        rc = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, RS, NbItem)
        If rc Then
            If NbItem <> 1 Then
                ' Company and code are joined with no separator in this error's Info.
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 7, Error_Renamed.EFindInfoList, GBasic.GDeclaration.EErrorLevel.ELError, "GMMoreInfo", "FindInfoList", CompanyCode.Value & Code.Value, "", 0, "")
                rc = False
            Else
                InitInfoList(RS, InfoList)
            End If
        End If
        If RS IsNot Nothing Then RS.Close()
        FindInfoList = rc
    End Function

    ''' <summary>
    ''' Returns every InfoList whose ExternalRef matches, Nothing when the query fails and an empty
    ''' collection when nothing matches.
    ''' </summary>
    Public Function FindInfoListByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GInfoList)
        Dim Result As GBasic.GGenericCollection(Of GInfoList) = Nothing
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim rc As Boolean
        Dim NbItem As Integer
        Dim SQLQuery As String

        rc = True
        SQLQuery = " SELECT CompanyCode,Code,Label,Type,ExternalRef"
        SQLQuery = SQLQuery & " FROM InfoList "
        SQLQuery = SQLQuery & " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal
        rc = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, RS, NbItem)
        If rc Then
            Result = New GBasic.GGenericCollection(Of GInfoList)
            Do While Not RS.EOF
                Dim InfoList As GInfoList = New GInfoList
                InitInfoList(RS, InfoList)
                Result.Add(InfoList, Nothing, Nothing, Nothing)
                RS.MoveNext()
            Loop
        End If
        If RS IsNot Nothing Then RS.Close()
        Return Result
    End Function

    ''' <summary>
    ''' Copies the five InfoList columns of the current row; Type is assigned directly from the
    ''' column value.
    ''' </summary>
    Private Sub InitInfoList(ByVal MyResult As GBasic.GMDBResultSet, ByRef InfoList As GInfoList)
        With InfoList
            .CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
            .Code.SQLToVB(MyResult.rdoColumns("Code").Value)
            .Label.SQLToVB(MyResult.rdoColumns("Label").Value)
            .Type = MyResult.rdoColumns("Type").Value
            .ExternalRef.SQLToVB(MyResult.rdoColumns("ExternalRef").Value)
        End With
    End Sub

    ''' <summary>
    ''' Appends one list's items to the caller's list, ordered by Code, without clearing what the
    ''' list already holds; InfoListItems must already exist. The Finally block closes RS even when
    ''' an exception leaves the loop, and on a failed query the list is left as it was.
    ''' </summary>
    Public Function FindInfoListItems(ByVal CompanyCode As GBasic.GBString, ByVal infoListCode As GBasic.GBString, ByRef InfoListItems As List(Of GInfoListItem)) As Boolean
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim SQLQuery As String
        Dim rc As Boolean
        Dim infoListItem As GInfoListItem
        infoListItem = New GInfoListItem

        Try
            SQLQuery = "SELECT CompanyCode, InfoList_Code, Code, Label,ExternalRef"
            SQLQuery = SQLQuery & " FROM InfoListItem "
            SQLQuery = SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND InfoList_Code" & infoListCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " ORDER BY Code"

            rc = GGlobal.MDB.ExecuteQueryWithResultNoNbr(SQLQuery, RS)
            If rc Then

                Do While Not RS.EOF
                    InitInfoListItem(RS, infoListItem)
                    InfoListItems.Add(infoListItem)
                    infoListItem = Nothing
                    ' A new object is made after each Add so every entry is filled from its own
                    ' row.
                    infoListItem = New GInfoListItem
                    RS.MoveNext()
                Loop

            End If

            FindInfoListItems = rc
        Finally
            If RS IsNot Nothing Then RS.Close()
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds the shared cache of system lists, meaning InfoList rows whose Type is not EDefault,
    ''' keyed by their Type. The collection is replaced before the query runs, so after a failed
    ''' query the cache is an empty collection rather than Nothing, and GetSystemInfoList does not
    ''' try to load it again.
    ''' </summary>
    Private Shared Function MakeSystemInfoListList() As Boolean
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim InfoList As GBasic.GCodeAndCompany
        Dim rc As Boolean
        Dim SQLQuery As String
        SystemInfoListList = New GBasic.GCollectionGCodeAndCompany
        rc = True
        SQLQuery = "SELECT CompanyCode, Code, Type"
        SQLQuery = SQLQuery & " FROM InfoList"
        SQLQuery = SQLQuery & " WHERE Type<>" & CStr(GDeclaration.EInfoListType.EDefault)
        rc = GGlobal.MDB.ExecuteQueryWithResultNoNbr(SQLQuery, RS)
        If rc Then
            Do While Not RS.EOF
                InfoList = New GBasic.GCodeAndCompany(RS.rdoColumns("Code").Value, RS.rdoColumns("CompanyCode").Value)
                ' The Type column value is passed as the key; GetSystemInfoList later looks it up
                ' with CStr of the enum, so both must give the same text.
                SystemInfoListList.Add(InfoList, RS.rdoColumns("Type").Value, Nothing, Nothing)
                RS.MoveNext()
            Loop
        End If
        If RS IsNot Nothing Then RS.Close()
        Return (rc)
    End Function

    ''' <summary>
    ''' Returns the code and company of the list registered for a system list type, loading the
    ''' shared cache on first use. The Boolean from MakeSystemInfoListList is not checked, so a
    ''' failed load shows up only as an empty cache.
    ''' </summary>
    Public Shared Function GetSystemInfoList(ByVal Type As GDeclaration.EInfoListType) As GBasic.GCodeAndCompany

        If SystemInfoListList Is Nothing Then
            MakeSystemInfoListList()
        End If
        Return SystemInfoListList.FindItem(CStr(Type))
    End Function


    ''' <summary>
    ''' Inserts one InfoListItem with the transaction and error pattern of AddNewMoreInfo.
    ''' </summary>
    Public Function AddNewInfoListItem(ByVal InfoListItem As GInfoListItem, ByVal GCommit As Boolean) As Boolean
        Dim SQLQuery As String
        Dim rc As Boolean = True

        SQLQuery = " INSERT INTO InfoListItem (CompanyCode,InfoList_Code,Code,Label,ExternalRef)"
        SQLQuery = SQLQuery & " VALUES (" & InfoListItem.CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & InfoListItem.InfoList_Code.VBtoSQL
        SQLQuery = SQLQuery & "," & InfoListItem.Code.VBtoSQL
        SQLQuery = SQLQuery & "," & InfoListItem.Label.VBtoSQL
        SQLQuery = SQLQuery & "," & InfoListItem.ExternalRef.VBtoSQL
        SQLQuery = SQLQuery & ")"
        If GCommit Then rc = GGlobal.MDB.BeginTransaction
        If rc Then rc = GGlobal.MDB.ExecuteQuery(SQLQuery)
        If GCommit Then GGlobal.MDB.EndTransaction(rc)
        If Not rc Then
            GGlobal.GDI.Error.Class = "GMMoreInfo"
            GGlobal.GDI.Error.Method = "AddNewInfoListItem"
            GGlobal.GDI.Error.Info = InfoListItem.CompanyCode.Value & " " & InfoListItem.Code.Value
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Changes only Label and ExternalRef of the item keyed by CompanyCode, InfoList_Code and Code.
    ''' </summary>
    Public Function UpdateInfoListItem(ByVal InfoListItem As GInfoListItem, ByVal GCommit As Boolean) As Boolean
        Dim rc As Boolean = True
        Dim SQLQuery As String


        SQLQuery = " UPDATE InfoListItem SET Label = " & InfoListItem.Label.VBtoSQL
        SQLQuery = SQLQuery & " ,ExternalRef = " & InfoListItem.ExternalRef.VBtoSQL
        SQLQuery = SQLQuery & " WHERE CompanyCode" & InfoListItem.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND InfoList_Code" & InfoListItem.InfoList_Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Code" & InfoListItem.Code.VBtoSQLEgal
        If GCommit Then rc = GGlobal.MDB.BeginTransaction
        If rc Then rc = GGlobal.MDB.ExecuteQuery(SQLQuery)
        If GCommit Then GGlobal.MDB.EndTransaction(rc)
        If Not rc Then
            GGlobal.GDI.Error.Class = "GMMoreInfo"
            GGlobal.GDI.Error.Method = "UpdateInfoListItem"
            GGlobal.GDI.Error.Info = InfoListItem.CompanyCode.Value & " " & InfoListItem.Code.Value
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Deletes one list item after clearing what refers to it: ContractCustomer references when the
    ''' item belongs to the system contract customer type list, then its localized labels, then the
    ''' row. Each step needs the previous one to succeed, and with GCommit True all share one
    ''' transaction.
    ''' </summary>
    Public Function DeleteInfoListItem(ByVal InfoListItem As GInfoListItem, ByVal GCommit As Boolean) As Boolean
        Dim SQLQuery As String
        Dim rc As Boolean = True

        If GCommit Then rc = GGlobal.MDB.BeginTransaction
        ' consequence de la modification du champ "CustomerType" de la table "ContractCustomer" 
        '  sur le retour de GCT-939
        '  Suite à une évolution du champ Type dans les fiches clients affichées
        '  suppression de la référence au type client sur suppresssion d'un type
        If rc And InfoListItem.InfoList_Code.Value = GetSystemInfoList(GDeclaration.EInfoListType.ESysContractCustomerType).Code Then
            SQLQuery = "UPDATE ContractCustomer SET CustomerType= NULL, CustomerType_CompanyCode=NULL"
            SQLQuery = SQLQuery & " WHERE CustomerType" & InfoListItem.Code.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND CustomerType_CompanyCode" & InfoListItem.CompanyCode.VBtoSQLEgal
            rc = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        'Supprimer les libellés internes associés à l'InfoListItem
        If rc Then rc = MLocalizedLabel.DeleteAll(InfoListItem.CompanyCode, GInfoListItem.GetLocalizedCode(InfoListItem), 0, GDeclaration.ELocalizationObjectType.EInfoListItem, False)
        If rc Then
            SQLQuery = " DELETE FROM InfoListItem "
            SQLQuery = SQLQuery & " WHERE CompanyCode" & InfoListItem.CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND InfoList_Code" & InfoListItem.InfoList_Code.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Code" & InfoListItem.Code.VBtoSQLEgal
            rc = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(rc)
        If Not rc Then
            GGlobal.GDI.Error.Class = "GMMoreInfo"
            GGlobal.GDI.Error.Method = "DeleteInfoListItem"
            GGlobal.GDI.Error.Info = InfoListItem.CompanyCode.Value & " " & InfoListItem.Code.Value
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Loads one item by company, list code and item code; zero or several rows raise
    ''' EFindInfoListItem and return False.
    ''' </summary>
    Public Function FindInfoListItem(ByVal CompanyCode As GBasic.GBString, ByVal InfoListCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef InfoListItem As GInfoListItem) As Boolean
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim rc As Boolean
        Dim NbItem As Integer
        Dim SQLQuery As String

        rc = True
        SQLQuery = " SELECT CompanyCode,InfoList_Code,Code,Label,ExternalRef"
        SQLQuery = SQLQuery & " FROM InfoListItem "
        SQLQuery = SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND InfoList_Code" & InfoListCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Code" & Code.VBtoSQLEgal
        rc = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, RS, NbItem)
        If rc Then
            If NbItem <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 7, Error_Renamed.EFindInfoListItem, GBasic.GDeclaration.EErrorLevel.ELError, "GMMoreInfo", "FindInfoListItem", CompanyCode.Value & InfoListCode.Value & Code.Value, "", 0, "")
                rc = False
            Else
                InitInfoListItem(RS, InfoListItem)
            End If
        End If
        If RS IsNot Nothing Then RS.Close()
        FindInfoListItem = rc
    End Function

    ''' <summary>
    ''' Appends every MoreInfo of the company to the caller's list, ordered by Code, each one
    ''' normalized by InitWithResult; MoreInfos must already exist and is not cleared first. RS is
    ''' closed in the Finally block.
    ''' </summary>
    Public Function FindAllMoreInfo(ByVal CompanyCode As GBasic.GBString, ByRef MoreInfos As List(Of GMoreInfo)) As Boolean
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim rc As Boolean
        Dim SQLQuery As String
        Dim MoreInfo As GMoreInfo
        MoreInfo = New GMoreInfo

        Try
            SQLQuery = "SELECT " & GetMoreInfoFieldList()
            SQLQuery += " FROM MoreInfo as MI"
            SQLQuery += " WHERE MI.CompanyCode" & CompanyCode.VBtoSQLEgal
            SQLQuery += " ORDER BY MI.Code"
            rc = GGlobal.MDB.ExecuteQueryWithResultNoNbr(SQLQuery, RS)
            If rc Then
                Do While Not RS.EOF
                    InitWithResult(RS, MoreInfo)
                    MoreInfos.Add(MoreInfo)
                    MoreInfo = Nothing
                    MoreInfo = New GMoreInfo
                    RS.MoveNext()
                Loop
            End If
            FindAllMoreInfo = rc
        Finally
            If RS IsNot Nothing Then RS.Close()
        End Try

    End Function

    ''' <summary>
    ''' Appends every item of every list of the company, ordered by item Code alone, so items of
    ''' different lists are interleaved in the result; InfoListItems must already exist and is not
    ''' cleared first.
    ''' </summary>
    Public Function FindAllInfoListItem(ByVal CompanyCode As GBasic.GBString, ByRef InfoListItems As List(Of GInfoListItem)) As Boolean
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim rc As Boolean
        Dim SQLQuery As String
        Dim InfoListItem As GInfoListItem
        InfoListItem = New GInfoListItem

        Try
            SQLQuery = " SELECT CompanyCode, InfoList_Code, Code, Label,ExternalRef"
            SQLQuery = SQLQuery & " FROM InfoListItem "
            SQLQuery = SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " ORDER BY Code"
            rc = GGlobal.MDB.ExecuteQueryWithResultNoNbr(SQLQuery, RS)
            If rc Then
                Do While Not RS.EOF
                    InitInfoListItem(RS, InfoListItem)
                    InfoListItems.Add(InfoListItem)
                    InfoListItem = Nothing
                    InfoListItem = New GInfoListItem
                    RS.MoveNext()
                Loop
            End If
            FindAllInfoListItem = rc
        Finally
            If RS IsNot Nothing Then RS.Close()
        End Try
    End Function

    ''' <summary>
    ''' Every column carries the MI prefix, so each query using this list must alias MoreInfo as MI,
    ''' while InitWithResult reads the same columns back by their bare names.
    ''' </summary>
    Private Function GetMoreInfoFieldList() As String

        GetMoreInfoFieldList = "MI.CompanyCode,MI.Code,MI.InfoListCode,MI.InfoList_CompanyCode,MI.Label,MI.MinLength,MI.MaxLength,MI.Format,MI.RegExp,MI.Type,MI.FreeEdit,MI.MultiLine,MI.ProcessType,MI.InfoSys,MI.Visible,MI.MIDefaultValue,MI.MinValue,MI.MaxValue,MI.InsertDate,MI.UpdateDate,MI.ExternalRef"
    End Function

    ''' <summary>
    ''' Columns carry the PGTMI prefix, so the link table must be aliased PGTMI; Use is bracketed
    ''' because USE is a reserved word in SQL.
    ''' </summary>
    Private Function GetPriceGroupTicketMoreInfoFieldList() As String

        GetPriceGroupTicketMoreInfoFieldList = "PGTMI.CompanyCode,PGTMI.MoreInfo_Code,PGTMI.MoreInfo_CompanyCode,PGTMI.PriceGroup_Code,PGTMI.PriceGroup_CompanyCode,PGTMI.Ticket_Code,PGTMI.Ticket_CompanyCode,PGTMI.Ticket_MinUnit,PGTMI.Store,PGTMI.Obligatory,PGTMI.StartDate,PGTMI.EndDate,PGTMI.[Use],PGTMI.MIOrder,PGTMI.ApplyForAll"
    End Function

    '' ============= FindTicketLinkMoreInfo ===================
    Public Function FindTicketLinkMoreInfo(ByVal PriceGroupKey As GBasic.GCodeAndCompany, ByVal TicketKey As GBasic.GTicketCodeUsage, ByVal MoreInfoKey As GBasic.GCodeAndCompany, ByRef MoreInfo As GMoreInfo, ByRef Store As GBasic.GBBoolean, ByRef Obligatory As GBasic.GBBoolean, ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, ByRef Use As Short, ByRef Order As Short, ByRef ApplyForAll As GBasic.GBBoolean) As Boolean
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim rc As Boolean
        Dim NbItems As Integer
        Dim SQLQuery As String


        rc = True
        SQLQuery = "SELECT " & GetMoreInfoFieldList() & "," & GetPriceGroupTicketMoreInfoFieldList()
        SQLQuery = SQLQuery & " FROM MoreInfo as MI, PriceGroupTicketMoreInfo as PGTMI"
        SQLQuery = SQLQuery & " WHERE PGTMI.PriceGroup_CompanyCode" & GBasic.GBString.VBtoSQLEgal(PriceGroupKey.CompanyCode)
        SQLQuery = SQLQuery & " AND PGTMI.PriceGroup_Code" & GBasic.GBString.VBtoSQLEgal(PriceGroupKey.Code)
        SQLQuery = SQLQuery & " AND PGTMI.Ticket_CompanyCode" & GBasic.GBString.VBtoSQLEgal(TicketKey.CompanyCode)
        SQLQuery = SQLQuery & " AND PGTMI.Ticket_Code" & GBasic.GBString.VBtoSQLEgal(TicketKey.Code)
        ' Ticket_MinUnit is compared with the ticket key's Usage written as numeric text, so the
        ' same ticket code with another usage is a separate link.
        SQLQuery = SQLQuery & " AND PGTMI.Ticket_MinUnit=" & CStr(TicketKey.Usage)
        SQLQuery = SQLQuery & " AND PGTMI.MoreInfo_CompanyCode" & GBasic.GBString.VBtoSQLEgal(MoreInfoKey.CompanyCode)
        SQLQuery = SQLQuery & " AND PGTMI.MoreInfo_Code" & GBasic.GBString.VBtoSQLEgal(MoreInfoKey.Code)
        ' These two conditions join the link row to its MoreInfo definition on company and code.
        SQLQuery = SQLQuery & " AND PGTMI.MoreInfo_CompanyCode=MI.CompanyCode"
        SQLQuery = SQLQuery & " AND PGTMI.MoreInfo_Code=MI.Code"
        SQLQuery = SQLQuery & " ORDER BY PGTMI.MIOrder, PGTMI.CompanyCode, PGTMI.MoreInfo_Code"

        rc = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, RS, NbItems)
        If rc Then
            If NbItems <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 7, Error_Renamed.EFindLinkMoreInfo, GBasic.GDeclaration.EErrorLevel.ELError, "GMMoreInfo", "FindTicketLinkMoreInfo", MoreInfoKey.CompanyCode & MoreInfoKey.Code, "", 0, "")
                rc = False
            Else
                InitTicketLinkMoreInfoWithResult(MoreInfo, Store, Obligatory, StartDate, EndDate, Use, Order, ApplyForAll, RS)
            End If
        End If

        If RS IsNot Nothing Then RS.Close()

        FindTicketLinkMoreInfo = rc
    End Function
    ''' <summary>
    ''' Opens a cursor over every MoreInfo linked to one ticket usage in a price group, ordered by
    ''' MIOrder, then company, then info code, and fills the outputs from the first row. With no
    ''' rows it closes the cursor and returns False; FindNextTicketLinkMoreInfo continues from this
    ''' cursor.
    ''' </summary>
    Public Function FindFirstTicketLinkMoreInfo(ByVal PGCompanyCode As GBasic.GBString, ByVal PGCode As GBasic.GBString, ByVal TicketKey As GBasic.GTicketCodeUsage, ByRef MoreInfo As GMoreInfo, ByRef Store As GBasic.GBBoolean, ByRef Obligatory As GBasic.GBBoolean, ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, ByRef Use As Short, ByRef Order As Short, ByRef ApplyForAll As GBasic.GBBoolean) As Boolean
        Dim rc As Boolean = True
        Dim SQLQuery As String
        Dim NbItems As Integer

        SQLQuery = "SELECT " & GetPriceGroupTicketMoreInfoFieldList() & "," & GetMoreInfoFieldList()
        SQLQuery = SQLQuery & " FROM MoreInfo MI, PriceGroupTicketMoreInfo PGTMI"
        SQLQuery = SQLQuery & " WHERE PGTMI.PriceGroup_CompanyCode" & PGCompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PGTMI.PriceGroup_Code" & PGCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PGTMI.Ticket_CompanyCode" & GBasic.GBString.VBtoSQLEgal(TicketKey.CompanyCode)
        SQLQuery = SQLQuery & " AND PGTMI.Ticket_Code" & GBasic.GBString.VBtoSQLEgal(TicketKey.Code)
        SQLQuery = SQLQuery & " AND PGTMI.Ticket_MinUnit=" & CStr(TicketKey.Usage)
        SQLQuery = SQLQuery & " AND PGTMI.MoreInfo_CompanyCode=MI.CompanyCode"
        SQLQuery = SQLQuery & " AND PGTMI.MoreInfo_Code=MI.Code"
        SQLQuery = SQLQuery & " ORDER BY PGTMI.MIOrder, PGTMI.CompanyCode, PGTMI.MoreInfo_Code"

        rc = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, TicketLinkMoreInfoResult, NbItems)
        If NbItems = 0 Then
            If TicketLinkMoreInfoResult IsNot Nothing Then TicketLinkMoreInfoResult.Close()
            rc = False
        Else
            InitTicketLinkMoreInfoWithResult(MoreInfo, Store, Obligatory, StartDate, EndDate, Use, Order, ApplyForAll, TicketLinkMoreInfoResult)
        End If

        FindFirstTicketLinkMoreInfo = rc
    End Function
    ''' <summary>
    ''' Moves the cursor opened by FindFirstTicketLinkMoreInfo and fills the outputs from the next
    ''' row; at the end it closes the cursor, returns False and leaves the outputs unchanged. Ticket
    ''' is not read.
    ''' </summary>
    Public Function FindNextTicketLinkMoreInfo(ByVal Ticket As GTicket, ByRef MoreInfo As GMoreInfo, ByRef Store As GBasic.GBBoolean, ByRef Obligatory As GBasic.GBBoolean, ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, ByRef Use As Short, ByRef Order As Short, ByRef ApplyForAll As GBasic.GBBoolean) As Boolean
        Dim rc As Boolean = True

        TicketLinkMoreInfoResult.MoveNext()
        If TicketLinkMoreInfoResult.EOF Then
            TicketLinkMoreInfoResult.Close()
            rc = False
        End If
        If rc Then
            InitTicketLinkMoreInfoWithResult(MoreInfo, Store, Obligatory, StartDate, EndDate, Use, Order, ApplyForAll, TicketLinkMoreInfoResult)
        End If
        FindNextTicketLinkMoreInfo = rc
    End Function
    ''' <summary>
    ''' Fills MoreInfo, normalized by InitWithResult, then the link's columns; Use and Order are
    ''' assigned straight from the Use and MIOrder columns, and the boolean flags are converted with
    ''' BaseType.
    ''' </summary>
    Private Sub InitTicketLinkMoreInfoWithResult(ByRef MoreInfo As GMoreInfo, ByRef Store As GBasic.GBBoolean, ByRef Obligatory As GBasic.GBBoolean, ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, ByRef Use As Short, ByRef Order As Short, ByRef ApplyForAll As GBasic.GBBoolean, ByVal LinkMoreInfoResult As GBasic.GMDBResultSet)
        InitWithResult(LinkMoreInfoResult, MoreInfo)
        Store.SQLToVB(LinkMoreInfoResult.rdoColumns("Store").Value, GGlobal.MDB.BaseType)
        Obligatory.SQLToVB(LinkMoreInfoResult.rdoColumns("Obligatory").Value, GGlobal.MDB.BaseType)
        StartDate.SQLToVB(LinkMoreInfoResult.rdoColumns("StartDate").Value)
        EndDate.SQLToVB(LinkMoreInfoResult.rdoColumns("EndDate").Value)
        Use = LinkMoreInfoResult.rdoColumns("Use").Value
        Order = LinkMoreInfoResult.rdoColumns("MIOrder").Value
        ApplyForAll.SQLToVB(LinkMoreInfoResult.rdoColumns("ApplyForAll").Value, GGlobal.MDB.BaseType)
    End Sub

    '' ============= End FindTicketLinkMoreInfo ===================

    '' ================== FindPaymentLinkMoreInfo ============ 
    Public Function FindPaymentLinkMoreInfo(ByVal PaymentType As GPaymentType, ByVal MoreInfoCompanyCode As GBasic.GBString, ByVal MoreInfoCode As GBasic.GBString, ByRef MoreInfo As GMoreInfo, ByRef Obligatory As Boolean, ByRef MIOrder As Short) As Boolean
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim rc As Boolean
        Dim NbItems As Integer
        Dim SQLQuery As String
        SQLQuery = "SELECT PTMI.Obligatory, PTMI.MIOrder," & GetMoreInfoFieldList()
        SQLQuery = SQLQuery & " FROM PaymentTypeMoreInfo AS PTMI, MoreInfo AS MI"
        ' PaymentType_CompanyCode and PaymentType_Code carry no alias; they are resolved against
        ' the two joined tables.
        SQLQuery = SQLQuery & " WHERE PaymentType_CompanyCode" & PaymentType.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PaymentType_Code" & PaymentType.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND MI.CompanyCode" & MoreInfoCompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND MI.Code" & MoreInfoCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PTMI.MoreInfo_CompanyCode=MI.CompanyCode"
        SQLQuery = SQLQuery & " AND PTMI.MoreInfo_Code=MI.Code"
        SQLQuery = SQLQuery & " ORDER BY PTMI.MIOrder"
        rc = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, RS, NbItems)
        If rc Then
            If NbItems <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 7, Error_Renamed.EFindLinkMoreInfo, GBasic.GDeclaration.EErrorLevel.ELError, "GMMoreInfo", "FindPaymentLinkMoreInfo", MoreInfoCompanyCode.Value & MoreInfoCode.Value, "", 0, "")
                rc = False
            Else
                InitPaymentLinkMoreInfoWithResult(RS, MoreInfo, Obligatory, MIOrder)
            End If
        End If
        If RS IsNot Nothing Then RS.Close()
        FindPaymentLinkMoreInfo = rc
    End Function
    ''' <summary>
    ''' Opens a cursor over every MoreInfo linked to the payment type, ordered by MIOrder, and fills
    ''' the outputs from the first row; with no rows it closes the cursor and returns False.
    ''' FindNextPaymentLinkMoreInfo continues from this cursor.
    ''' </summary>
    Public Function FindFirstPaymentLinkMoreInfo(ByVal PaymentType As GPaymentType, ByRef MoreInfo As GMoreInfo, ByRef Obligatory As Boolean, ByRef MIOrder As Short) As Boolean
        Dim SQLQuery As String
        Dim rc As Boolean
        Dim NbItems As Integer

        SQLQuery = "SELECT PTMI.Obligatory, PTMI.MIOrder," & GetMoreInfoFieldList()
        SQLQuery = SQLQuery & " FROM PaymentTypeMoreInfo AS PTMI, MoreInfo AS MI"
        SQLQuery = SQLQuery & " WHERE PaymentType_CompanyCode" & PaymentType.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PaymentType_Code" & PaymentType.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PTMI.MoreInfo_CompanyCode=MI.CompanyCode"
        SQLQuery = SQLQuery & " AND PTMI.MoreInfo_Code=MI.Code"
        SQLQuery = SQLQuery & " ORDER BY PTMI.MIOrder"
        rc = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, PaymentLinkMoreInfoResult, NbItems)
        If NbItems = 0 Then
            PaymentLinkMoreInfoResult.Close()
            rc = False
        Else
            InitPaymentLinkMoreInfoWithResult(PaymentLinkMoreInfoResult, MoreInfo, Obligatory, MIOrder)
        End If
        FindFirstPaymentLinkMoreInfo = rc
    End Function
    ''' <summary>
    ''' Moves the payment link cursor and fills the outputs from the next row; at the end it closes
    ''' the cursor and returns False.
    ''' </summary>
    Public Function FindNextPaymentLinkMoreInfo(ByRef MoreInfo As GMoreInfo, ByRef Obligatory As Boolean, ByRef MIOrder As Short) As Boolean
        Dim rc As Boolean = True

        PaymentLinkMoreInfoResult.MoveNext()
        If PaymentLinkMoreInfoResult.EOF Then
            PaymentLinkMoreInfoResult.Close()
            rc = False
        Else
            InitPaymentLinkMoreInfoWithResult(PaymentLinkMoreInfoResult, MoreInfo, Obligatory, MIOrder)
        End If
        FindNextPaymentLinkMoreInfo = rc
    End Function
    ''' <summary>
    ''' Obligatory is converted through a temporary GBBoolean, because the BaseType-aware conversion
    ''' belongs to that type while the caller receives a plain Boolean.
    ''' </summary>
    Private Sub InitPaymentLinkMoreInfoWithResult(ByVal Result As GBasic.GMDBResultSet, ByRef MoreInfo As GMoreInfo, ByRef Obligatory As Boolean, ByRef MIOrder As Short)
        Dim TmpObligatory As New GBasic.GBBoolean

        InitWithResult(Result, MoreInfo)
        TmpObligatory.SQLToVB(Result.rdoColumns("Obligatory").Value, GGlobal.MDB.BaseType)
        Obligatory = TmpObligatory.Value
        MIOrder = Result.rdoColumns("MIOrder").Value
    End Sub
    '' ================ End FindPaymentLinkMoreInfo ===================

End Class
