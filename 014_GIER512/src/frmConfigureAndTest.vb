' Sends test data through ObjPr, a GGIER512 object. On load, the form fills its captions and a
' list of ten test entries from MMessage. The Test button sends a command framed by Chr(2) and
' Chr(3) for the selected entry, and Send Binary sends the whole of a chosen file. ObjPr must be
' set before either button is used.
Option Strict Off
Option Explicit On

Friend Class frmConfigureAndTest
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Both send handlers call Send on this object, so the caller assigns it before showing the
	''' form.
	''' </summary>
	Public ObjPr As GGIER512
	
	Private Sub cmdQuit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdQuit.Click
		' The form is hidden rather than closed, so it and ObjPr stay available for reuse.
		Me.Hide()
	End Sub
	Private Sub cmdSendBinary_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSendBinary.Click
		Dim dlgOpen As New OpenFileDialog
		If dlgOpen.ShowDialog = DialogResult.OK Then
			Try
				' The file is decoded as UTF-16 text, and that string goes unchanged to Send.
				Dim reader As New System.IO.StreamReader(dlgOpen.FileName, System.Text.Encoding.Unicode)
                Dim fileText As String = reader.ReadToEnd
                reader.Close()
                ObjPr.Send(fileText)
            Catch ex As Exception

            End Try
        End If
    End Sub
    Private Sub cmdTest_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTest.Click
        Dim testCommand As String
        ' Indexes 0 to 8 map to cases 1 to 9, so index 2 sends Chr(2) "^?03^," Chr(3). Index 9
        ' sends the fixed sample, and no selection (-1) gives an empty string, so nothing is sent.
        Select Case lstTest.SelectedIndex + 1

            Case 1, 2, 3, 4, 5, 6, 7, 8, 9
                testCommand = Chr(2) & "^?0" & CStr(lstTest.SelectedIndex + 1) & "^," & Chr(3)
            Case 10
                testCommand = Chr(2) & "^J04^T036^E0404TEST^J14^T002^E0000aa^J14^T004^E0000pv^R^J12^T032^E01012911^R^J14^T006^E000010.00^J14^T010^E0000FF^J14^T016^E0101    166^J12^T002^E0101n0 j 01^J12^T010^E0101test palomare 0^J16^T032^E0101^J08^T032^E010129 NOV^J16^T040^E0101^J08^T002^E0000^J04^T002^E0000^J18^T004^E010115:51:29^," & Chr(3)
            Case Else
                testCommand = ""
        End Select
        If testCommand <> "" Then
            ObjPr.Send(testCommand)
        End If
    End Sub
    Private Sub frmConfigureAndTest_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Text = MMessage.FindMessage(0, 0)
        frmTest.Text = MMessage.FindMessage(0, 1)
        cmdQuit.Text = MMessage.FindMessage(0, 2)
        cmdTest.Text = MMessage.FindMessage(0, 3)
        cmdSendBinary.Text = MMessage.FindMessage(0, 14)
        ' The order of messages 4 to 13 must match the cases in cmdTest_Click.
        lstTest.Items.Add(MMessage.FindMessage(0, 4))
        lstTest.Items.Add(MMessage.FindMessage(0, 5))
        lstTest.Items.Add(MMessage.FindMessage(0, 6))
        lstTest.Items.Add(MMessage.FindMessage(0, 7))
        lstTest.Items.Add(MMessage.FindMessage(0, 8))
        lstTest.Items.Add(MMessage.FindMessage(0, 9))
        lstTest.Items.Add(MMessage.FindMessage(0, 10))
        lstTest.Items.Add(MMessage.FindMessage(0, 11))
        lstTest.Items.Add(MMessage.FindMessage(0, 12))
        lstTest.Items.Add(MMessage.FindMessage(0, 13))
        lstTest.SelectedIndex = 0
    End Sub
End Class
