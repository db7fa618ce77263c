''' <summary>
''' Passes UpdateAllGuiSaleIni a callback writing the Tape Duplicate key as (2,81).
''' </summary>
Module Convert_07_00_00
    Public Sub Conversion_07_00_00()
        UpdateAllGuiSaleIni(AddressOf UpdateGuiSaleIni)
    End Sub

    Private Sub UpdateGuiSaleIni(ByVal VConfig As GBasic.GConfig)
        VConfig.WriteString("Tape", "Duplicate", "(2,81)")
    End Sub
End Module
