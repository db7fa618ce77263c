''' <summary>
''' Shows a modeless wait message for a ticket step; ShowWaitForm clears UserCanceled, takes the
''' text from GDevI and offers Cancel only for PutKeycard and InsertTicket, while Cancel sets
''' UserCanceled before closing.
''' </summary>
Public Class frmWaitForTicket
    Public UserCanceled As Boolean

    Public Sub ShowWaitForm(ByVal mode As GDeclaration.WaitForTicketModeEnum, ByVal header As String)
        Me.UserCanceled = False
        Me.labelMessage.Text = GGlobal.GDevI.GetWaitForTicketModeLabel(mode)
        Me.buttonCancel.Visible = mode = GDeclaration.WaitForTicketModeEnum.PutKeycard _
                                  Or mode = GDeclaration.WaitForTicketModeEnum.InsertTicket
        Me.labelHeader.Text = header
        Me.Show()
        Application.DoEvents()
    End Sub

    Private Sub buttonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        Me.UserCanceled = True
        Me.Close()
    End Sub
End Class
