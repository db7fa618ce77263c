''' <summary>
''' Migrates local configuration files: copies a model INI with CopyModelLocal, then gives
''' UpdateAllGuiSaleIni the private UpdateGuiSaleIni callback, which edits one GConfig in place. The
''' callback moves values from the misspelled SaleTommorrow section into SaleTomorrow, moves
''' NoValidityStartDate to Sale/DefaultDeposit and renames CustomPads/Product to Favorite. It also
''' drops obsolete keys and the ActionPad section, and writes defaults for settings whose read
''' fails. Within the callback, values are always copied before their old key or section is deleted.
''' </summary>
Module Convert_10_00_00
    Sub Conversion_10_00_00()

        CopyModelLocal("LOCALINI", "GDrvDTA.Ini")

        UpdateAllGuiSaleIni(AddressOf UpdateGuiSaleIni)

    End Sub

    Private Sub UpdateGuiSaleIni(ByVal VConfig As GBasic.GConfig)

        ' Database/GUISale is overwritten unconditionally, unlike the Sale and Invoicing defaults
        ' further down, which keep existing values.
        VConfig.DeleteKey("Database", "MessageForCashDeskService")
        VConfig.WriteString("Database", "GUISale", "guiSale.mdb")
        VConfig.DeleteKey("Sale", "DefaultConsumerCategory")
        VConfig.DeleteKey("Sale", "DefaultProductCategory")
        VConfig.DeleteKey("Sale", "DefaultValidityCategory")

        Dim DayChangeHour As String = String.Empty
        Dim AutoReturnHour As String = String.Empty

        Dim AllowCreateClient As String = String.Empty
        Dim AllowUpdateClient As String = String.Empty

        Dim DefaultDeposit As String = String.Empty

        Dim NumOperationByClient As String = String.Empty
        Dim DefaultProduct As String = String.Empty
        Dim CancelLinkTicketWithMainTicket As String = String.Empty

        Dim SoftwareSale As String = String.Empty
        Dim ShiftHistoryPad As String = String.Empty
        Dim CashDeskPad As String = String.Empty

        Dim NumberOfCopies As String = String.Empty
        Dim PrintDirect As String = String.Empty

        Dim SummaryReportSmall As String = String.Empty
        Dim InvoicingWithKCNum As String = String.Empty

        Dim LogoImage As String = String.Empty
        Dim FavoritePad As String = String.Empty

        'SaleTommorrow section -> Hour key - AutoReturn key
        If VConfig.ReadString("SaleTommorrow", "Hour", "23:59:59", DayChangeHour) Then
            ' The value is copied only when the read from the misspelled section succeeds, and it
            ' lands under the correctly spelled section name.
            VConfig.WriteString("SaleTomorrow", "Hour", DayChangeHour)
        End If

        If VConfig.ReadString("SaleTommorrow", "AutoReturn", "0", AutoReturnHour) Then
            VConfig.WriteString("SaleTomorrow", "AutoReturn", AutoReturnHour)
        End If
        ' This delete must stay after both copies above, because deleting the old section first
        ' would leave nothing to read.
        VConfig.DeleteSection("SaleTommorrow")

        'SaleTomorrow section -> NoValidityStartDate key
        If VConfig.ReadString("SaleTomorrow", "NoValidityStartDate", "", DefaultDeposit) Then
            ' The old NoValidityStartDate value becomes Sale/DefaultDeposit, and the key is
            ' deleted only after the write, and only when it was read.
            VConfig.WriteString("Sale", "DefaultDeposit", DefaultDeposit)
            VConfig.DeleteKey("SaleTomorrow", "NoValidityStartDate")
        End If

        'Sale section -> AllowUpdateClient
        If Not VConfig.ReadString("Sale", "AllowUpdateClient", "", AllowUpdateClient) Then
            ' Each of these blocks writes its default only when ReadString fails, so a value
            ' already present is left untouched.
            VConfig.WriteString("Sale", "AllowUpdateClient", "1")
        End If

        'Sale section -> AllowCreateClient
        If Not VConfig.ReadString("Sale", "AllowCreateClient", "", AllowCreateClient) Then
            VConfig.WriteString("Sale", "AllowCreateClient", "1")
        End If

        'Sale section -> NumOperationByClient 
        If Not VConfig.ReadString("Sale", "NumOperationByClient", "", NumOperationByClient) Then
            VConfig.WriteString("Sale", "NumOperationByClient", "2")
        End If

        'Sale section -> DefaultProduct
        If Not VConfig.ReadString("Sale", "DefaultProduct", "", DefaultProduct) Then
            VConfig.WriteString("Sale", "DefaultProduct", "")
        End If

        'View section -> CancelLinkTicketWithMainTicket
        If Not VConfig.ReadString("View", "CancelLinkTicketWithMainTicket", "", CancelLinkTicketWithMainTicket) Then
            VConfig.WriteString("View", "CancelLinkTicketWithMainTicket", "1")
        End If

        'Invoicing section -> Report
        VConfig.DeleteKey("Invoicing", "Report")

        'Invoicing section -> ReportLight
        VConfig.DeleteKey("Invoicing", "ReportLight")

        'Invoicing section -> ReportSmall
        If Not VConfig.ReadString("Invoicing", "ReportSmall", "", SummaryReportSmall) Then
            ' The default report path is relative. Report and ReportLight were removed above,
            ' which leaves ReportSmall as the only invoicing report key this routine sets.
            VConfig.WriteString("Invoicing", "ReportSmall", "DesignReport\SSInvoicing.rpt")
        End If

        'Invoicing section -> PrintDirect
        If Not VConfig.ReadString("Invoicing", "PrintDirect", "", PrintDirect) Then
            VConfig.WriteString("Invoicing", "PrintDirect", "0")
        End If

        'Invoicing section -> NumberOfCopies
        If Not VConfig.ReadString("Invoicing", "NumberOfCopies", "", NumberOfCopies) Then
            ' A missing count gets 1, and a stored "0" is also raised to 1. Any other stored
            ' count, such as "3", is kept.
            VConfig.WriteString("Invoicing", "NumberOfCopies", "1")
        Else
            If NumberOfCopies = "0" Then
                VConfig.WriteString("Invoicing", "NumberOfCopies", "1")
            End If
        End If

        'Invoicing section -> InvoicingWithKCNum
        If Not VConfig.ReadString("Invoicing", "InvoicingWithKCNum", "", InvoicingWithKCNum) Then
            VConfig.WriteString("Invoicing", "InvoicingWithKCNum", "0")
        End If

        ' Action Pad Section

        VConfig.DeleteSection("ActionPad")

        'DefaultPads section -> PaymentAdmin
        VConfig.DeleteKey("DefaultPads", "PaymentAdmin")

        'DefaultPads section -> DataCarrier
        VConfig.DeleteKey("DefaultPads", "DataCarrier")

        ' The Report, ShiftHistory and CashDesk pads each receive a pad name only when their read
        ' fails.
        If Not VConfig.ReadString("DefaultPads", "Report", "", SoftwareSale) Then
            VConfig.WriteString("DefaultPads", "Report", "ReportsPad")
        End If


        If Not VConfig.ReadString("DefaultPads", "ShiftHistory", "", ShiftHistoryPad) Then
            VConfig.WriteString("DefaultPads", "ShiftHistory", "ShiftHistoryPad")
        End If

        If Not VConfig.ReadString("DefaultPads", "CashDesk", "", CashDeskPad) Then
            VConfig.WriteString("DefaultPads", "CashDesk", "CashDeskPad")
        End If


        'DefaultPads section -> AdditionalProducts
        If Not VConfig.ReadString("DefaultPads", "AdditionalProducts", "", LogoImage) Then
            VConfig.WriteString("DefaultPads", "AdditionalProducts", "AdditionalDataPad")
        End If

        ' AlphaKeyboard and NumericKeyboard are dropped from CustomPads with no replacement.
        VConfig.DeleteKey("CustomPads", "AlphaKeyboard")

        VConfig.DeleteKey("CustomPads", "NumericKeyboard")

        ' Renames Product to Favorite: the old value is carried over when it is read, an empty
        ' Favorite is written otherwise, and Product is deleted either way.
        If Not VConfig.ReadString("CustomPads", "Product", "", FavoritePad) Then
            VConfig.WriteString("CustomPads", "Favorite", "")
            VConfig.DeleteKey("CustomPads", "Product")
        Else
            VConfig.WriteString("CustomPads", "Favorite", FavoritePad)
            VConfig.DeleteKey("CustomPads", "Product")
        End If

        ' Payment gets an empty value only when its read fails, so an existing entry stays.
        If Not VConfig.ReadString("CustomPads", "Payment", "", LogoImage) Then
            VConfig.WriteString("CustomPads", "Payment", "")
        End If

    End Sub

End Module
