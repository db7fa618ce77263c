''' <summary>Class used to define parameterized Data Presentation for the application</summary>
''' <remarks>Data Presentation parameters can be used directly in the GBase layer. At the UI (GUI, GWeb or Service) layer
''' an associated "View" class should be implemented in order to display data elements according to their particular representation.
''' For example, By default, Data has a code and a Name associated, however, specific description may be expected in specific situations
''' like a description rather than the Code which may become cumbersome to the user</remarks>
''' <example>
''' Dim lDataPres as New GDataPresentation
''' lDataPres.CompanyCode.Value = "XYZ"
''' lDataPres.DataType = GDeclaration.EDataType.EDTPaymentMode
''' lDataPres.Representation = GDeclaration.ERepresentation.ERNAME
''' lDataPres.AddNew(False)
''' </example>
Public Class GDataPresentation
    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGDataPresentation
    ''' <summary>
    ''' Created inline so that Validate can read CompanyCode.Value on a fresh instance without a
    ''' null reference.
    ''' </summary>
    Private _companyCode As New GBasic.GBString
    Private _dataType As GDeclaration.EDataType
    Private _representation As GDeclaration.ERepresentation
    Private _sortOrder As GBasic.GDeclaration.ESortOrder

    ''' <summary>Required</summary>
    Public Property CompanyCode() As GBasic.GBString
        Get
            Return _companyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            _companyCode = Value
        End Set
    End Property

    ''' <summary>Defines representation of specified data type 
    ''' (E.g. Event Type "EventTypeCode")</summary>
    Public Property DataType() As GDeclaration.EDataType
        Get
            Return _dataType
        End Get
        Set(ByVal Value As GDeclaration.EDataType)
            _dataType = Value
        End Set
    End Property

    ''' <summary>Defines representation mode of the specified Datatype 
    ''' (E.g. ERCode for Customer Categories)</summary>
    Public Property Representation() As GDeclaration.ERepresentation
        Get
            Return _representation
        End Get
        Set(ByVal Value As GDeclaration.ERepresentation)
            _representation = Value
        End Set
    End Property

    Public Property SortOrder() As GBasic.GDeclaration.ESortOrder
        Get
            Return _sortOrder
        End Get
        Set(ByVal Value As GBasic.GDeclaration.ESortOrder)
            _sortOrder = Value
        End Set
    End Property


    ''' <summary>Add a new element</summary>
    ''' <param name="commit" type="bool">Commits transaction if True.</param>
    Public Function AddNew(ByVal commit As Boolean) As Boolean
        Dim RCode As Boolean = True

        RCode = Validate()
        ' Persistence runs only when CompanyCode is set.
        If RCode Then RCode = GGLOBAL.MDataPresentation.AddNew(Me, commit)
        If RCode Then GDataProxy.ResetDataPresentation()

        Return RCode
    End Function

    ''' <summary>Delete current element</summary>
    ''' <param name="commit" type="bool">Commits transaction if True.</param>
    Public Function Delete(ByVal commit As Boolean) As Boolean

        Dim RCode As Boolean = True

        ' Delete goes through the same mandatory check as AddNew and Update, so CompanyCode must
        ' be set to delete.
        RCode = Validate()
        If RCode Then
            '---Ready to modifiy the class
            RCode = GGLOBAL.MDataPresentation.Delete(Me, commit)
        End If

        If RCode Then
            ' GDataProxy is reset only after a successful delete. A failed delete leaves it as it
            ' was.
            GDataProxy.ResetDataPresentation()
        End If

        Return RCode
    End Function

    ''' <summary>Update the current element</summary>
    ''' <param name="commit" type="bool">Commits transaction if True.</param>
    Public Function Update(ByVal commit As Boolean) As Boolean

        Dim RCode As Boolean = True

        RCode = Validate()
        If RCode Then
            '---Ready to modify the class
            RCode = GGLOBAL.MDataPresentation.Update(Me, commit)
        End If

        If RCode Then
            ' This makes later GDataProxy.GetDataPresentation calls, such as the one in
            ' GCustomerType.ToString, pick up the changed representation.
            GDataProxy.ResetDataPresentation()
        End If

        Return RCode
    End Function

    ''' <summary>Validate mandatory fields of the current element</summary>
    Private Function Validate() As Boolean

        ' The company code and data type are passed as error context so the failing record can be
        ' identified.
        If String.IsNullOrEmpty(CompanyCode.Value) Then
            GGLOBAL.GDI.Error.Init(GGlobal.MMessage, 77, EError.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GDataPresentation", "Validate", CompanyCode.Value & ", " & DataType.ToString, "", 0, "")
            Return False
        End If

        If String.IsNullOrEmpty(CStr(DataType)) Then
            GGLOBAL.GDI.Error.Init(GGlobal.MMessage, 77, EError.EMandatoryDataType, GBasic.GDeclaration.EErrorLevel.ELError, "GDataPresentation", "Validate", CompanyCode.Value & ", " & DataType.ToString, "", 0, "")
            Return False
        End If
        Validate = True

    End Function

    ''' <summary>Search for a specified companyCode and dataPresentation.</summary>
    ''' <param name="companyCode" type="string">Company code the search is defined for.</param>
    ''' <param name="datatype" type="GDeclaration.EDataType">Type to search.</param>
    ''' <example>
    ''' Dim lDataPresentaion As new GDataPresentaion
    ''' lDataPresentaion.Find("XYZ", TheConsumerCategoryDataType)
    ''' </example>
    ''' <returns>True if found, else returns False.</returns>
    Public Function Find(ByVal companyCode As String,
                         ByVal dataType As GDeclaration.EDataType) As Boolean

        Dim RCode As Boolean = True

        ' The plain string is wrapped in a GBString for the lookup. On success the found values
        ' are loaded into this instance.
        If Not GGLOBAL.MDataPresentation.Find(New GBasic.GBString(companyCode), dataType, Me) Then
            ' A miss is recorded as an error at error level, not just returned as False. Callers
            ' probing for an optional setting will still leave an error behind.
            GGLOBAL.GDI.Error.Init(GGlobal.MMessage, 77, EError.ENotFound, GBasic.GDeclaration.EErrorLevel.ELError, "GDataPresentation", "Find", companyCode & ", " & dataType.ToString, "", 0, "")
            RCode = False
        End If

        Return RCode

    End Function

    ''' <summary>
    ''' These values identify the error under message group 77, which every Error.Init call in this
    ''' class uses.
    ''' </summary>
    Private Enum EError
        EMandatoryCompanyCode
        EMandatoryDataType
        ENotFound
    End Enum
End Class
