''' <summary>
''' Hands UpdateAllGuiSaleIni a callback that deletes DefaultPads/AdditionalProducts from the sale
''' configuration it receives.
''' </summary>
Module Convert_12_00_00
    Sub Conversion_12_00_00()
        UpdateAllGuiSaleIni(AddressOf UpdateGuiSaleIni)
    End Sub

    Private Sub UpdateGuiSaleIni(ByVal VConfig As GBasic.GConfig)
        'DefaultPads section -> AdditionalProducts
        VConfig.DeleteKey("DefaultPads", "AdditionalProducts")
    End Sub

End Module
