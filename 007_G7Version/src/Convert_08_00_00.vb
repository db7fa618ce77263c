''' <summary>
''' Supplies UpdateAllGuiSaleIni with a callback that sets the OpenCurrentClient tape key to (2,72)
''' and points MessageForCashDeskService at a message MDB. It also writes DefaultPads names for cash
''' desk, additional products, payment admin, report, data carrier and shift history.
''' </summary>
Module Convert_08_00_00
    Public Sub Conversion_08_00_00()
        UpdateAllGuiSaleIni(AddressOf UpdateGuiSaleIni)
    End Sub

    Private Sub UpdateGuiSaleIni(ByVal VConfig As GBasic.GConfig)
        VConfig.WriteString("Tape", "OpenCurrentClient", "(2,72)")
        VConfig.WriteString("Database", "MessageForCashDeskService", "Message\GMGCashDeskService.mdb")
        VConfig.WriteString("DefaultPads", "CashDesk", "CashDeskPad")
        VConfig.WriteString("DefaultPads", "AdditionalProducts", "AdditionalDataPad")
        VConfig.WriteString("DefaultPads", "PaymentAdmin", "PaymentsPadCustom")
        VConfig.WriteString("DefaultPads", "Report", "ReportsPad")
        VConfig.WriteString("DefaultPads", "DataCarrier", "DataCarrierViewPad")
        VConfig.WriteString("DefaultPads", "ShiftHistory", "ShiftHistoryPad")
    End Sub
End Module
