' Keeps translated labels in the LocalizedLabel table, one row per company, code, unit, language
' and type. Lookups return either one label or every language of a key. Writes insert one label or
' delete a key's labels in wider or narrower sets, each using the same pattern of an optional own
' transaction plus error details in GDI.Error. UpdateMainLabelsFromLocalized works the other way:
' it reads all labels of one language and writes them into the label field of the companies,
' customer types, list items and other objects they refer to, while GetLanguagesInUse reports
' which languages have labels at all.
Imports GBasic

Module MLocalizedLabel

    ''' <summary>
    ''' Looks up one label by the full key of company, code, unit, language and type. Label must
    ''' already be an instance, because on success only its Language and Label fields are set.
    ''' </summary>
    Public Function Find(ByVal CompanyCode As GBasic.GBString, _
      ByVal Code As GBasic.GBString, _
      ByVal Unit As Integer, _
      ByVal Language As GDeclaration.EListLanguage, _
      ByVal [Type] As GDeclaration.ELocalizationObjectType, _
      ByRef Label As GLabelView) As Boolean

        Dim o_Result As GBasic.GMDBResultSet = Nothing
        Dim mo_SQLQuery As String
        Dim i_Nbr As Integer

        Find = True
        mo_SQLQuery = "SELECT Label"
        mo_SQLQuery = mo_SQLQuery & " FROM LocalizedLabel"
        mo_SQLQuery = mo_SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
        mo_SQLQuery = mo_SQLQuery & " AND Code" & Code.VBtoSQLEgal()
        mo_SQLQuery = mo_SQLQuery & " AND Unit=" & CStr(Unit)
        mo_SQLQuery = mo_SQLQuery & " AND Language=" & CStr(Language)
        mo_SQLQuery = mo_SQLQuery & " AND Type=" & CStr([Type])
        Find = MDB.ExecuteQueryWithResult(mo_SQLQuery, o_Result, i_Nbr)

        ' A query that runs but matches zero rows or more than one is recorded as a warning
        ' through InitWithString, with the key in the info text. For example, company C1, code X
        ' and unit 3 appear as C1-X-3 followed by the language in brackets.
        If Find Then
            If i_Nbr <> 1 Then
                GDI.Error.InitWithString( _
                    "LocalizedLabel not found", _
                    GBasic.GDeclaration.EErrorLevel.EErrorWarning, _
                    "GMLocalizedLabel", _
                    "FindLocalizedLabel", _
                    CompanyCode.Value & "-" & Code.Value & "-" & CStr(Unit) & " [" & Str(Language) & "]", _
                    "", _
                    0, _
                    "")
                Find = False
            Else
                Label.Language = Language
                Label.Label = GBasic.GBString.ConvertFromSQL(o_Result.rdoColumns("Label").Value)

            End If
            ' The result set is closed inside this branch, once the row has been read or the
            ' warning recorded.
            o_Result.Close()
        End If

    End Function

    ''' <summary>
    ''' Returns the label in each language for one company, code, unit and type, sorted by the
    ''' numeric Language value. Nothing means the query itself failed, while a query with no
    ''' matching rows gives an empty array, so callers can tell the two cases apart.
    ''' </summary>
    Public Function FindAll(ByVal CompanyCode As GBasic.GBString, _
     ByVal Code As GBasic.GBString, _
     ByVal Unit As Integer, _
     ByVal [Type] As GDeclaration.ELocalizationObjectType) As GLabelView()

        Dim o_Result As GBasic.GMDBResultSet = Nothing
        Dim mo_SQLQuery As String
        Dim i_Nbr As Integer

        mo_SQLQuery = "SELECT Label, Language"
        mo_SQLQuery = mo_SQLQuery & " FROM LocalizedLabel"
        mo_SQLQuery = mo_SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
        mo_SQLQuery = mo_SQLQuery & " AND Code" & Code.VBtoSQLEgal()
        mo_SQLQuery = mo_SQLQuery & " AND Unit=" & CStr(Unit)
        mo_SQLQuery = mo_SQLQuery & " AND Type=" & CStr([Type])
        mo_SQLQuery = mo_SQLQuery & " ORDER BY Language"
        If Not GGlobal.MDB.ExecuteQueryWithResult(mo_SQLQuery, o_Result, i_Nbr) Then
            Return Nothing
        Else
            Dim labelViews As New List(Of GLabelView)
            While Not o_Result.EOF()
                Dim label As String = _
                    GBasic.GBString.ConvertFromSQL(o_Result.rdoColumns("Label").Value)
                Dim d_Language As GDeclaration.EListLanguage = _
                    CType(o_Result.rdoColumns("Language").Value, GDeclaration.EListLanguage)
                labelViews.Add(New GLabelView(label, d_Language))
                o_Result.MoveNext()
            End While
            o_Result.Close()
            Return labelViews.ToArray()
        End If
    End Function


    ''' <summary>
    ''' Inserts one label for the language carried by LabelView. The label text is a plain String,
    ''' so it is quoted through the shared GBString.VBtoSQL rather than an instance method.
    ''' </summary>
    Public Function AddNew(ByVal CompanyCode As GBasic.GBString, _
      ByVal Code As GBasic.GBString, _
      ByVal Unit As Integer, _
      ByVal LabelView As GLabelView, _
      ByVal [Type] As GDeclaration.ELocalizationObjectType, _
      ByVal GCommit As Boolean) As Boolean

        Dim mo_SQLQuery As String

        AddNew = True
        mo_SQLQuery = "INSERT INTO LocalizedLabel (CompanyCode, Code, Unit, Language, Type, Label)"
        mo_SQLQuery = mo_SQLQuery & " VALUES (" & CompanyCode.VBtoSQL()
        mo_SQLQuery = mo_SQLQuery & "," & Code.VBtoSQL()
        mo_SQLQuery = mo_SQLQuery & "," & CStr(Unit)
        mo_SQLQuery = mo_SQLQuery & "," & CStr(LabelView.Language)
        mo_SQLQuery = mo_SQLQuery & "," & CStr([Type])
        mo_SQLQuery = mo_SQLQuery & "," & GBasic.GBString.VBtoSQL(LabelView.Label)
        mo_SQLQuery = mo_SQLQuery & ")"
        ' GCommit works as in the delete methods: a transaction is opened when asked, the
        ' statement runs only after a successful open, and the outcome is passed to
        ' EndTransaction.
        If GCommit Then
            AddNew = GGlobal.MDB.BeginTransaction()
        End If
        If AddNew Then
            AddNew = GGlobal.MDB.ExecuteQuery(mo_SQLQuery)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(AddNew)
        End If

        ' The info reads company-code-unit followed by the language in brackets. String.Format
        ' calls ToString on the enum, so the language appears under its member name rather than
        ' its number.
        If Not AddNew Then
            GGlobal.GDI.Error.Class = "GMLocalizedLabel"
            GGlobal.GDI.Error.Method = "AddNewLocalizedLabel"
            GGlobal.GDI.Error.Info = _
                String.Format("{0}-{1}-{2} [{3}]", _
                CompanyCode.Value, _
                Code.Value, _
                Unit, _
                LabelView.Language)
        End If

    End Function

    ''' <summary>
    ''' Language is not in the WHERE clause, so this removes the labels of one company, code, unit
    ''' and type in every language at once. For example, code X with unit 2 loses all its
    ''' translations of that type together.
    ''' </summary>
    Public Function DeleteAll(ByVal CompanyCode As GBasic.GBString, _
     ByVal Code As GBasic.GBString, _
     ByVal Unit As Integer, _
     ByVal [Type] As GDeclaration.ELocalizationObjectType, _
     ByVal GCommit As Boolean) As Boolean

        Dim mo_SQLQuery As String

        DeleteAll = True
        mo_SQLQuery = "DELETE FROM LocalizedLabel"
        mo_SQLQuery = mo_SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
        mo_SQLQuery = mo_SQLQuery & " AND Code" & Code.VBtoSQLEgal()
        mo_SQLQuery = mo_SQLQuery & " AND Unit=" & CStr(Unit)
        mo_SQLQuery = mo_SQLQuery & " AND Type=" & CStr([Type])
        If GCommit Then
            DeleteAll = GGlobal.MDB.BeginTransaction()
        End If
        If DeleteAll Then
            DeleteAll = GGlobal.MDB.ExecuteQuery(mo_SQLQuery)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(DeleteAll)
        End If
        If Not DeleteAll Then
            GGlobal.GDI.Error.Class = "GMLocalizedLabel"
            GGlobal.GDI.Error.Method = "DeleteAllLocalizedLabels"
            GGlobal.GDI.Error.Info = String.Format("{0}-{1}-{2}", _
                CompanyCode.Value, _
                Code.Value, _
                Unit)
        End If
    End Function

    ''' <summary>
    ''' Narrows the delete to a single language. The error info still shows only company, code and
    ''' unit, so the language is not recorded there.
    ''' </summary>
    Public Function DeleteAll(ByVal CompanyCode As GBasic.GBString, _
     ByVal Code As GBasic.GBString, _
     ByVal Unit As Integer, _
     ByVal [Type] As GDeclaration.ELocalizationObjectType, _
     ByVal Language As GDeclaration.EListLanguage, _
     ByVal GCommit As Boolean) As Boolean

        Dim mo_SQLQuery As String

        DeleteAll = True
        mo_SQLQuery = "DELETE FROM LocalizedLabel"
        mo_SQLQuery = mo_SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
        mo_SQLQuery = mo_SQLQuery & " AND Code" & Code.VBtoSQLEgal()
        mo_SQLQuery = mo_SQLQuery & " AND Unit=" & CStr(Unit)
        mo_SQLQuery = mo_SQLQuery & " AND Type=" & CStr([Type])
        mo_SQLQuery = mo_SQLQuery & " AND Language=" & CStr(Language)
        If GCommit Then
            DeleteAll = GGlobal.MDB.BeginTransaction()
        End If
        If DeleteAll Then
            DeleteAll = GGlobal.MDB.ExecuteQuery(mo_SQLQuery)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(DeleteAll)
        End If
        If Not DeleteAll Then
            GGlobal.GDI.Error.Class = "GMLocalizedLabel"
            GGlobal.GDI.Error.Method = "DeleteAllLocalizedLabels"
            GGlobal.GDI.Error.Info = String.Format("{0}-{1}-{2}", _
                CompanyCode.Value, _
                Code.Value, _
                Unit)
        End If
    End Function

    ''' <summary>
    ''' Unit is left out of the WHERE clause, so rows for every unit of this code and type are
    ''' removed. The error info writes 0 in the unit position, as in C1-X-0.
    ''' </summary>
    Public Function DeleteAll(ByVal CompanyCode As GBasic.GBString, _
     ByVal Code As GBasic.GBString, _
     ByVal [Type] As GDeclaration.ELocalizationObjectType, _
     ByVal GCommit As Boolean) As Boolean

        Dim mo_SQLQuery As String

        DeleteAll = True
        mo_SQLQuery = "DELETE FROM LocalizedLabel"
        mo_SQLQuery = mo_SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
        mo_SQLQuery = mo_SQLQuery & " AND Code" & Code.VBtoSQLEgal()
        mo_SQLQuery = mo_SQLQuery & " AND Type=" & CStr([Type])
        If GCommit Then
            DeleteAll = GGlobal.MDB.BeginTransaction()
        End If
        If DeleteAll Then
            DeleteAll = GGlobal.MDB.ExecuteQuery(mo_SQLQuery)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(DeleteAll)
        End If
        If Not DeleteAll Then
            GGlobal.GDI.Error.Class = "GMLocalizedLabel"
            GGlobal.GDI.Error.Method = "DeleteAllLocalizedLabels"
            GGlobal.GDI.Error.Info = String.Format("{0}-{1}-{2}", _
                CompanyCode.Value, _
                Code.Value, _
                0)
        End If
    End Function

    ''' <summary>
    ''' Copies every stored label of one language into the main label field of the object each row
    ''' refers to, choosing the finder and object class by the row's Type. Rows whose object cannot
    ''' be found, or whose Type matches no case below, are skipped without error. The first Update
    ''' that fails closes the result set and returns False, so later rows are not processed.
    ''' </summary>
    Public Function UpdateMainLabelsFromLocalized(ByVal language As GDeclaration.EListLanguage) As Boolean

        Dim o_Result As GBasic.GMDBResultSet = Nothing
        Dim mo_SQLQuery As String
        Dim i_Nbr As Integer

        mo_SQLQuery = "SELECT * FROM LocalizedLabel WHERE Language=" & _
            CInt(language)

        If Not GGlobal.MDB.ExecuteQueryWithResult(mo_SQLQuery, o_Result, i_Nbr) Then
            Return False
        End If

        While Not o_Result.EOF()

            ' The key columns of each row are read into fresh values here. CompanyCode and Code
            ' are wrapped in GBString because the GDI finders take that type.
            Dim companyCode As New GBasic.GBString(
                GBasic.GBString.ConvertFromSQL(o_Result.rdoColumns("CompanyCode").Value)
            )
            Dim code As New GBasic.GBString(
                GBasic.GBString.ConvertFromSQL(o_Result.rdoColumns("Code").Value)
            )
            Dim unit As Integer = CInt(o_Result.rdoColumns("Unit").Value)
            Dim [type] As GDeclaration.ELocalizationObjectType = CType(
                o_Result.rdoColumns("Type").Value,
                GDeclaration.ELocalizationObjectType
            )
            Dim label As String = GBasic.GBString.ConvertFromSQL(
                o_Result.rdoColumns("Label").Value
            )

            ' Unit is used only by the ETicket and EValidity lookups. The other types are found by
            ' company and code, and ECompany by company alone.
            Select Case [type]

                Case GDeclaration.ELocalizationObjectType.ECompany
                    Dim company As New GCompany
                    If GGlobal.GDI.FindCompany(companyCode, company) Then
                        company.Name.Value = label
                        ' Each object is saved right after its label changes, before the next row
                        ' is read.
                        If Not company.Update(True) Then
                            o_Result.Close()
                            Return False
                        End If
                    End If

                Case GDeclaration.ELocalizationObjectType.ECustomerType
                    Dim customerType As New GCustomerType
                    If GGlobal.GDI.FindCustomerType(companyCode, code, customerType) Then
                        customerType.Label.Value = label
                        If Not customerType.Update(True) Then
                            o_Result.Close()
                            Return False
                        End If
                    End If

                Case GDeclaration.ELocalizationObjectType.EInfoListItem

                    ' The localized code holds a list code and an item code together.
                    ' LocalizedCodeToInfoListCode is relied on to split code.Value into the Value
                    ' properties of these two new strings before the lookup.
                    Dim listCode As New GBasic.GBString()
                    Dim itemCode As New GBasic.GBString()
                    GInfoListItem.LocalizedCodeToInfoListCode(
                        code.Value, listCode.Value, itemCode.Value
                    )

                    Dim infoListItem As New GInfoListItem()
                    If GGlobal.GDI.FindInfoListItem(
                        companyCode, listCode, itemCode, infoListItem
                    ) Then
                        infoListItem.Label.Value = label
                        If Not infoListItem.Update(True) Then
                            o_Result.Close()
                            Return False
                        End If
                    End If

                Case GDeclaration.ELocalizationObjectType.EMoreInfo
                    Dim moreInfo As New GMoreInfo
                    If GGlobal.GDI.FindMoreInfo(
                        companyCode, code, moreInfo
                    ) Then
                        moreInfo.Label.Value = label
                        If Not moreInfo.Update(True) Then
                            o_Result.Close()
                            Return False
                        End If
                    End If

                Case GDeclaration.ELocalizationObjectType.EPriceGroup
                    Dim priceGroup As New GPriceGroup
                    If GGlobal.GDI.FindPriceGroup(
                        companyCode, code, priceGroup
                    ) Then
                        priceGroup.Label.Value = label
                        If Not priceGroup.Update(True) Then
                            o_Result.Close()
                            Return False
                        End If
                    End If

                Case GDeclaration.ELocalizationObjectType.EProductType
                    Dim productType As New GProductType
                    If GGlobal.GDI.FindProductType(
                        companyCode, code, productType
                    ) Then
                        productType.Label.Value = label
                        If Not productType.Update(True) Then
                            o_Result.Close()
                            Return False
                        End If
                    End If

                Case GDeclaration.ELocalizationObjectType.ETicket
                    Dim ticket As New GTicket
                    ' CShort narrows the Integer unit for FindTicket, so a unit outside the Short
                    ' range raises an OverflowException at this point.
                    If GGlobal.GDI.FindTicket(
                        companyCode, code, CShort(unit), ticket
                    ) Then
                        ticket.Label.Value = label
                        If Not ticket.Update(True) Then
                            o_Result.Close()
                            Return False
                        End If
                    End If

                Case GDeclaration.ELocalizationObjectType.EUnit
                    Dim unitObject As New GUnit
                    If GGlobal.GDI.FindUnit(
                        companyCode, code, unitObject
                    ) Then
                        unitObject.Label.Value = label
                        If Not unitObject.Update(True) Then
                            o_Result.Close()
                            Return False
                        End If
                    End If

                Case GDeclaration.ELocalizationObjectType.EValidity
                    Dim validity As New GValidity
                    If GGlobal.GDI.FindValidity(
                        companyCode, code, unit, validity
                    ) Then
                        validity.Label.Value = label
                        If Not validity.Update(True) Then
                            o_Result.Close()
                            Return False
                        End If
                    End If

            End Select

            o_Result.MoveNext()
        End While

        o_Result.Close()
        Return True
    End Function

    ''' <summary>
    ''' Lists each language that has at least one stored label. DISTINCT keeps every language once
    ''' however many labels use it, and with no ORDER BY the order is whatever the database returns.
    ''' Nothing means the query failed, while an empty table gives an empty array.
    ''' </summary>
    Public Function GetLanguagesInUse() As GDeclaration.EListLanguage()
        Dim mo_SQLQuery As String = _
            "SELECT DISTINCT Language FROM LocalizedLabel"
        Dim o_Result As GBasic.GMDBResultSet = Nothing
        Dim i_Nbr As Integer

        If Not GGlobal.MDB.ExecuteQueryWithResult(mo_SQLQuery, o_Result, i_Nbr) Then
            Return Nothing
        End If

        Dim languages As New List(Of GDeclaration.EListLanguage)

        While Not o_Result.EOF

            Dim language As GDeclaration.EListLanguage = CType( _
                o_Result.rdoColumns("Language").Value, _
                GDeclaration.EListLanguage _
            )
            languages.Add(language)

            o_Result.MoveNext()
        End While

        o_Result.Close()
        Return languages.ToArray()
    End Function

End Module
