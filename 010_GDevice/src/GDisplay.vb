''' <summary>
''' Holds a display's type, parameter text, presence flag and message; New always creates
''' DisplayType.
''' </summary>
Public Class GDisplay
    Public DisplayType As GDisplayType
    Public Param As String 'com1,speed15200,data8,stop1,parity0
    Public ExistDisplay As Boolean
    Public Message As String

    Public Sub New()
        DisplayType = New GDisplayType
    End Sub
End Class
