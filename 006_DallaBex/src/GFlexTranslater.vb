' Has the same five fields as GDTATranslater, but forwards add, update, delete and lookup to
' MSaleClient's DTA2Flex routines. Each method passes the whole object and returns MSaleClient's
' Boolean unchanged, with no validation here.
Option Strict Off
Option Explicit On
Imports GBasic

Public Class GFlexTranslater
    ''' <summary>
    ''' The fields are allocated inline, so each wrapper exists from construction.
    ''' </summary>
    Private _DListType As New GBasic.GBString
    Private _DCode As New GBasic.GBString
    Private _FCompanyCode As New GBasic.GBString
    Private _FListCode As New GBasic.GBString
    Private _FCode As New GBasic.GBString

    Public Property DListType() As GBasic.GBString
        Get
            DListType = _DListType
        End Get
        Set(ByVal value As GBasic.GBString)
            _DListType = value
        End Set
    End Property

    Public Property DCode() As GBasic.GBString
        Get
            DCode = _DCode
        End Get
        Set(ByVal value As GBasic.GBString)
            _DCode = value
        End Set
    End Property

    Public Property FCompanyCode() As GBasic.GBString
        Get
            FCompanyCode = _FCompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            _FCompanyCode = value
        End Set
    End Property

    Public Property FListCode() As GBasic.GBString
        Get
            FListCode = _FListCode
        End Get
        Set(ByVal value As GBasic.GBString)
            _FListCode = value
        End Set
    End Property

    Public Property FCode() As GBasic.GBString
        Get
            FCode = _FCode
        End Get
        Set(ByVal value As GBasic.GBString)
            _FCode = value
        End Set
    End Property

    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        AddNew = MSaleClient.AddNewDTA2FlexTranslation(Me, GCommit)
    End Function
    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        Delete = MSaleClient.DeleteDTA2FlexTranslation(Me, GCommit)
    End Function
    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Update = MSaleClient.UpdateDTA2FlexTranslation(Me, GCommit)
    End Function
    ''' <summary>
    ''' Searches only by list type and code, the values that match the D-prefixed properties,
    ''' against the shared GGCI.MDB with Me as the target.
    ''' </summary>
    Public Function Find(ByVal ListType As GBasic.GBString, ByVal Code As GBasic.GBString) As Boolean
        Find = MSaleClient.FindDTA2FlexTranslation(ListType, Code, Me, GGCI.MDB)
    End Function
    ''' <summary>
    ''' Same lookup, but against a GMDB supplied by the caller.
    ''' </summary>
    Public Function Find(ByVal ListType As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal MyMdb As GBasic.GMDB) As Boolean
        Find = MSaleClient.FindDTA2FlexTranslation(ListType, Code, Me, MyMdb)
    End Function
End Class
