' The captions of the sheets' small buttons (73 x 22, Tahoma 9.75), on the workstation of
' SydeLorTests' fixture.
Partial Public Class SydeLorTests

    ''' <summary>Whether the button shows no caption: no dark pixel inside 3 pixels from each side, where the frame stays.</summary>
    Private Shared Function ShowsNoCaption(ByVal b As Button) As Boolean
        Dim picture As New Drawing.Bitmap(b.Width, b.Height)
        b.DrawToBitmap(picture, New Drawing.Rectangle(0, 0, b.Width, b.Height))
        For x As Integer = 3 To b.Width - 4
            For y As Integer = 3 To b.Height - 4
                If picture.GetPixel(x, y).GetBrightness() < 0.4 Then Return False
            Next
        Next
        Return True
    End Function

    <Fact>
    Public Sub Sheet_SmallButtonsShowTheirCaptions()
        Dim blank As List(Of String) = Nothing
        _script.On("mdiClient", Sub(f)
                                    blank = New List(Of String)
                                    For Each name As String In {"cmdList", "cmdClean", "cmdMList", "cmdMClean"}
                                        If ShowsNoCaption(Script.Find(Of Button)(f, name)) Then blank.Add(name)
                                    Next
                                    Script.Click(f, "cmdCancel")
                                End Sub)
        ShowSheet("010000001")
        Assert.Empty(blank)
    End Sub
End Class
