' Holds one translation entry made of an F-prefixed company, list and code plus a D-prefixed list
' type and code. It forwards add, update, delete and lookup to MSaleClient's Flex2DTA routines,
' passing the whole object. Each method returns MSaleClient's Boolean unchanged and does no
' validation of its own.
Option Strict Off
Option Explicit On
Imports GBasic

Public Class GDTATranslater
    ''' <summary>
    ''' The fields are allocated inline, so a new instance holds no Nothing wrapper unless a setter
    ''' assigns one.
    ''' </summary>
    Private _FCompanyCode As New GBasic.GBString
    Private _FListCode As New GBasic.GBString
    Private _FCode As New GBasic.GBString
    Private _DListType As New GBasic.GBString
    Private _DCode As New GBasic.GBString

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

    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        AddNew = MSaleClient.AddNewFlex2DTATranslation(Me, GCommit)
    End Function
    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        Delete = MSaleClient.DeleteFlex2DTATranslation(Me, GCommit)
    End Function
    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Update = MSaleClient.UpdateFlex2DTATranslation(Me, GCommit)
    End Function
    ''' <summary>
    ''' Searches by company code, list code and code, the values that match the F-prefixed
    ''' properties, passing Me as the target and the shared GGCI.MDB as the database.
    ''' </summary>
    Public Function Find(ByVal CompanyCode As GBasic.GBString, ByVal ListCode As GBasic.GBString, ByVal Code As GBasic.GBString) As Boolean
        Find = MSaleClient.FindFlex2DTATranslation(CompanyCode, ListCode, Code, Me, GGCI.MDB)
    End Function
    ''' <summary>
    ''' Same lookup, but against a GMDB supplied by the caller instead of GGCI.MDB.
    ''' </summary>
    Public Function Find(ByVal CompanyCode As GBasic.GBString, ByVal ListCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal MyMdb As GBasic.GMDB) As Boolean
        Find = MSaleClient.FindFlex2DTATranslation(CompanyCode, ListCode, Code, Me, MyMdb)
    End Function
End Class
