''' <summary>
''' Passes UpdateAllGuiSaleIni a callback writing the Tape NewClient key as (2,88).
''' </summary>
Module Convert_05_02_00
    Public Sub Conversion_05_02_00()
        UpdateAllGuiSaleIni(AddressOf UpdateGuiSaleIni)
    End Sub

    Private Sub UpdateGuiSaleIni(ByVal VConfig As GBasic.GConfig)
        VConfig.WriteString("Tape", "NewClient", "(2,88)")
    End Sub
End Module
