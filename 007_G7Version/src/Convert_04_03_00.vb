''' <summary>
''' Calls CopyModelLocal for GDrvBarCode.Ini under LOCALINI, then has UpdateAllGuiSaleIni apply a
''' callback setting Tape BarCodeTemposki to (2,80).
''' </summary>
Module Convert_04_03_00
    Public Sub Conversion_04_03_00()
        CopyModelLocal("LOCALINI", "GDrvBarCode.Ini")
        UpdateAllGuiSaleIni(AddressOf UpdateGuiSaleIni)
    End Sub
    Private Sub UpdateGuiSaleIni(ByVal VConfig As GBasic.GConfig)
        VConfig.WriteString("Tape", "BarCodeTemposki", "(2,80)")
    End Sub
End Module
