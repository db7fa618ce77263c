' Shared module state: GGCI, whose Error object GLimit uses to report errors, the MLimit and
' MLimitCriteria instances that GLimit delegates to, and other module-level handles.
Imports System.Data.SqlClient
Imports GBasic
Imports GBasic.GDeclaration
Imports GBasic.GBString

Module GGlobal
    Public GGCI As GDallaBex

    Public MRefCriteria As New GMRefCriteria
    Public MLimit As New GMLimit
    Public MLimitCriteria As New GMLimitCriteria

    Public InitOk As Boolean
    Public MMessage As GMMessage
    Public MClient As GMClient
    Public MSaleClient As GMSaleClient
    Public MPaymentClient As GMPaymentClient
    Public MOrder As GMOrder
    Public MPaymentOrder As GMPaymentOrder
    Public MSOOrder As GMSOOrder
    Public MSMIOrder As GMSMIOrder
    Public MFamily As GMFamily

    ''' <summary>
    ''' Replaces an empty value with "*" in the caller's object; any non-empty value is left
    ''' unchanged.
    ''' </summary>
    Public Sub SetListCode(ByRef s As GBString)
        If s.Value = "" Then
            s.Value = "*"
        End If

    End Sub
End Module
