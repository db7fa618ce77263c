Imports GDevice.GDeclaration

Partial Public Class GTextField
    ''' <summary>
    ''' The printable field of this text field: its layout, and its text. In test mode the text is
    ''' the stored Info (else the label); otherwise the value of the more info it shows (carried by
    ''' the request), else the value of its InfoCode (from GGData's edit buffers), else the stored
    ''' Info. FirstChar and NumberOfChar cut the text; ULCase upper puts it in capitals.
    ''' </summary>
    Private Function MakeTextField(ByVal r As GDevice.GRequest, ByVal test As Boolean) As GDevice.GRField
        ' The layout values are copied onto the request field unchanged. Only the text below
        ' depends on the mode and on the data being printed.
        Dim field As New GDevice.GRField
        field.FieldType = EFieldType.eString
        field.XPos = CInt(XPos)
        field.YPos = CInt(YPos)
        field.XDim = CInt(XDim)
        field.YDim = CInt(YDim)
        field.WritingDirection = WritingDirection
        field.Style = Style
        field.Format = DisplayFormat
        field.AutoIncr = AutoIncr

        Dim text As String
        If test Then
            ' In test mode nothing is looked up. A label still prints when no Info is stored, so
            ' the layout can be checked without a ticket.
            text = If(String.IsNullOrEmpty(Info.Value), Label.Value, Info.Value)
        ElseIf MoreInfo_Code.Value <> "" Then
            ' If the request carries no more info for this company and code, the text is empty. It
            ' does not fall back to InfoCode or the stored Info.
            Dim more As GDevice.GRMoreInfo = r.FindMoreInfo(MoreInfo_CompanyCode.Value, MoreInfo_Code.Value)
            text = If(more Is Nothing, "", more.Value)
        ElseIf InfoCode <> GDeclaration.EInfoCode.EICNone Then
            text = InfoValue(InfoCode)
        Else
            text = Info.Value
        End If
        ' Some InfoValue cases and stored values pass strings through as they are. Turning Nothing
        ' into "" here means the cut and the capitals always work on a string, and field.Info is
        ' never Nothing.
        If text Is Nothing Then text = ""
        ' Mid is 1-based and rejects a start below 1, so FirstChar 0 or less counts as 1. For
        ' example, "ABCDEFGH" with FirstChar 3 and NumberOfChar 4 gives "CDEF". A start past the
        ' end gives "".
        If NumberOfChar > 0 Then
            text = Mid(text, Math.Max(1, CInt(FirstChar)), NumberOfChar)
        ElseIf FirstChar > 1 Then
            text = Mid(text, FirstChar)
        End If
        ' Capitals are applied after the cut, so the cut positions count the original characters.
        If ULCase = GDeclaration.EFieldULCase.EFULCUpper Then text = UCase(text)
        field.Info = text
        Return field
    End Function

    ''' <summary>The value of an info code, from what GGData holds for the ticket being printed.</summary>
    Private Shared Function InfoValue(ByVal Code As GDeclaration.EInfoCode) As String
        ' Every value comes from the shared GGData instance. What prints is whatever its edit
        ' buffers hold when the field is made, so they must be filled before printing.
        Dim d As GGData = GGlobal.GDI
        Select Case Code
            Case GDeclaration.EInfoCode.EICCompanyCode : Return Text(d.CompanyToEdit)
            Case GDeclaration.EInfoCode.EICCompanyName
                ' The company is only looked up when a company code is set. An unknown code also
                ' gives an empty name.
                Dim company As GCompany = If(d.CompanyToEdit Is Nothing, Nothing, GDataProxy.GetCompany(d.CompanyToEdit))
                Return If(company Is Nothing, "", company.Name.Value)
            Case GDeclaration.EInfoCode.EICUserCode : Return Text(d.UserToEdit)
            Case GDeclaration.EInfoCode.EICCashDeskCode : Return Text(d.CashDeskToEdit)
            Case GDeclaration.EInfoCode.EICCashDeskModelCode : Return Text(d.CashDeskModelToEdit)
            Case GDeclaration.EInfoCode.EICContractCusTomerCode : Return Text(d.ContractCustomerToEdit)
            Case GDeclaration.EInfoCode.EICTicketCode : Return If(d.TicketToEdit Is Nothing, "", d.TicketToEdit.Code.Value)
            Case GDeclaration.EInfoCode.EICTicketLabel : Return If(d.TicketToEdit Is Nothing, "", d.TicketToEdit.Label.Value)
            Case GDeclaration.EInfoCode.EICMainTicket : Return If(d.MainTicketToEdit Is Nothing, "", d.MainTicketToEdit.Code.Value)
            ' CStr and the "d" and "t" formats below use the current culture, so separators and
            ' date order follow the workstation's settings.
            Case GDeclaration.EInfoCode.EICUseTicket : Return CStr(d.UseTicketToEdit)
            Case GDeclaration.EInfoCode.EICSaleQuantity : Return CStr(d.QuantitySaleToEdit)
            Case GDeclaration.EInfoCode.EICNumTicket : Return CStr(d.NumTicketToEdit)
            Case GDeclaration.EInfoCode.EICNumControlTicket : Return CStr(d.NumControlTicketToEdit)
            Case GDeclaration.EInfoCode.EICNumMainControlTicket : Return CStr(d.NumMainControlTicketToEdit)
            Case GDeclaration.EInfoCode.EICStartValidityDate : Return DateText(d.StartValidityDateToEdit)
            Case GDeclaration.EInfoCode.EICStopValidityDate : Return DateText(d.StopValidityDateToEdit)
            Case GDeclaration.EInfoCode.EICAccountingDate : Return DateText(d.AccountingDateToEdit)
            ' Both codes give the date of the call itself, not a stored date. A ticket printed
            ' just after midnight therefore shows the new day.
            Case GDeclaration.EInfoCode.EICCurrentDate, GDeclaration.EInfoCode.EICPrintingDate : Return Today.ToString("d")
            Case GDeclaration.EInfoCode.EICCurrentHour : Return Now.ToString("t")
            ' Unlike the other dates, the operation date is formatted directly rather than through
            ' DateText.
            Case GDeclaration.EInfoCode.EICOperationDate : Return d.OperationDateToEdit.ToString("d")
            Case GDeclaration.EInfoCode.EICAmount : Return CStr(d.PriceToEdit)
            ' These string values are returned as stored. Nothing is turned into "" by the caller.
            Case GDeclaration.EInfoCode.EICEuroTicketPrice : Return d.PriceEUROToEdit
            Case GDeclaration.EInfoCode.EICTax : Return d.TaxAmountToEdit
            Case GDeclaration.EInfoCode.EICTaxRate, GDeclaration.EInfoCode.EICTicketTaxRate : Return CStr(d.TaxRate)
            Case GDeclaration.EInfoCode.EICProductUnitPriceTaxIncluded : Return CStr(d.UnitPrice)
            Case GDeclaration.EInfoCode.EICPriceGroupCode : Return Text(d.PriceGroupToEdit)
            Case GDeclaration.EInfoCode.EICVoucher : Return Text(d.VoucherToEdit)
            Case GDeclaration.EInfoCode.EICNumCard : Return Text(d.CardNumberToEdit)
            Case GDeclaration.EInfoCode.EICCardGroupLabel : Return Text(d.CardGroupLabelToEdit)
            Case GDeclaration.EInfoCode.EICClientName : Return Text(d.ClientNameToEdit)
            Case GDeclaration.EInfoCode.EICClientSurname : Return Text(d.ClientSurnameToEdit)
            Case GDeclaration.EInfoCode.EICClientGuaranteeToEdit : Return Text(d.ClientGuaranteeToEdit)
            Case GDeclaration.EInfoCode.EICClientGuaranteeTypeToEdit : Return Text(d.ClientGuaranteeTypeToEdit)
            Case GDeclaration.EInfoCode.EICClientTypeListToEdit : Return Text(d.ClientTypeListToEdit)
            Case GDeclaration.EInfoCode.EICB2CAddress1 : Return Text(d.ClientAddress1ToEdit)
            Case GDeclaration.EInfoCode.EICB2CAddress2 : Return Text(d.ClientAddress2ToEdit)
            Case GDeclaration.EInfoCode.EICB2CAddress3 : Return Text(d.ClientAddress3ToEdit)
            Case GDeclaration.EInfoCode.EICB2CAddress4 : Return Text(d.ClientAddress4ToEdit)
            Case GDeclaration.EInfoCode.EICB2CCity : Return Text(d.ClientCityToEdit)
            Case GDeclaration.EInfoCode.EICB2CZipCode : Return Text(d.ClientZipCodeToEdit)
            Case GDeclaration.EInfoCode.EICB2CBirthDate : Return DateText(d.ClientBirthDateToEdit)
            Case GDeclaration.EInfoCode.EICB2CTitle : Return Text(d.ClientTitleToEdit)
            Case GDeclaration.EInfoCode.EICB2CNationality : Return Text(d.ClientNationalityToEdit)
            Case GDeclaration.EInfoCode.EICB2CCountry : Return Text(d.ClientCountryToEdit)
            Case GDeclaration.EInfoCode.EICLoyaltyContractCode : Return Text(d.LoyaltyContractCodeToEdit)
            Case GDeclaration.EInfoCode.EICLoyaltyContractLabel : Return Text(d.LoyaltyContractLabelToEdit)
            Case GDeclaration.EInfoCode.EICLoyaltyCardCreation : Return DateText(d.LoyaltyCardCreationToEdit)
            Case GDeclaration.EInfoCode.EICLoyaltyCardDelivery : Return DateText(d.LoyaltyCardDeliveryToEdit)
            Case GDeclaration.EInfoCode.EICLoyaltyCardExpiration : Return DateText(d.LoyaltyCardExpirationToEdit)
            Case GDeclaration.EInfoCode.EICOrderNumber : Return d.OrderNumberToEdit
            Case GDeclaration.EInfoCode.EICDiscountRate : Return CStr(d.DiscountRateToEdit)
            Case GDeclaration.EInfoCode.EICPhotoClient : Return d.PathPhotoToEdit
            ' Any info code not listed here prints as an empty text rather than failing.
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>
    ''' A missing GBString becomes "", so an empty edit buffer prints as blank.
    ''' </summary>
    Private Shared Function Text(ByVal Value As GBasic.GBString) As String
        Return If(Value Is Nothing, "", Value.Value)
    End Function

    Private Shared Function DateText(ByVal Value As GBasic.GBDate) As String
        ' A missing or null date prints as blank rather than as a default date. Other dates use
        ' the current culture's short date format.
        Return If(Value Is Nothing OrElse Value.DateIsNull(), "", Value.Value.ToString("d"))
    End Function
End Class
