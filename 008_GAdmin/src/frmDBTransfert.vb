''' <summary>
''' Copies a table's rows from the database of one DSN into the same table of another (as the
''' season copy does for the invoicing configuration). The administrator's login is asked.
''' </summary>
Public Class frmDBTransfert
    Inherits Form

    Friend WithEvents txtSource As New TextBox With {.Left = 110, .Top = 10, .Width = 200}
    Friend WithEvents txtDestination As New TextBox With {.Left = 110, .Top = 38, .Width = 200}
    Friend WithEvents txtTable As New TextBox With {.Left = 110, .Top = 66, .Width = 200}
    Friend WithEvents cmdTransfer As New Button With {.Left = 110, .Top = 152, .Width = 100, .Text = "Transfer"}
    Friend WithEvents cmdClose As New Button With {.Left = 210, .Top = 152, .Width = 100, .Text = "Close", .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = "Data transfer"
        ClientSize = New Size(320, 184)
        Dim labels() As String = {"Source DSN", "Destination DSN", "Table"}
        For i As Integer = 0 To labels.Length - 1
            Controls.Add(New Label With {.Left = 10, .Top = 12 + 28 * i, .Width = 95, .Text = labels(i)})
        Next
        Controls.AddRange(New Control() {txtSource, txtDestination, txtTable, cmdTransfer, cmdClose})
        CancelButton = cmdClose
    End Sub

    ''' <summary>
    ''' Only fills the three boxes. Info is not shown, and with ShowForm False nothing is copied,
    ''' since the transfer runs only from the Transfer button.
    ''' </summary>
    Public Sub ShowMe(ByVal ShowForm As Boolean, ByVal Source As String, ByVal Destination As String, ByVal Table As String, ByVal Info As String)
        txtSource.Text = Source
        txtDestination.Text = Destination
        txtTable.Text = Table
        If ShowForm Then ShowDialog()
    End Sub

    Private Sub cmdTransfer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdTransfer.Click
        Dim source As New GMDB, destination As New GMDB
        ' AndAlso stops at the first failing step. If the source does not open, the destination is
        ' not opened and CopyTable is not called. The message then shows whatever GB.Error holds.
        ' The table name is used exactly as typed.
        If source.Init(txtSource.Text) AndAlso destination.Init(txtDestination.Text) AndAlso MFileSeason.CopyTable(txtTable.Text, source, destination) Then
            MsgBox("Transferred", MsgBoxStyle.Information, Text)
        Else
            MsgBox(GB.Error.ToString, MsgBoxStyle.Exclamation, Text)
        End If
        ' Both databases are disposed whatever the outcome, including a destination that was never
        ' initialised because an earlier step failed.
        source.Dispose()
        destination.Dispose()
    End Sub
End Class
