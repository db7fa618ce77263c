''' <summary>
''' Tools > Encryption: a value encrypted with the suite's GCryptor (RSA), as 007 stores the mail
''' settings, to paste into an ini file.
''' </summary>
Public Class frmEncryption
    Inherits Form

    Friend WithEvents txtValue As New TextBox With {.Left = 10, .Top = 10, .Width = 360}
    Friend WithEvents txtEncrypted As New TextBox With {.Left = 10, .Top = 70, .Width = 360, .ReadOnly = True}
    Friend WithEvents cmdEncrypt As New Button With {.Left = 10, .Top = 38, .Width = 100, .Text = "Encrypt"}
    Friend WithEvents cmdClose As New Button With {.Left = 270, .Top = 100, .Width = 100, .Text = "Close", .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = "Encryption"
        ClientSize = New Size(380, 132)
        Controls.AddRange(New Control() {txtValue, cmdEncrypt, txtEncrypted, cmdClose})
        CancelButton = cmdClose
    End Sub

    Private Sub cmdEncrypt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEncrypt.Click
        txtEncrypted.Text = New G7Version.GCryptor(G7Version.GCryptor.ECryptorCodingType.ECCTrsa).Encrypt(txtValue.Text)
    End Sub
End Class
