''' <summary>
''' Presses a modal dialog's buttons as a person would: each step runs once its form (by Name, or
''' "*" for a form of no part, such as a message box) is open, after the timer's tick.
''' </summary>
Public Module Robot
    Public Sub Drive(ByVal openDialog As Action, ParamArray steps() As KeyValuePair(Of String, Action(Of Form)))
        Dim pending As New Queue(Of KeyValuePair(Of String, Action(Of Form)))(steps)
        Dim timer As New Timer With {.Interval = 300}
        Dim deadline As Date = Now.AddSeconds(30)
        AddHandler timer.Tick, Sub()
                                   If pending.Count = 0 Then Return
                                   ' A step that never finds its form cancels the dialogs rather than hang the run.
                                   If Now > deadline Then
                                       For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                           f.DialogResult = DialogResult.Cancel
                                       Next
                                       Return
                                   End If
                                   For Each f As Form In Application.OpenForms
                                       If f.Visible AndAlso (f.Name = pending.Peek().Key OrElse (pending.Peek().Key = "*" AndAlso Not f.Name.StartsWith("frm"))) Then
                                           Dim action As Action(Of Form) = pending.Dequeue().Value
                                           f.BeginInvoke(Sub() action(f))
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Try
            openDialog()
        Finally
            timer.Dispose()
        End Try
        Assert.Empty(pending)
    End Sub

    Public Function [Step](ByVal form As String, ByVal action As Action(Of Form)) As KeyValuePair(Of String, Action(Of Form))
        Return New KeyValuePair(Of String, Action(Of Form))(form, action)
    End Function

    Public Function Press(ByVal form As String, ByVal button As String) As KeyValuePair(Of String, Action(Of Form))
        Return [Step](form, Sub(f) CType(f.Controls.Find(button, True)(0), Button).PerformClick())
    End Function

    Public Function Find(Of T As Control)(ByVal f As Form, ByVal name As String) As T
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function
End Module
