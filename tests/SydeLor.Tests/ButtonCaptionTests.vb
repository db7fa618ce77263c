' The captions of the customer sheet's small buttons (73 x 22, Tahoma 9.75), on the workstation of
' SydeLorTests' fixture.
Partial Public Class SydeLorTests

    <Fact>
    Public Sub Sheet_SmallButtonsShowTheirCaptions()
        Dim blank As List(Of String) = Nothing
        _script.On("mdiClient", Sub(f)
                                    blank = New List(Of String)
                                    For Each name As String In {"cmdList", "cmdClean", "cmdMList", "cmdMClean"}
                                        Dim b As Button = Script.Find(Of Button)(f, name)
                                        Dim picture As New Drawing.Bitmap(b.Width, b.Height)
                                        b.DrawToBitmap(picture, New Drawing.Rectangle(0, 0, b.Width, b.Height))
                                        ' The caption's pixels are dark; the frame's stay outside 3 pixels from each side.
                                        Dim dark As Integer = 0
                                        For x As Integer = 3 To b.Width - 4
                                            For y As Integer = 3 To b.Height - 4
                                                If picture.GetPixel(x, y).GetBrightness() < 0.4 Then dark += 1
                                            Next
                                        Next
                                        If dark = 0 Then blank.Add(name)
                                    Next
                                    Script.Click(f, "cmdCancel")
                                End Sub)
        ShowSheet("010000001")
        Assert.Empty(blank)
    End Sub
End Class
