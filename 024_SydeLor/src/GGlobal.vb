' Process-wide shared state for the application: the main GSydeLor instance, an init flag, message
' and help objects, a date range, window and criteria modes, and colour constants. The two Show
' routines keep one order-list form each and reuse it between calls. Each one sets its code, name
' and filter flag, then opens it modally. GetLocalDBTitle builds a bracketed title suffix from the
' message table, so MMessage must be assigned before it is called.
Imports SydeLor.GSydeLor
Imports GBasic
Imports GBasic.GExcelFile
Imports DallaBex
Imports SydeLor.GClientSQLFunction
Imports GWGCardSystem
Imports System.Reflection
Imports System.Data.OleDb

Module GGlobal

    Public GWGCI As GSydeLor
    Public InitOk As Boolean

    Public MROrderList As GReportClient.GMROrderList
    Public MMessage As GMMessage
    Public MHelp As GMHelp

    Public DefaultSystemCard As Object

    Public dStart As GBDate
    Public dEnd As GBDate

    Public nbTotalClient As Integer

    Public WindowMode As DallaBex.GDeclaration.ECallMode
    Public OldWindowMode As DallaBex.GDeclaration.ECallMode

    Public CriteriaType As DallaBex.GDeclaration.ERefCriteriaType

    ''' <summary>Message tables of the print lists: the client list's is its print domain.</summary>
    Public Enum ETableCode
        GTableLists = GDeclaration.ESydeLorDomain.EGWGCDPrintClientList
    End Enum

    'definition of colors
    Public Const BluePastel As Integer = &HF1CB58
    Public Const GreenPastel As Integer = &HCFFECF
    Public Const YellowPastel As Integer = &HC0FFFF
    Public Const VioletPastel As Integer = &HFFB7B7
    Public Const PinkPastel As Integer = &HFF9FFF

    Public Const Green As Short = &HC
    Public Const Blue As Short = -120
    Public Const Orange As Integer = &H1B92FF

    Public FormOrderList As frmOrderList
    ''' <summary>
    ''' Copied into the order form's PrintEnabled on every call, so it must be set before
    ''' ShowFormOrderListWithCode runs.
    ''' </summary>
    Public OrderPrintEnabled As Boolean
    Public FormPaymentOrderList As frmPaymentOrderList

    Public Sub ShowFormOrderListWithCode(ByVal Code As String, Optional ByVal Name As String = "")
        ' A new form is created only when none exists or the previous one was disposed; otherwise
        ' the same instance, with any state it kept, is shown again.
        If FormOrderList Is Nothing OrElse FormOrderList.IsDisposed Then
            FormOrderList = New frmOrderList()
        End If
        ' All properties are assigned before ShowDialog, which blocks until the user closes the
        ' form.
        With FormOrderList
            .PrintEnabled = OrderPrintEnabled
            .ShowOrderCode = Code
            .ShowOrderName = Name
            .FilterToApply = True
            .ShowDialog()
        End With
    End Sub

    Public Sub ShowFormPaymentOrderListWithCode(ByVal Code As String, Optional ByVal Name As String = "")
        If FormPaymentOrderList Is Nothing OrElse FormPaymentOrderList.IsDisposed Then
            FormPaymentOrderList = New frmPaymentOrderList()
        End If
        With FormPaymentOrderList
            .ShowOrderCode = Code
            .ShowOrderName = Name
            .FilterToApply = True
            .ShowDialog()
        End With
    End Sub

    Public Function GetLocalDBTitle() As String
        ' Message 26 of the commute-DB domain is wrapped with a leading space and brackets, so a
        ' message "X" gives " [X]".
        Return " [" & GGlobal.MMessage.FindMessage(ESydeLorDomain.EGWGCDfrmCommuteDB, 26) & "]"
    End Function

End Module
