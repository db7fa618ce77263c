' Holds a validity record keyed by company code, code and a numeric usage, with a label, an
' external reference and a sort order. It passes add, update and delete straight to
' GGlobal.MTicket with no local validation. Localized labels are stored through MLocalizedLabel
' under the same three-part key with the EValidity object type. FindBestLabel takes a label from
' the expected language, then the default language, then the validity's own Label. ToString
' formats code, usage and label according to the company's presentation setting.
Option Strict On

Public Class GValidity

    Public CompanyCode As New Global.GBasic.GBString
    Public Code As New Global.GBasic.GBString
    ''' <summary>
    ''' Part of the key together with CompanyCode and Code; it is stored as Integer but passed to
    ''' the label lookups as Short.
    ''' </summary>
    Public Usage As Integer
    Public Label As New Global.GBasic.GBString
    Public ExternalRef As New GBasic.GBString
    Private mvarSortOrder As Long

    Public Property SortOrder() As Long
        Get
            Return Me.mvarSortOrder
        End Get
        Set(ByVal Value As Long)
            Me.mvarSortOrder = Value
        End Set
    End Property

    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GValidity)
        Return GGlobal.MTicket.FindValidityByExternalRef(ExternalRef)
    End Function

    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        ' No mandatory-field check is done here, unlike GUnit; the result is whatever
        ' MTicket.AddNewValidity returns.
        Return GGlobal.MTicket.AddNewValidity(Me, GCommit)
    End Function

    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MTicket.DeleteValidity(Me, GCommit)
    End Function

    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MTicket.UpdateValidity(Me, GCommit)
    End Function

    Public Function GetAllTickets() As GCollectionGTicket
        Return GGlobal.MTicket.GetAllTicketsFromCategory(Me)
    End Function

    Public Function DeleteLocalizedLabels(ByVal GCommit As Boolean) As Boolean
        Return MLocalizedLabel.DeleteAll(Me.CompanyCode, Me.Code, Me.Usage, Global.GData.GDeclaration.ELocalizationObjectType.EValidity, GCommit)
    End Function

    Public Function DeleteLocalizedLabel(ByVal Language As GDeclaration.EListLanguage, ByVal GCommit As Boolean) As Boolean
        Return MLocalizedLabel.DeleteAll(Me.CompanyCode, Me.Code, Me.Usage, Global.GData.GDeclaration.ELocalizationObjectType.EValidity, Language, GCommit)
    End Function

    Public Function AddNewLocalizedLabel(ByVal LabelView As GLabelView, ByVal GCommit As Boolean) As Boolean
        Return MLocalizedLabel.AddNew(Me.CompanyCode, Me.Code, Me.Usage, LabelView, Global.GData.GDeclaration.ELocalizationObjectType.EValidity, GCommit)
    End Function

    Public Shared Function FindBestLabel(ByVal CompanyCode As Global.GBasic.GBString, ByVal Code As Global.GBasic.GBString, ByVal Usage As Short, ByVal ExpectedLanguage As Global.GData.GDeclaration.EListLanguage, ByRef Label As GLabelView) As Boolean
        Dim AValidity As New GValidity

        ' Same order as GUnit.FindBestLabel: expected language, then default language, then the
        ' record found by GDI.FindValidity, whose Label is copied into the caller's Label with the
        ' default language.
        If FindBestLocalizedLabel(CompanyCode, Code, Usage, ExpectedLanguage, Label) Then Return True
        If GGlobal.GDI.FindValidity(CompanyCode, Code, Usage, AValidity) Then
            Label.Label = AValidity.Label.Value
            Label.Language = GGlobal.GDI.DefaultLanguage
            Return True
        End If
        Return False
    End Function

    Public Shared Function FindBestLabel(ByVal Validity As GValidity, ByVal ExpectedLanguage As Global.GData.GDeclaration.EListLanguage) As GLabelView
        Dim Label As New GLabelView
        ' CShort raises an OverflowException when Usage is outside -32768 to 32767, because the
        ' lookups take a Short.
        If Not FindBestLocalizedLabel(Validity.CompanyCode, Validity.Code, CShort(Validity.Usage), ExpectedLanguage, Label) Then
            Label.Label = Validity.Label.Value
            Label.Language = GGlobal.GDI.DefaultLanguage
        End If
        Return Label
    End Function

    Private Shared Function FindBestLocalizedLabel(ByVal CompanyCode As Global.GBasic.GBString, ByVal Code As Global.GBasic.GBString, ByVal Usage As Short, ByVal ExpectedLanguage As Global.GData.GDeclaration.EListLanguage, ByRef Label As GLabelView) As Boolean
        If FindValidityLabel(CompanyCode, Code, Usage, ExpectedLanguage, Label) Then Return True
        ' The second query runs only when the expected language differs from the default.
        If ExpectedLanguage <> GGlobal.GDI.DefaultLanguage Then
            If FindValidityLabel(CompanyCode, Code, Usage, GGlobal.GDI.DefaultLanguage, Label) Then Return True
        End If
        Return False
    End Function

    Public Shared Function FindValidityLabel(ByVal CompanyCode As Global.GBasic.GBString, ByVal Code As Global.GBasic.GBString, ByVal Usage As Short, ByVal Language As Global.GData.GDeclaration.EListLanguage, ByRef Label As GLabelView) As Boolean
        Return MLocalizedLabel.Find(CompanyCode, Code, Usage, Language, Global.GData.GDeclaration.ELocalizationObjectType.EValidity, Label)
    End Function

    Public Shared Function FindAllLabels(ByVal CompanyCode As Global.GBasic.GBString, ByVal Code As Global.GBasic.GBString, ByVal Usage As Short) As GLabelView()
        Return MLocalizedLabel.FindAll(CompanyCode, Code, Usage, Global.GData.GDeclaration.ELocalizationObjectType.EValidity)
    End Function

    Public Overrides Function ToString() As String
        ' The format depends on the company's presentation setting for the validity category. For
        ' example, with Code "A", Usage 2 and Label "Adult", ERName gives "Adult", ERCodeName
        ' gives "A2 Adult" (code and usage joined with no space), and ERNameCode gives "Adult
        ' (A2)".
        Dim AValidity As GDataPresentation = GDataProxy.GetDataPresentation(Me.CompanyCode.Value, GDeclaration.EDataType.EDTValidityCategory)
        If AValidity IsNot Nothing Then
            Select Case AValidity.Representation
                Case GDeclaration.ERepresentation.ERName
                    Return Me.Label.Value
                Case GDeclaration.ERepresentation.ERCodeName
                    Return Me.Code.Value & CStr(Me.Usage) & " " & Me.Label.Value
                Case GDeclaration.ERepresentation.ERNameCode
                    Return Me.Label.Value & " (" & Me.Code.Value & CStr(Me.Usage) & ")"
            End Select
        End If
        ' Reached when the company has no presentation entry or uses another representation;
        ' Object.ToString returns the type name.
        Return MyBase.ToString()
    End Function
End Class
