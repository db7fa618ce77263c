' Data holder for one criterion of a limit: the owning limit's company code and code, the advanced
' criterion, its comparison, value and type, and a GRefCriteria reference. It has no methods, and
' every setter stores the given reference or value directly.
Imports System.Runtime.InteropServices
Imports GBasic
Imports GBasic.GDeclaration

<ProgId("GLimitCriteria_NET.GLimitCriteria")> _
Public Class GLimitCriteria


#Region "Enumerations"
#End Region

#Region "Variables"
    Private mvarCompanyCode As New GBString
    Private mvarLimit_Code As New GBString

    ''' <summary>
    ''' Enum properties are narrowed into Short and Byte fields, so out-of-range values fail on
    ''' assignment.
    ''' </summary>
    Private mvarCriteria As Short

    ''' <summary>
    ''' A new criterion starts with comparison value 2 until Comparison is set.
    ''' </summary>
    Private mvarComparison As Byte = 2

    Private mvarVal As New GBString
    Private mvarLCType As Byte

    ''' <summary>
    ''' Public flag; nothing in this class sets or reads it.
    ''' </summary>
    Public Modified As Boolean
#End Region


#Region "Events"
#End Region


#Region "Properties "

    Public Property CompanyCode() As GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBString)
            mvarCompanyCode = Value
        End Set
    End Property

    Public Property Limit_Code() As GBString
        Get
            Limit_Code = mvarLimit_Code
        End Get
        Set(ByVal Value As GBString)
            mvarLimit_Code = Value
        End Set
    End Property

    Public RefCriteria As GRefCriteria

    Public Property Criteria() As ERefCriteriaAdvanced
        Get
            Criteria = mvarCriteria
        End Get
        Set(ByVal Value As ERefCriteriaAdvanced)
            mvarCriteria = Value
        End Set
    End Property

    Public Property Comparison() As EComparison
        Get
            Comparison = mvarComparison
        End Get
        Set(ByVal Value As EComparison)
            mvarComparison = Value
        End Set
    End Property
    ''' <summary>
    ''' Stores the caller's GBString, so the value object is shared rather than copied.
    ''' </summary>
    Public Property Val() As GBString
        Get
            Val = mvarVal
        End Get
        Set(ByVal Value As GBString)
            mvarVal = Value
        End Set
    End Property
    Public Property LCType() As ELimitCriteriaType
        Get
            LCType = mvarLCType
        End Get
        Set(ByVal Value As ELimitCriteriaType)
            mvarLCType = Value
        End Set
    End Property

#End Region


#Region "Methods"
#End Region

End Class
