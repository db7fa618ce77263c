Option Strict Off
Option Explicit On

''' <summary>
''' Archives the delivered orders and the encashed payment orders of the customers chosen in the
''' customer list (GSydeLor.ShowArchiveOrder) up to a date.
''' </summary>
Friend Class frmArchiveOrder
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled by the caller before the form is shown. cmdOK_Click walks it, so it must not be
    ''' Nothing by then.
    ''' </summary>
    Public myClients As DallaBex.GCollectionGClient

    Private Sub frmArchiveOrder_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Caption and labels come from this form's message domain, entries 0 to 3.
        Text = MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDfrmArchiveOrder, 0)
        lblDate.Text = MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDfrmArchiveOrder, 1)
        cmdOK.Text = MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDfrmArchiveOrder, 2)
        cmdCancel.Text = MMessage.FindMessage(GDeclaration.ESydeLorDomain.EGWGCDfrmArchiveOrder, 3)
        dtpDate.Value = Today
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim ArchiveDate As New GBasic.GBDate
        Dim bRet As Boolean = True

        Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' Only the date part is kept, so the time of day in the picker plays no part.
        ArchiveDate.Value = dtpDate.Value.Date
        For Each Client As DallaBex.GClient In myClients
            ' The loop stops at the first client whose transfer fails, and clients handled before
            ' it are not undone here.
            bRet = Client.TransferSaleAndPayment(ArchiveDate, DallaBex.GDeclaration.EOrderWorkTable.EOWTEdit, DallaBex.GDeclaration.EOrderWorkTable.EOWTArchive,
                                                 DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTEncash, DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTArchive, True)
            If Not bRet Then Exit For
        Next
        Cursor = System.Windows.Forms.Cursors.Default
        ' On failure the form stays open with the error shown, so the user can retry or cancel.
        If bRet Then
            Close()
        Else
            GUI.GErrorMessage.Display(GGC.Error)
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Close()
    End Sub

End Class
