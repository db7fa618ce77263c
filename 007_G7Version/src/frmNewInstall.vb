' Modal dialog that asks for the installation directory, starting from a platform-dependent
' default. The OK button is enabled only while the trimmed path is non-blank. Pressing OK runs
' several checks: the path must be rooted, a missing directory is created, removable drives are
' rejected, and writability is tested by writing and deleting a uniquely named file. Any failure
' shows an error and keeps the dialog open. GetGPath returns the trimmed text box content once the
' dialog closes.
Option Explicit On
Imports System.Windows.Forms
Imports System.IO

Public Class frmNewInstall
    ' C:\Geski7, or /Geski7 where paths have no drive letter (Mono on Linux).
    Private Shared ReadOnly DEFAULT_PATH As String = If(Path.DirectorySeparatorChar = "\"c, "C:\Geski7", "/Geski7")

    'returns the chosen GPath
    Public Shared Function GetGPath() As String
        Using frm As New frmNewInstall()
            frm.ShowDialog()
            Return frm.InstallPath
        End Using
    End Function

    Private ReadOnly Property InstallPath() As String
        Get
            Return txtPath.Text.Trim()
        End Get
    End Property

    Private Sub frmNewInstall_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        txtPath.Text = DEFAULT_PATH
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBrowse.Click
        Dim fd As New FolderBrowserDialog()
        fd.ShowNewFolderButton = True
        fd.SelectedPath = DEFAULT_PATH
        fd.Description = lblPath.Text
        If fd.ShowDialog() = DialogResult.OK Then
            txtPath.Text = fd.SelectedPath
        End If
    End Sub

    Private Sub txtPath_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtPath.TextChanged
        ' InstallPath is trimmed, so a whitespace-only entry keeps OK disabled.
        cmdOK.Enabled = Not String.IsNullOrWhiteSpace(InstallPath)
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        Try
            ' Exceptions from CheckPath, such as a CreateDirectory failure, are shown with the
            ' path and the dialog stays open.
            If Not CheckPath() Then
                Exit Sub
            End If
        Catch ex As Exception
            ShowErrorInvalidPath(ex.Message())
            Exit Sub
        End Try

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Function CheckPath() As Boolean
        If Not Path.IsPathRooted(InstallPath) Then
            ShowErrorInvalidPath()
            Return False
        End If

        ' The directory is created before the drive and write checks, so it can remain on disk
        ' even when the path is then rejected.
        If Not Directory.Exists(InstallPath) Then
            Directory.CreateDirectory(InstallPath)
        End If

        Dim driveType As IO.DriveType = GBasicCS.Tool.GetDriveType(InstallPath)
        If driveType = IO.DriveType.Removable Then
            ShowErrorInvalidPath("Lecteur amovible")
            Return False
        End If

        ' A GUID file name avoids overwriting or colliding with an existing file.
        Dim testFile As String = Path.Combine(InstallPath, Guid.NewGuid().ToString())
        Try
            File.WriteAllText(testFile, "TEST")

        Catch ex As Exception
            ShowErrorInvalidPath("Le répertoire n'est pas accessible en écriture" & vbCrLf & ex.Message())
            Return False
        End Try

        Try
            ' A failed delete is ignored because the successful write has already proven the
            ' directory is writable.
            File.Delete(testFile)
        Catch 'nothing to do if it fails
        End Try
        Return True
    End Function

    Private Sub ShowErrorInvalidPath(Optional ByVal errMessage As String = Nothing)
        ' The message always names the entered path. Any extra reason is appended on a new line.
        Dim msg As String = "Le répertoire n'est pas valide <" & InstallPath & ">"
        If Not String.IsNullOrEmpty(errMessage) Then
            msg &= vbCrLf & errMessage
        End If
        MsgBox(msg, MsgBoxStyle.Critical, [Text])
    End Sub

End Class
