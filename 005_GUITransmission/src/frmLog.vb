Option Strict Off
Option Explicit On

''' <summary>The journal of the transmissions (GT's log file, GLocalPath\Log\GTransmission.log), read only.</summary>
Friend Class frmLog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The log box is read-only, fixed-width and does not wrap, so each log line stays on one row,
    ''' and it is anchored on all four sides so it grows with the window.
    ''' </summary>
    Public WithEvents txtLog As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Font = New Font("Courier New", 9.0!), .Location = New Point(12, 12), .Size = New Size(660, 380), .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}
    ''' <summary>
    ''' Anchored bottom and right, the button stays in the lower corner when the window is resized.
    ''' </summary>
    Public WithEvents cmdClose As New Button With {.Location = New Point(592, 400), .Size = New Size(80, 27), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}

    Public Sub New()
        MyBase.New()
        ClientSize = New Size(684, 436)
        Font = New Font("Tahoma", 9.75!)
        StartPosition = FormStartPosition.CenterParent
        Controls.AddRange(New Control() {txtLog, cmdClose})
    End Sub

    Private Sub frmLog_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim FileName As String = GTransmissionGTGlobal_definst.GT.LogFileName
        Text = MMessage.FindMessage(GDeclaration.EUIDataDomain.EUIDDLog, 0) & " " & FileName
        cmdClose.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDClose)
        ' When the log file does not exist yet, the box simply stays empty and no error is shown.
        If System.IO.File.Exists(FileName) Then txtLog.Text = System.IO.File.ReadAllText(FileName)
        ' Putting the caret after the last character and scrolling to it brings the end of the
        ' file into view on opening.
        txtLog.SelectionStart = txtLog.TextLength
        txtLog.ScrollToCaret()
    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Close()
    End Sub
End Class
