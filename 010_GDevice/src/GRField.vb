''' <summary>One field of a print request: what to print (Info) and where and how.</summary>
Public Class GRField
    Public FieldType As GDeclaration.EFieldType
    Public Info As String = ""
    Public XPos As Integer
    Public YPos As Integer
    Public XDim As Integer
    Public YDim As Integer
    Public WritingDirection As GDeclaration.EFieldWritingDirection
    Public Style As Integer
    Public Format As Integer
    ''' <summary>Added to a numeric Info for each further copy of the request.</summary>
    Public AutoIncr As Integer

    Friend Sub CloneTo(ByVal dest As GRField)
        dest.FieldType = FieldType
        dest.Info = Info
        dest.XPos = XPos
        dest.YPos = YPos
        dest.XDim = XDim
        dest.YDim = YDim
        dest.WritingDirection = WritingDirection
        dest.Style = Style
        dest.Format = Format
        dest.AutoIncr = AutoIncr
    End Sub
End Class
