Option Strict Off
Option Explicit On

Partial Friend Class frmMember
    Inherits System.Windows.Forms.Form

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        ' Opens the SydeLor_Member.htm help topic, passing this form's window handle as an Int32.
        GGlobal.MHelp.DisplayTopic(Me.Handle.ToInt32, "SydeLor_Member.htm")
    End Sub

End Class
