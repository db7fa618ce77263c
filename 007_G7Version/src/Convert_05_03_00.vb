''' <summary>
''' The conversion routine here is empty, so this step changes nothing.
''' </summary>
Module Convert_05_03_00
    Public Sub Conversion_05_03_00()
    End Sub
End Module
