Option Strict Off
Option Explicit On

Partial Friend Class mdiFamily
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clicking Help opens the family help topic and passes this form's window handle to
    ''' DisplayTopic as an Integer.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        GGlobal.MHelp.DisplayTopic(Me.Handle.ToInt32, "SydeLor_Family.htm")
    End Sub

End Class
