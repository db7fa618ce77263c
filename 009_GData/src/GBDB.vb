' Keeps info list items with their validation, persistence and localized label lookup, plus two
' plain data holders and a database and file layer for action pads. GInfoListItem checks mandatory
' fields and then hands each write to GGlobal.MMoreInfo. It then resets a cache flag on
' GGlobal.GDI. Its localized labels are keyed by company, the text "InfoListCode-ItemCode" and the
' object type EInfoListItem. GMActionPad builds SQL text for the ActionPad table, wrapping each
' write in a transaction when asked, and mirrors system pads as XML files in
' G7Path\Model\ActionPad. Import reads every XML file in a folder and updates or inserts one row
' per file.
Option Strict Off
Option Explicit On
Public Class GInfoListItem
    'General
    Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGInfoListItem
    ''' <summary>
    ''' Each field starts as its own new GBString, and the property setters replace the reference
    ''' rather than copying the value.
    ''' </summary>
    Private mvarCompanyCode As New GBasic.GBString
    Private mvarCode As New GBasic.GBString
    Private mvarInfoList_Code As New GBasic.GBString
    ''' <summary>
    ''' The constructor sets this to 1, and nothing in this class checks its value.
    ''' </summary>
    Private mvarStatus As Byte
    Private mvarLabel As New GBasic.GBString

    Private mvarExternalRef As New GBasic.GBString

    ''' <summary>
    ''' The members take the implicit values 0 to 3, which are passed as the error number to
    ''' Error.Init, so reordering them changes the reported errors; EMandatoryInfo is the one used
    ''' for an empty Label.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCompanyCode = 0
        EMandatoryCode
        EMandatoryInfo
        EMandatoryInfoList
    End Enum

    Public Property Label() As GBasic.GBString
        Get
            Label = mvarLabel
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarLabel = Value
        End Set
    End Property

    Public Property Status() As Byte
        Get
            Status = mvarStatus
        End Get
        Set(ByVal Value As Byte)
            mvarStatus = Value
        End Set
    End Property

    Public Property Code() As GBasic.GBString
        Get
            Code = mvarCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCode = Value
        End Set
    End Property

    Public Property InfoList_Code() As GBasic.GBString
        Get
            InfoList_Code = mvarInfoList_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarInfoList_Code = Value
        End Set
    End Property

    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property

    Public Property ExternalRef() As GBasic.GBString
        Get
            Return mvarExternalRef
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarExternalRef = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns False when validation fails, and Mandatory has then already filled
    ''' GGlobal.GDI.Error. GCommit is passed ByRef straight through to MMoreInfo. The cache reset
    ''' runs whenever validation passed, even if the store call itself failed.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim ValidateSucceed As Boolean
        ' Overwritten at the end by ValidateSucceed, so this initial value never reaches the
        ' caller.
        AddNew = True

        ValidateSucceed = Me.ValidateAddNew
        If ValidateSucceed Then
            ValidateSucceed = GGlobal.MMoreInfo.AddNewInfoListItem(Me, GCommit)
            ' Reset m/c cache when list has been modified
            GGlobal.GDI.ResetInfoListItemIsEmpty()

        End If
        AddNew = ValidateSucceed
    End Function

    ''' <summary>
    ''' ValidateDelete performs no checks, so every call reaches DeleteInfoListItem and resets the
    ''' cache.
    ''' </summary>
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim ValidateSucceed As Boolean
        Delete = True

        ValidateSucceed = Me.ValidateDelete
        If ValidateSucceed Then
            ValidateSucceed = GGlobal.MMoreInfo.DeleteInfoListItem(Me, GCommit)
            ' Reset m/c cache when list has been modified
            GGlobal.GDI.ResetInfoListItemIsEmpty()

        End If
        Delete = ValidateSucceed
    End Function

    ''' <summary>
    ''' Same flow as AddNew: Mandatory runs first, and the cache is reset after the store call
    ''' whether that call succeeded or not.
    ''' </summary>
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Dim ValidateSucceed As Boolean

        ValidateSucceed = Me.ValidateUpdate
        If ValidateSucceed Then
            ValidateSucceed = GGlobal.MMoreInfo.UpdateInfoListItem(Me, GCommit)
            ' Reset m/c cache when list has been modified
            GGlobal.GDI.ResetInfoListItemIsEmpty()

        End If
        Update = ValidateSucceed

    End Function

    ''' <summary>
    ''' Each GBasic VBtoSQLEgal call is appended directly after a column name, so it supplies both
    ''' the comparison and the SQL literal, giving a WHERE clause on list code and company.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal CompanyCode As GBasic.GBString, ByVal InfoListCode As GBasic.GBString) As GBasic.GItemList
        MakeItemList = GBasic.GItemList.MakeDefaultListCodeAndCompany(GGlobal.MDB, False, "InfoListItem", "WHERE InfoList_Code" & InfoListCode.VBtoSQLEgal() & " AND CompanyCode" & CompanyCode.VBtoSQLEgal())
    End Function

    ' Same as make item list but without code. For instance, if you want to dispaly :
    ' - AVI - ABC Company
    ' instead of
    ' - XYZ - ABC Company
    Public Shared Function MakeItemListWithoutCode(ByVal Company As GCompany, ByVal InfoListCode As GBasic.GBString, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        ' The company filter comes from Company.ConfigCodeToSQLEgal(WithSuppliers), so the rows
        ' may span more than one company code; IsOtherConfigSuppliers and the column names for
        ' code, company and label are handed on to the list builder.
        Dim SQLText As String
        SQLText = "SELECT CompanyCode,Code,Label"
        SQLText = SQLText & " FROM InfoListItem"
        SQLText = SQLText & " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        SQLText = SQLText & " AND InfoList_Code" & InfoListCode.VBtoSQLEgal()

        'sort by code and compay : Primary Key
        SQLText = SQLText & " ORDER BY CompanyCode,Code"

        ' The query selects only CompanyCode, Code and Label, which match the three column names
        ' given here.
        MakeItemListWithoutCode = GBasic.GItemList.MakeListCodeAndCompany(GGlobal.MDB, True, Company.IsOtherConfigSuppliers(), SQLText, "Code", "CompanyCode", "Label")

    End Function

    ''' <summary>
    ''' The checks run in the order company, info list, code, label. Each later check needs
    ''' Mandatory still True, so at most one error is recorded. For example, an item with an empty
    ''' company and an empty label reports only EMandatoryCompanyCode. All four use message 44.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Mandatory = True

        If Me.CompanyCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 44, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GInfoListItem", "Mandatory")
            Mandatory = False
        End If

        If Mandatory And Me.InfoList_Code.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 44, Error_Renamed.EMandatoryInfoList, GBasic.GDeclaration.EErrorLevel.ELError, "GInfoListItem", "Mandatory")
            Mandatory = False
        End If

        If Mandatory And Me.Code.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 44, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GInfoListItem", "Mandatory")
            Mandatory = False
        End If

        If Mandatory And Me.Label.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 44, Error_Renamed.EMandatoryInfo, GBasic.GDeclaration.EErrorLevel.ELError, "GInfoListItem", "Mandatory")
            Mandatory = False
        End If
    End Function

    ''' <summary>
    ''' Gives the bare label, so lists that display items through ToString show no code.
    ''' </summary>
    Public Overrides Function ToString() As String
        ToString = Me.Label.Value
    End Function

    ''' <summary>
    ''' Always True, so Delete never refuses an item, even one with empty keys.
    ''' </summary>
    Private Function ValidateDelete() As Boolean
        ValidateDelete = True

    End Function

    Private Function ValidateUpdate() As Boolean
        ValidateUpdate = Me.Mandatory()
    End Function
    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = Me.Mandatory()
    End Function

    ''' <summary>
    ''' ExternalRef is not reset here and keeps the empty GBString created with the field.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        'Code Page Last Change : 18/12/2000
        CompanyCode.Value = ""
        Code.Value = ""
        InfoList_Code.Value = ""
        Me.Label.Value = ""
        Me.Status = 1
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    ''' <summary>
    ''' The key is built from the current InfoList_Code and Code, so both must be set before
    ''' calling. The fixed 0 and the EInfoListItem type narrow the deletion to this item's labels
    ''' under its CompanyCode.
    ''' </summary>
    Public Function DeleteLocalizedLabels(ByVal GCommit As Boolean) As Boolean
        DeleteLocalizedLabels = MLocalizedLabel.DeleteAll(Me.CompanyCode, GInfoListItem.GetLocalizedCode(Me), 0, GData.GDeclaration.ELocalizationObjectType.EInfoListItem, GCommit)
    End Function

    ''' <summary>
    ''' Uses the same key as DeleteLocalizedLabels, so a label added here can be found by
    ''' FindInfoListItemLabel with the same company, list code and item code.
    ''' </summary>
    Public Function AddNewLocalizedLabel(ByVal LabelView As GLabelView, ByVal GCommit As Boolean) As Boolean
        AddNewLocalizedLabel = MLocalizedLabel.AddNew(Me.CompanyCode, GInfoListItem.GetLocalizedCode(Me), 0, LabelView, GDeclaration.ELocalizationObjectType.EInfoListItem, GCommit)
    End Function

    ''' <summary>
    ''' Joins the two codes with a hyphen, for example list "COLOR" and item "RED" give "COLOR-RED".
    ''' </summary>
    Private Shared Function GetLocalizedCode(ByVal InfoListCode As String, ByVal InfoListItemCode As String) As GBasic.GBString
        Return New GBasic.GBString(InfoListCode & "-" & InfoListItemCode)
    End Function

    ''' <summary>
    ''' The inverse of GetLocalizedCode, assigning the outputs only when the split yields exactly
    ''' two parts. "COLOR-RED" fills both outputs, while "A-B-C" or a code with no hyphen leaves
    ''' both ByRef outputs unchanged. A code that itself contains a hyphen therefore cannot be split
    ''' back.
    ''' </summary>
    Friend Shared Sub LocalizedCodeToInfoListCode(ByVal LocalizedCode As String, ByRef InfoListCode As String, ByRef InfoListItemCode As String)
        Dim CodeParts() As String = LocalizedCode.Split("-"c)
        If CodeParts.Length = 2 Then
            InfoListCode = CodeParts(0)
            InfoListItemCode = CodeParts(1)
        End If
    End Sub

    Friend Shared Function GetLocalizedCode(ByVal InfoListItem As GInfoListItem) As GBasic.GBString
        Return GInfoListItem.GetLocalizedCode(InfoListItem.InfoList_Code.Value, InfoListItem.Code.Value)
    End Function


    ''' <summary>
    ''' Tries three sources in order: a localized label in ExpectedLanguage, then a localized label
    ''' in the default language, then the item's own Label read through
    ''' GGlobal.GDI.FindInfoListItem, tagged with the default language. Label must already be an
    ''' instance, because the fallback assigns its fields directly. Returns False only when all
    ''' three miss.
    ''' </summary>
    Public Shared Function FindBestLabel(ByVal CompanyCode As GBasic.GBString, ByVal InfoListCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal ExpectedLanguage As GData.GDeclaration.EListLanguage, ByRef Label As GLabelView) As Boolean
        ' Empty holder that FindInfoListItem fills when the item exists.
        Dim InfoListItem As New GInfoListItem
        If GInfoListItem.FindBestLocalizedLabel(CompanyCode, InfoListCode, Code, ExpectedLanguage, Label) Then
            Return True
        End If

        If GGlobal.GDI.FindInfoListItem(CompanyCode, InfoListCode, Code, InfoListItem) Then
            Label.Label = InfoListItem.Label.Value
            Label.Language = GGlobal.GDI.DefaultLanguage
            Return True
        End If

        Return False
    End Function
    ''' <summary>
    ''' Never fails: it falls back to the Label already held by the given item, without reading the
    ''' item again, and tags it with the default language.
    ''' </summary>
    Public Shared Function FindBestLabel(ByVal InfoListItem As GInfoListItem, ByVal ExpectedLanguage As GData.GDeclaration.EListLanguage) As GLabelView
        Dim Label As New GLabelView
        If Not GInfoListItem.FindBestLocalizedLabel(InfoListItem.CompanyCode, InfoListItem.InfoList_Code, InfoListItem.Code, ExpectedLanguage, Label) Then
            Label.Label = InfoListItem.Label.Value
            Label.Language = GGlobal.GDI.DefaultLanguage
        End If
        Return Label
    End Function

    ''' <summary>
    ''' Skips the second lookup when ExpectedLanguage already equals the default language, so the
    ''' same query is never run twice.
    ''' </summary>
    Private Shared Function FindBestLocalizedLabel(ByVal CompanyCode As GBasic.GBString, ByVal InfoListCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal ExpectedLanguage As GData.GDeclaration.EListLanguage, ByRef Label As GLabelView) As Boolean
        If GData.GInfoListItem.FindInfoListItemLabel(CompanyCode, InfoListCode, Code, ExpectedLanguage, Label) Then
            Return True
        End If

        ' If we get a localized label with the default language
        If ExpectedLanguage <> GGlobal.GDI.DefaultLanguage Then
            If GData.GInfoListItem.FindInfoListItemLabel(CompanyCode, InfoListCode, Code, GGlobal.GDI.DefaultLanguage, Label) Then
                Return True
            End If
        End If
        Return False


    End Function

    ''' <summary>
    ''' Looks up a single label by company, the hyphenated localized code, the fixed 0, the language
    ''' and the EInfoListItem object type.
    ''' </summary>
    Public Shared Function FindInfoListItemLabel(ByVal CompanyCode As GBasic.GBString, ByVal InfoListCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Language As GDeclaration.EListLanguage, ByRef Label As GLabelView) As Boolean
        Return MLocalizedLabel.Find(CompanyCode, GInfoListItem.GetLocalizedCode(InfoListCode.Value, Code.Value), 0, Language, GDeclaration.ELocalizationObjectType.EInfoListItem, Label)

    End Function

    ''' <summary>
    ''' Takes Code before InfoListCode, the reverse of the other methods, but still builds the key
    ''' as "InfoListCode-Code", so callers must pass arguments in this order.
    ''' </summary>
    Public Shared Function FindAllLabels(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal InfoListCode As GBasic.GBString) As GLabelView()
        Return MLocalizedLabel.FindAll(CompanyCode, GInfoListItem.GetLocalizedCode(InfoListCode.Value, Code.Value), 0, GDeclaration.ELocalizationObjectType.EInfoListItem)

    End Function

End Class
''' <summary>
''' A label text paired with the language it is in; the fallback paths above fill Language with the
''' default language.
''' </summary>
Public Class GLabelView
    Public Label As String
    Public Language As GData.GDeclaration.EListLanguage

    Public Sub New()

    End Sub

    Public Sub New(ByVal label As String, ByVal Language As GData.GDeclaration.EListLanguage)
        Me.Label = label
        Me.Language = Language
    End Sub
End Class
''' <summary>
''' Plain public fields with no logic; Ticket stays Nothing until a caller assigns it.
''' </summary>
Public Class GLinkTicket
    Public PriceGroupCompanyCode As String
    Public PriceGroupCode As String
    Public Ticket As GData.GTicket
    Public LinkTicketType As GData.GDeclaration.ELinkTicketType
    Public PrintedOnMainTicket As Boolean
    Public FreeLink As Boolean
    Public QuantityDeducted As Boolean
    Public LinkQuantity As Short
    Public MoreInfoLink As Boolean
    Public SupportUsed As Boolean
End Class
Friend Class GMActionPad
    Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGMActionPad

    '----------------------------------
    'Default initialization
    '----------------------------------
    Private Enum EError
        E = 0

    End Enum

    ''' <summary>
    ''' Public entry point that always allows the XML export for system pads.
    ''' </summary>
    Public Function AddNew(ByVal actionPad As GData.GActionPad, ByVal commit As Boolean) As Boolean
        Return AddNew(actionPad, commit, True)
    End Function

    ''' <summary>
    ''' The steps are an optional begin, the INSERT, the XML export for system pads, then
    ''' EndTransaction with the combined result. A failed export therefore reaches EndTransaction as
    ''' a failure just like a failed INSERT. When commit is False the caller owns the transaction.
    ''' The Error fields are only supplemented here, since ExecuteQuery or the export sets the main
    ''' message.
    ''' </summary>
    Private Function AddNew(ByVal actionPad As GData.GActionPad, ByVal commit As Boolean, ByVal withFileSave As Boolean) As Boolean
        Dim success As Boolean
        success = True

        Dim SQLText As String
        SQLText = " INSERT INTO ActionPad(CompanyCode, Code, Label, XMLDescription, IsSystem, ExternalRef)"
        SQLText = SQLText & " VALUES("
        SQLText = SQLText & " " & actionPad.CompanyCode.VBtoSQL()
        SQLText = SQLText & ", " & actionPad.Code.VBtoSQL()
        SQLText = SQLText & ", " & actionPad.Label.VBtoSQL()
        SQLText = SQLText & ", " & GBasic.GBString.VBtoSQL(actionPad.XMLDescriptionInternal)
        SQLText = SQLText & ", " & actionPad.IsSystem.VBtoSQL(GGlobal.MDB.BaseType)
        SQLText = SQLText & ", " & actionPad.ExternalRef.VBtoSQL
        SQLText = SQLText & " )"

        ' If BeginTransaction fails the INSERT is skipped, but EndTransaction(False) is still
        ' called below.
        If commit Then success = GGlobal.MDB.BeginTransaction()
        If success Then success = GGlobal.MDB.ExecuteQuery(SQLText)

        If success AndAlso actionPad.IsSystem.Value Then
            If withFileSave Then
                success = ExportToXMLFile(actionPad)
            End If
        End If

        If commit Then GGlobal.MDB.EndTransaction(success)
        If Not success Then
            GGlobal.GDI.Error.Class = "GMActionPad"
            GGlobal.GDI.Error.Method = "AddNewActionPad"
            GGlobal.GDI.Error.Info = actionPad.CompanyCode.Value & " " & actionPad.Code.Value
        End If
        Return success
    End Function

    ''' <summary>
    ''' The row is deleted first and the XML file only for system pads; a missing file counts as
    ''' success, so a system pad with no exported file still deletes cleanly.
    ''' </summary>
    Public Function Delete(ByVal actionPad As GData.GActionPad, ByVal commit As Boolean) As Boolean
        Dim success As Boolean
        success = True

        Dim SQLText As String
        SQLText = " DELETE FROM ActionPad "
        SQLText = SQLText & " WHERE CompanyCode" & actionPad.CompanyCode.VBtoSQLEgal()
        SQLText = SQLText & " AND Code" & actionPad.Code.VBtoSQLEgal()

        If commit Then success = GGlobal.MDB.BeginTransaction()
        If success Then success = GGlobal.MDB.ExecuteQuery(SQLText)

        If success AndAlso actionPad.IsSystem.Value Then
            success = DeleteXMLFile(actionPad)
        End If

        If commit Then GGlobal.MDB.EndTransaction(success)
        If Not success Then
            GGlobal.GDI.Error.Class = "GMActionPad"
            GGlobal.GDI.Error.Method = "DeleteActionPad"
            GGlobal.GDI.Error.Info = actionPad.CompanyCode.Value & " " & actionPad.Code.Value
        End If
        Return success
    End Function

    Public Function Update(ByVal actionPad As GData.GActionPad, ByVal commit As Boolean) As Boolean
        Return Update(actionPad, commit, True)
    End Function

    ''' <summary>
    ''' If no row exists yet, this goes through the public AddNew, which exports the XML file for
    ''' system pads whatever withFileSave says. Otherwise the UPDATE and export follow the same
    ''' transaction pattern as AddNew.
    ''' </summary>
    Private Function Update(ByVal actionPad As GData.GActionPad, ByVal commit As Boolean, ByVal withFileSave As Boolean) As Boolean
        Dim success As Boolean
        Dim SQLText As String
        success = True

        Dim readActionPad As New GData.GActionPad
        If Not Find(actionPad.CompanyCode, actionPad.Code, readActionPad) Then
            success = Me.AddNew(actionPad, commit)
        Else
            SQLText = " UPDATE ActionPad SET "
            SQLText = SQLText & " Label" & actionPad.Label.VBtoSQLEgal()
            ' The boolean literal depends on the database type, so BaseType must be passed as in
            ' AddNew and InitActionPad.
            SQLText = SQLText & ", IsSystem = " & actionPad.IsSystem.VBtoSQL(GGlobal.MDB.BaseType())
            SQLText = SQLText & ", XMLDescription" & GBasic.GBString.VBtoSQLEgal(actionPad.XMLDescriptionInternal)
            SQLText = SQLText & ", ExternalRef=" & actionPad.ExternalRef.VBtoSQL
            SQLText = SQLText & " WHERE CompanyCode" & actionPad.CompanyCode.VBtoSQLEgal()
            SQLText = SQLText & " AND Code" & actionPad.Code.VBtoSQLEgal()

            If commit Then success = GGlobal.MDB.BeginTransaction()
            If success Then success = GGlobal.MDB.ExecuteQuery(SQLText)

            If success AndAlso actionPad.IsSystem.Value Then
                If withFileSave Then
                    success = ExportToXMLFile(actionPad)
                End If
            End If

            If commit Then GGlobal.MDB.EndTransaction(success)
        End If
        If Not success Then
            GGlobal.GDI.Error.Class = "GMActionPad"
            GGlobal.GDI.Error.Method = "UpdateActionPad"
            GGlobal.GDI.Error.Info = actionPad.CompanyCode.Value & " " & actionPad.Code.Value
        End If
        Return success
    End Function

    ''' <summary>
    ''' Succeeds only when exactly one row matches; zero or several rows return False and leave
    ''' actionPad untouched.
    ''' </summary>
    Public Function Find(ByVal companyCode As GBasic.GBString, ByVal code As GBasic.GBString, ByRef actionPad As GData.GActionPad) As Boolean
        Dim result As GBasic.GMDBResultSet = Nothing
        Dim SQLText As String
        Dim nbRec As Integer
        Find = True

        SQLText = " SELECT * FROM ActionPad"
        SQLText = SQLText & " WHERE CompanyCode" & companyCode.VBtoSQLEgal()
        SQLText = SQLText & " AND Code" & code.VBtoSQLEgal()

        Find = GGlobal.MDB.ExecuteQueryWithResult(SQLText, result, nbRec)

        If Find AndAlso nbRec = 1 Then
            InitActionPad(result, actionPad)
        Else
            ' Covers both a query that returned no rows and one that returned more than one.
            If nbRec <> 1 Then
                Find = False
            End If
        End If

        If result IsNot Nothing Then result.Close()

    End Function

    ''' <summary>
    ''' Returns Nothing when the query fails, otherwise a collection that may be empty; callers must
    ''' tell the two apart.
    ''' </summary>
    Public Function FindByExternalRef(ByVal externalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GData.GActionPad)
        FindByExternalRef = Nothing
        Dim result As GBasic.GMDBResultSet = Nothing
        Dim SQLText As String
        Dim nbRec As Integer
        Dim success As Boolean
        success = True

        SQLText = " SELECT * FROM ActionPad WHERE ExternalRef" + externalRef.VBtoSQLEgal()

        success = GGlobal.MDB.ExecuteQueryWithResult(SQLText, result, nbRec)

        If success Then
            FindByExternalRef = New GBasic.GGenericCollection(Of GData.GActionPad)
            While Not result.EOF
                Dim actionPad As New GData.GActionPad
                InitActionPad(result, actionPad)
                FindByExternalRef.Add(actionPad)
                result.MoveNext()
            End While
        End If

        If result IsNot Nothing Then result.Close()

    End Function

    ''' <summary>
    ''' Copies six columns into an existing pad; IsSystem conversion depends on MDB.BaseType, and
    ''' XMLDescription goes through ConvertFromSQL rather than SQLToVB.
    ''' </summary>
    Private Sub InitActionPad(ByVal result As GBasic.GMDBResultSet, ByRef actionPad As GData.GActionPad)
        actionPad.IsSystem.SQLToVB(result.rdoColumns("IsSystem").Value, GGlobal.MDB.BaseType)
        actionPad.XMLDescriptionInternal = GBasic.GBString.ConvertFromSQL(result.rdoColumns("XMLDescription").Value)
        actionPad.Label.SQLToVB(result.rdoColumns("Label").Value)
        actionPad.Code.SQLToVB(result.rdoColumns("Code").Value)
        actionPad.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode").Value)
        actionPad.ExternalRef.SQLToVB(result.rdoColumns("ExternalRef").Value)
    End Sub

    ''' <summary>
    ''' Appends to the list it receives and creates one only when it is Nothing, so reusing a list
    ''' across calls accumulates pads. The Finally block closes the result set even if reading
    ''' throws.
    ''' </summary>
    Public Function FindAll(ByVal companyCode As GBasic.GBString, ByRef actionPads As List(Of GData.GActionPad)) As Boolean
        Dim result As GBasic.GMDBResultSet = Nothing
        Dim SQLText As String
        Dim success As Boolean
        success = True

        If actionPads Is Nothing Then
            actionPads = New List(Of GData.GActionPad)
        End If

        Try
            SQLText = " SELECT * FROM ActionPad"
            SQLText = SQLText & " WHERE CompanyCode" & companyCode.VBtoSQLEgal()

            success = GGlobal.MDB.ExecuteQueryWithResultNoNbr(SQLText, result)

            If success Then
                While Not result.EOF
                    Dim actionPad As New GData.GActionPad
                    InitActionPad(result, actionPad)
                    actionPads.Add(actionPad)
                    result.MoveNext()
                End While
            End If

            Return success
        Finally
            If result IsNot Nothing Then result.Close()
        End Try

    End Function

    ''' <summary>
    ''' Writes to G7Path\Model\ActionPad\&lt;Code&gt;.xml, overwriting any existing file; a pad with
    ''' Code "Sales" goes to Sales.xml. On any exception the message and path are recorded and False
    ''' is returned.
    ''' </summary>
    Private Function ExportToXMLFile(ByVal actionPad As GData.GActionPad) As Boolean
        Dim exportFilePath As String = System.IO.Path.Combine(System.IO.Path.Combine(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path, "Model"), "ActionPad")
        exportFilePath = System.IO.Path.Combine(exportFilePath, actionPad.Code.Value + ".xml")

        Try
            System.IO.File.WriteAllText(exportFilePath, actionPad.XMLDescriptionInternal)
        Catch GEx As System.Exception
            GGlobal.GDI.Error.InitWithString(GEx.Message & vbCrLf & exportFilePath, GBasic.GDeclaration.EErrorLevel.ELError, "GMActionPad", "ExportToXMLFile", actionPad.CompanyCode.Value & " " & actionPad.Code.Value)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Builds the same path as ExportToXMLFile so the two stay paired; clearing the attributes
    ''' first lets read-only or hidden files be deleted too.
    ''' </summary>
    Private Function DeleteXMLFile(ByVal actionPad As GData.GActionPad) As Boolean
        Dim exportFilePath As String = System.IO.Path.Combine(System.IO.Path.Combine(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path, "Model"), "ActionPad")
        exportFilePath = System.IO.Path.Combine(exportFilePath, actionPad.Code.Value + ".xml")
        If System.IO.File.Exists(exportFilePath) Then
            Try
                'Changing to Normal file attributes as it avoids an exception in case of hidden or read only files
                System.IO.File.SetAttributes(exportFilePath, System.IO.FileAttributes.Normal)
                System.IO.File.Delete(exportFilePath)
            Catch GEx As System.Exception
                GGlobal.GDI.Error.InitWithString(GEx.Message & vbCrLf & exportFilePath, GBasic.GDeclaration.EErrorLevel.ELError, "GMActionPad", "DeleteXMLFile", actionPad.CompanyCode.Value & " " & actionPad.Code.Value)
                Return False
            End Try
        End If
        Return True
    End Function

    ''' <summary>
    ''' Passing the model folder makes folderPath equal GFPath in the import, so every imported pad
    ''' becomes a system pad.
    ''' </summary>
    Public Function ImportFromModelForCompany(ByVal companyCode As GBasic.GBString) As Boolean
        Dim modelFolder As String
        modelFolder = System.IO.Path.Combine(System.IO.Path.Combine(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path, "Model"), "ActionPad")

        Return ImportFromFolderForCompany(modelFolder, companyCode)
    End Function

    ''' <summary>
    ''' Each .xml file becomes one pad whose Code and Label are the file name without extension, so
    ''' "Sales.xml" gives Code "Sales". IsSystem is True only when folderPath is exactly the same
    ''' string as the model path, so a differently spelled path to the same folder imports
    ''' non-system pads. Because withFileSave is the negation of IsSystem, no import writes an XML
    ''' file.
    ''' </summary>
    Public Function ImportFromFolderForCompany(ByVal folderPath As String, ByVal companyCode As GBasic.GBString) As Boolean
        Dim GFPath As String = System.IO.Path.Combine(System.IO.Path.Combine(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path, "Model"), "ActionPad")
        Dim files() As String = Nothing

        Try
            files = System.IO.Directory.GetFiles(folderPath, "*.xml")
        Catch ex As Exception
            GGlobal.GDI.Error.InitWithString(ex.Message, GBasic.GDeclaration.EErrorLevel.ELError, "GMActionPad", "ImportFromFolder", folderPath)
            Return False
        End Try

        Dim success As Boolean = True

        ' Each file is written in its own transaction, and success is combined with a
        ' non-short-circuit And, so later files are still imported after a failure but the overall
        ' result stays False.
        For Each fileName As String In files
            Dim actionPad = New GData.GActionPad
            actionPad.CompanyCode.Value = companyCode.Value
            actionPad.Code.Value = System.IO.Path.GetFileNameWithoutExtension(fileName)
            actionPad.Label.Value = System.IO.Path.GetFileNameWithoutExtension(fileName)
            actionPad.XMLDescriptionInternal = System.IO.File.ReadAllText(fileName)
            actionPad.IsSystem.Value = folderPath = GFPath ' files from model are considered system files

            ' The new pad here only tests existence; Update then repeats the lookup, so the
            ' add-new fallback inside Update is not reached on this path.
            If Find(actionPad.CompanyCode, actionPad.Code, New GData.GActionPad) Then
                success = success And Update(actionPad, True, Not actionPad.IsSystem.Value)
            Else
                success = success And AddNew(actionPad, True, Not actionPad.IsSystem.Value)
            End If
        Next

        Return success

    End Function

End Class
