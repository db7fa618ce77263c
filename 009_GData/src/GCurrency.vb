' Represents a currency record: its codes, label, display format, currency type, rounding
' precisions and rules, and how the code sits beside formatted amounts. Amount helpers round to
' currency, cash or business precision and decide when a difference is small enough to count as
' zero. Conversion and rate lookup use stored exchange-rate links, and go through the euro
' currency held in GGlobal.GDI when both currencies are of the In type. AddNew, Update and Delete
' first run private validators, which record an error through GGlobal.GDI.Error and return False.
' Only when validation passes do they hand the object to GGlobal.MPayment with the caller's commit
' flag.
Option Strict Off
Option Explicit On

Imports GBasic.GDeclaration
Imports GDeclaration


Public Class GCurrency
	' -------------------------------------------------------------------------------------------------
	' Mandatory field for Validation Only
	' -------------------------------------------------------------------------------------------------
	Private Enum MessageEnum
		''' <summary>
		''' Values are passed as the message number to GGlobal.GDI.Error.Init, so their order fixes
		''' which message each failure reports.
		''' </summary>
		EMandatoryCode = 0
		EMandatoryCodeAlpha
		EMandatoryLabel
		EMandatoryFormat
		EMandatoryCurrencyType
		EMandatoryBusinessRoundRule
		EValidateBusinessRound
		EValidateDelete
		EMandatoryCodeIso
	End Enum
	Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGCurrency
	
	' Internal Datas
	Private mvarCompanyCode As New GBasic.GBString 'Local copy
	''' <summary>
	''' Code and CompanyCode together identify a currency: equality, conversion and delete checks
	''' always compare both.
	''' </summary>
	Private mvarCode As New GBasic.GBString 'Local copy
	''' <summary>
	''' Each character is backslash-escaped into the format string by FormatCurr and GetFormatCurr,
	''' so it is printed literally.
	''' </summary>
	Private mvarCodeAlpha As New GBasic.GBString 'Local copy
	Private mvarLabel As New GBasic.GBString 'Local copy
	''' <summary>
	''' A .NET custom numeric format string, passed to Double.ToString by the formatting methods.
	''' </summary>
	Private mvarCFormat As New GBasic.GBString 'Local copy
	Private mvarCurrencyType As GDeclaration.ECurrencyType 'Local copy
	Private mvarBusinessRoundRule As GBasic.GDeclaration.ERoundDoubleMode 'Local copy
	Private mvarCashRoundRule As GBasic.GDeclaration.ERoundDoubleMode 'Local copy
	''' <summary>
	''' Rounding step for stored amounts; defaults to 0.01 and must not exceed BusinessRound (see
	''' ValidateBusinessRound).
	''' </summary>
	Private mvarCurrencyPrecision As New GBasic.GBDouble
	''' <summary>
	''' Smallest cash step; defaults to 0.05 and is also the threshold used by IsZero and
	''' CalculPaymentDifference.
	''' </summary>
	Private mvarCashPrecision As New GBasic.GBDouble
	''' <summary>
	''' Rounding step for business amounts; defaults to 1.
	''' </summary>
	Private mvarBusinessRound As New GBasic.GBDouble
	Private mvarStatus As Byte
	Private mvarCodeIso As New GBasic.GBString
	''' <summary>
	''' When True, the formatting methods put a space between the number and the code.
	''' FormatCurrWithoutCodeAlpha adds a trailing space.
	''' </summary>
	Private mvarWithBlank As New GBasic.GBBoolean
	Private mvarExternalRef As New GBasic.GBString
	''' <summary>
	''' When True, the code is placed before the number rather than after it.
	''' </summary>
	Private mvarSymbolFirst As New GBasic.GBBoolean
	' -------------------------------------------------------------------------------------------------
	' Public Property
	' -------------------------------------------------------------------------------------------------
	Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
		Dim Command As String
		' All currency rows are read, sorted by CodeAlpha then CompanyCode. The last three
		' arguments name the columns taken from each row.
		Command = "SELECT CompanyCode, CodeAlpha, Label"
		Command = Command & " FROM TCurrency"
		Command = Command & " ORDER BY CodeAlpha, CompanyCode"
		' The WithSuppliers argument is not used; only the company's IsOtherConfigSuppliers flag
		' is passed on.
		Return GGData.MakeItemList(False, Company.IsOtherConfigSuppliers, Command, "CodeAlpha", "CompanyCode", "Label")
	End Function
	' -------------------------------------------------------------------------------------------------
	' Calcul payment difference in currency
	' -------------------------------------------------------------------------------------------------
	Function CalculPaymentDifference(ByVal Amount As Double) As Double
		' Error if difference < Cash Precision
		If GBasic.GBGlobal.GB.IsDoubleGE(Math.Abs(Amount), mvarCashPrecision.Value) Then
			CalculPaymentDifference = 0
		Else
			CalculPaymentDifference = Amount
		End If
	End Function
	' -------------------------------------------------------------------------------------------------
	' Calcul repayment difference in currency
	' -------------------------------------------------------------------------------------------------
	Function CalculRepaymentDifference(ByVal Amount As Double) As Double
		' Repayment differences follow the same cash-precision rule as payment differences.
		CalculRepaymentDifference = CalculPaymentDifference(Amount)
	End Function
	' -------------------------------------------------------------------------------------------------
	' Round Currency Precision : 21/03/2000
	' -------------------------------------------------------------------------------------------------
	Function RoundCurrencyPrecision(ByVal Amount As Double) As Double
        ' Uses the symmetric rounding helper at the currency precision, with no explicit rounding
        ' rule.
        RoundCurrencyPrecision = GBasic.GBGlobal.GB.RoundDoubleWithPrecisionSym(Amount, mvarCurrencyPrecision.Value)
    End Function

    Function RoundCurrencyPrecision_Decimal(ByVal Amount As Double) As Decimal
        ' Same rounding as RoundCurrencyPrecision, returned as a Decimal for callers that need
        ' exact decimal arithmetic.
        RoundCurrencyPrecision_Decimal = GBasic.GBGlobal.GB.RoundDoubleWithPrecisionSym_Decimal(Amount, mvarCurrencyPrecision.Value)
    End Function

	' -------------------------------------------------------------------------------------------------
	' Test if a currency amount is to be considered as a zero amount
	' This depends on the payment precision
	' -------------------------------------------------------------------------------------------------
	Function IsZero(ByVal Amount As Double) As Boolean
		Dim AmountInCurrency As Double
		
		' Amounts are rounded to currency precision first, so tiny floating-point residues do not
		' decide the result.
		AmountInCurrency = RoundCurrencyPrecision(Amount)
		' With precision 0.01 and cash precision 0.05, 0.044 rounds to 0.04, which is below 0.05,
		' so it counts as zero. An amount of 0.05 does not.
		If GBasic.GBGlobal.GB.IsDoubleLT(Math.Abs(AmountInCurrency), mvarCashPrecision.Value) Then
			IsZero = True
		Else
			IsZero = False
		End If
	End Function
	' -------------------------------------------------------------------------------------------------
	' Calcul Business Round : 19/05/1999
	' -------------------------------------------------------------------------------------------------
	Function CalculateBusinessAmount(ByVal Amount As Double, Optional ByVal Mode As GDeclaration.ERoundMode = GDeclaration.ERoundMode.ERMAsymetric) As Double
		' Asymmetric rounding is the default when no mode is given. Any other ERoundMode value
		' takes the symmetric helper. Both use BusinessRound as the step and BusinessRoundRule as
		' the rule.
		If Mode = GDeclaration.ERoundMode.ERMAsymetric Then
			CalculateBusinessAmount = GBasic.GBGlobal.GB.RoundDoubleWithPrecisionAsym(Amount, mvarBusinessRound.Value, mvarBusinessRoundRule)
		Else
			CalculateBusinessAmount = GBasic.GBGlobal.GB.RoundDoubleWithPrecisionSym(Amount, mvarBusinessRound.Value, mvarBusinessRoundRule)
		End If
	End Function
	' -------------------------------------------------------------------------------------------------
	' Round Cash Precision : 10/02/2000
	' -------------------------------------------------------------------------------------------------
	Function RoundCashPrecision(ByVal Amount As Double, Optional ByVal Mode As GDeclaration.ERoundMode = GDeclaration.ERoundMode.ERMAsymetric) As Double
		' Same mode switch as CalculateBusinessAmount, but with CashPrecision as the step and
		' CashRoundRule as the rule.
		If Mode = GDeclaration.ERoundMode.ERMAsymetric Then
			RoundCashPrecision = GBasic.GBGlobal.GB.RoundDoubleWithPrecisionAsym(Amount, mvarCashPrecision.Value, mvarCashRoundRule)
		Else
			RoundCashPrecision = GBasic.GBGlobal.GB.RoundDoubleWithPrecisionSym(Amount, mvarCashPrecision.Value, mvarCashRoundRule)
		End If
	End Function
	' -------------------------------------------------------------------------------------------------
	' Convert : 30/08/2001
	' -------------------------------------------------------------------------------------------------
	Function Convert(ByVal SourceAmount As Double, ByVal DestinCurrency As GCurrency, ByRef DestinAmount As Double) As Boolean
		' Receives each exchange rate looked up through FindExchangeRateIn; the same object is
		' reused for the second lookup.
		Dim TSourceMainRate As New GBasic.GBDouble
		Dim MainRate As Double
		Dim Status As Boolean
		
		' Stays True for the same-currency branch. Otherwise it holds the result of the last rate
		' lookup, and DestinAmount is left untouched when that lookup fails.
		Status = True
		
		' Same Currencies > Success without Conversion
		If mvarCode.Value = DestinCurrency.Code.Value And mvarCompanyCode.Value = DestinCurrency.CompanyCode.Value Then
			DestinAmount = SourceAmount
			
			' Two Currency In : Converts with EUR -> (Two Step)
		ElseIf mvarCurrencyType = GDeclaration.ECurrencyType.ECTIn And DestinCurrency.CurrencyType = GDeclaration.ECurrencyType.ECTIn And (Not (mvarCode.Value = GGlobal.GDI.EuroCurrency.Code.Value) And Not (mvarCompanyCode.Value = GGlobal.GDI.EuroCurrency.CompanyCode.Value)) Then
			
			' First Step: Converts Source to Euro
			Status = GGlobal.GDI.EuroCurrency.FindExchangeRateIn(Me, TSourceMainRate)
			If Status Then
				MainRate = SourceAmount / TSourceMainRate.Value
				
				' Second Step: Converts Euro to Dest
				If Not (DestinCurrency.Code.Value = GGlobal.GDI.EuroCurrency.Code.Value) And Not (DestinCurrency.CompanyCode.Value = GGlobal.GDI.EuroCurrency.CompanyCode.Value) Then
					Status = GGlobal.GDI.EuroCurrency.FindExchangeRateIn(DestinCurrency, TSourceMainRate)
					If Status Then DestinAmount = MainRate * TSourceMainRate.Value
					
					' Destin is Euros
				Else
					DestinAmount = MainRate
				End If
			End If
			
			' Converts With Only One Parity
		Else
			' For a direct link, a rate stored from this currency to the destination multiplies
			' the amount. If there is none, a rate stored the other way divides it. With a rate of
			' 4, 10 becomes 40 on the first try or 2.5 on the second.
			Status = FindExchangeRateIn(DestinCurrency, TSourceMainRate) 'First Try this currency in Dest currency Out
			
			If Status Then ' First Try Success
				DestinAmount = SourceAmount * TSourceMainRate.Value
			Else
				Status = DestinCurrency.FindExchangeRateIn(Me, TSourceMainRate) 'Second Try Dest currency In this Currency
				If Status Then
					DestinAmount = SourceAmount / TSourceMainRate.Value
				End If
			End If
		End If
		
		Convert = Status
	End Function
	' -------------------------------------------------------------------------------------------------
	' Find Parity : 03/02/1999
	' -------------------------------------------------------------------------------------------------
	Function FindConvertRateIn(ByVal DestinCurrency As GCurrency, ByRef Rate_Renamed As GBasic.GBDouble) As Boolean
		Dim TDestinMainRate As New GBasic.GBDouble
		Dim Status As Boolean
		
		Status = True
		' Rate_Renamed is cleared first, so any failed path leaves it at 0 and the final test
		' returns False.
		Rate_Renamed.Value = 0
		
		' Same Currencies > Success without Conversion
		If mvarCode.Value = DestinCurrency.Code.Value And mvarCompanyCode.Value = DestinCurrency.CompanyCode.Value Then
			' Identical currencies convert at a factor of 1.
			Rate_Renamed.Value = 1
			
			' Two Currency In : Converts with EUR -> (Two Step)
		ElseIf mvarCurrencyType = GDeclaration.ECurrencyType.ECTIn And DestinCurrency.CurrencyType = GDeclaration.ECurrencyType.ECTIn And Not (mvarCode.Value = GGlobal.GDI.EuroCurrency.Code.Value) And Not (mvarCompanyCode.Value = GGlobal.GDI.EuroCurrency.CompanyCode.Value) Then
			
			' First Step: Converts Source to Euro
			Status = GGlobal.GDI.EuroCurrency.FindExchangeRateIn(Me, Rate_Renamed)
			If Status And Not (DestinCurrency.Code.Value = GGlobal.GDI.EuroCurrency.Code.Value) And Not (DestinCurrency.CompanyCode.Value = GGlobal.GDI.EuroCurrency.CompanyCode.Value) And Not (Rate_Renamed.Value = 0) Then
				
				' Second Step: Converts Euro to Dest
				Status = GGlobal.GDI.EuroCurrency.FindExchangeRateIn(DestinCurrency, TDestinMainRate)
				' The combined rate is source over destination, the factor the amount is divided
				' by: euro rates of 2 for this currency and 3 for the destination give 2/3. A zero
				' destination rate leaves 0.
				If Not (TDestinMainRate.Value = 0) Then Rate_Renamed.Value = Rate_Renamed.Value / TDestinMainRate.Value Else Rate_Renamed.Value = 0
			End If
			
			' Converts With Only One Parity
		Else
			' The returned rate is the factor the amount is divided by, matching Convert. A
			' directly stored rate r, which Convert multiplies by, is therefore inverted to 1/r,
			' while a reverse rate is kept as found.
			Status = FindExchangeRateIn(DestinCurrency, Rate_Renamed) 'First Try this currency in Dest currency Out
			
			If Status Then ' First Try Success
				If Not (Rate_Renamed.Value = 0) Then Rate_Renamed.Value = 1 / Rate_Renamed.Value
			Else
				Status = DestinCurrency.FindExchangeRateIn(Me, Rate_Renamed) 'Second Try Dest currency In this Currency
			End If
		End If
		
		' Success requires both a successful lookup and a nonzero rate, so callers can divide by
		' the result.
		FindConvertRateIn = Status And Not (Rate_Renamed.Value = 0)
	End Function
	' -------------------------------------------------------------------------------------------------
	' GDelete : 27/01/1999
	' -------------------------------------------------------------------------------------------------
	Function Delete(ByVal GCommit As Boolean) As Boolean
		Dim Status As Boolean
		
		' The currency is removed only if it is neither the main currency nor the euro currency;
		' otherwise an error is recorded and False is returned.
		Status = ValidateDelete
		If Status Then
			Status = GGlobal.MPayment.DeleteCurrency(Me, GCommit)
		End If
		
		Delete = Status
	End Function
	' -------------------------------------------------------------------------------------------------
	' GDeleteXchangeRateIn : 16/07/2003
	' -------------------------------------------------------------------------------------------------
	Function DeleteLinkExchangeRateIn(ByVal TCurrency As GCurrency, ByVal GCommit As Boolean) As Boolean
		' Removal of the link between this currency and TCurrency is handled entirely by
		' GGlobal.MPayment, with the caller's commit flag.
		DeleteLinkExchangeRateIn = GGlobal.MPayment.DeleteLinkExchangeRateIn(Me, TCurrency, GCommit)
	End Function
	' -------------------------------------------------------------------------------------------------
	' GAddXchangeRateIn : 27/01/1999
	' -------------------------------------------------------------------------------------------------
	Function AddLinkExchangeRateIn(ByVal TCurrency As GCurrency, ByVal Rate_Renamed As GBasic.GBDouble, ByVal GCommit As Boolean) As Boolean
		' Stores a rate for the pair (this currency, TCurrency). FindExchangeRateIn reads it back
		' with the same argument order, and Convert uses it as a multiplier from this currency to
		' TCurrency.
		AddLinkExchangeRateIn = GGlobal.MPayment.AddLinkExchangeRateIn(Me, TCurrency, Rate_Renamed, GCommit)
	End Function
	' -------------------------------------------------------------------------------------------------
	' GFindXchangeRateIn : 04/03/1999
	' -------------------------------------------------------------------------------------------------
	Function FindExchangeRateIn(ByVal TCurrency As GCurrency, ByRef Rate_Renamed As GBasic.GBDouble) As Boolean
		' Looks up only the rate stored for this exact pair order. Convert and FindConvertRateIn
		' try the reverse order themselves when this returns False.
		FindExchangeRateIn = GGlobal.MPayment.FindExchangeRateIn(Me, TCurrency, Rate_Renamed)
	End Function
	' -------------------------------------------------------------------------------------------------
	' GUpdate : 27/01/1999
	' -------------------------------------------------------------------------------------------------
	Function Update(ByVal GCommit As Boolean) As Boolean
		Dim Status As Boolean
		
		' Runs the same checks as ValidateAddNew: required fields and a unique ISO code first,
		' then the precision ordering.
		Status = ValidateUpdate
		If Status Then
			Status = GGlobal.MPayment.UpdateCurrency(Me, GCommit)
		End If
		
		Update = Status
	End Function
	Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GCurrency)
		' The lookup and the building of the result collection are handled by GGlobal.MPayment.
		FindByExternalRef = GGlobal.MPayment.FindCurrencyByExternalRef(ExternalRef)
	End Function
	' -------------------------------------------------------------------------------------------------
	' Format Currency : 29/08/2000
	' -------------------------------------------------------------------------------------------------
	Function FormatCurrency(ByVal Amount As Double, ByVal WithCodeAlpha As Boolean) As String
		' Chooses between the format with the code and the format without it; both read the
		' current CFormat, CodeAlpha, WithBlank and SymbolFirst.
		If WithCodeAlpha Then
			FormatCurrency = FormatCurr(Amount)
		Else
			FormatCurrency = FormatCurrWithoutCodeAlpha(Amount)
		End If
	End Function
	' -------------------------------------------------------------------------------------------------
	' Format Currency from a string: 16/04/2002
	' -------------------------------------------------------------------------------------------------
	Function FormatCurrency(ByVal Amount As String, ByVal WithCodeAlpha As Boolean) As String
		' Text that is not numeric is returned unchanged by the overloads this calls.
		If WithCodeAlpha Then
			FormatCurrency = FormatCurr(Amount)
		Else
			FormatCurrency = FormatCurrWithoutCodeAlpha(Amount)
		End If
	End Function
	' -------------------------------------------------------------------------------------------------
	' Format Currency : 29/08/2000
	' -------------------------------------------------------------------------------------------------
	Function FormatCurr(ByVal Amount As Double) As String
		Dim ChnFormat As String
		Dim I, NChar As Integer
		Dim ChnCodeAlpha As String
		
		I = 1
		ChnCodeAlpha = ""
		NChar = Len(mvarCodeAlpha.Value)
		' Escaping each character with a backslash makes ToString print it literally. Without
		' this, letters such as E could be read as format specifiers.
		For I = 1 To NChar
			ChnCodeAlpha = ChnCodeAlpha & "\" & Mid(mvarCodeAlpha.Value, I, 1)
		Next 
		ChnFormat = mvarCFormat.Value
		' With CodeAlpha "EUR", CFormat "#,##0.00", WithBlank True and SymbolFirst False, the
		' format becomes "#,##0.00 \E\U\R". In a culture using comma grouping and point decimals,
		' 1234.5 prints as "1,234.50 EUR".
		If mvarSymbolFirst.Value Then
			If mvarWithBlank.Value Then
				ChnFormat = ChnCodeAlpha & " " & ChnFormat
			Else
				ChnFormat = ChnCodeAlpha & ChnFormat
			End If
		Else
			If mvarWithBlank.Value Then
				ChnFormat = ChnFormat & " " & ChnCodeAlpha
			Else
				ChnFormat = ChnFormat & ChnCodeAlpha
			End If
		End If
		
		' The result follows the current thread culture's separators, because no format provider
		' is passed.
		FormatCurr = Amount.ToString(ChnFormat)
	End Function
	' -------------------------------------------------------------------------------------------------
	' Format Currency : 16/04/2002
	' -------------------------------------------------------------------------------------------------
	Function FormatCurr(ByVal Amount As String) As String
		' IsNumeric and CDbl both depend on the current culture, so the string must use that
		' culture's decimal separator to be formatted.
		If IsNumeric(Amount) Then
			FormatCurr = FormatCurr(CDbl(Amount))
		Else
			FormatCurr = Amount
		End If
	End Function
	' -------------------------------------------------------------------------------------------------
	' Format Currency Without Alpha : 29/08/2000
	' -------------------------------------------------------------------------------------------------
	Function FormatCurrWithoutCodeAlpha(ByVal Amount As Double) As String
		Dim ChnFormat As String
		
		ChnFormat = mvarCFormat.Value
		If mvarWithBlank.Value Then
			' Only a trailing space is added, whatever SymbolFirst holds.
			ChnFormat = ChnFormat & " "
		End If
		FormatCurrWithoutCodeAlpha = Amount.ToString(ChnFormat)
	End Function
	' -------------------------------------------------------------------------------------------------
	' Format Currency Without Alpha : 16/04/2002
	' -------------------------------------------------------------------------------------------------
	Function FormatCurrWithoutCodeAlpha(ByVal Amount As String) As String
		If IsNumeric(Amount) Then
			FormatCurrWithoutCodeAlpha = FormatCurrWithoutCodeAlpha(CDbl(Amount))
		Else
			FormatCurrWithoutCodeAlpha = Amount
		End If
	End Function
	' -------------------------------------------------------------------------------------------------
	' Format Currency for the generation of a file without comma : 21/03/2000
	' -------------------------------------------------------------------------------------------------
	Function FormatCurrWithPointDouble(ByVal Amount As Double) As Double
		' Returns a rounded number rather than text, leaving any separator choice to whoever
		' writes the file.
		FormatCurrWithPointDouble = RoundCurrencyPrecision(Amount)
	End Function
	' -------------------------------------------------------------------------------------------------
	' GFormatCurr : 27/01/1999
	' -------------------------------------------------------------------------------------------------
	Function GetFormatCurr(Optional ByVal WithCodeAlpha As Boolean = True) As String
		Dim ChnCodeAlpha As String
		Dim I, NChar As Integer
		Dim ChnFormat As String
		
		ChnFormat = mvarCFormat.Value
		' Without the code, the raw CFormat is returned. Otherwise the string is built exactly as
		' in FormatCurr, so the two must be changed together.
		If Not WithCodeAlpha Then
			GetFormatCurr = ChnFormat
		Else
			I = 1
			ChnCodeAlpha = ""
			NChar = Len(mvarCodeAlpha.Value)
			For I = 1 To NChar
				ChnCodeAlpha = ChnCodeAlpha & "\" & Mid(mvarCodeAlpha.Value, I, 1)
			Next 
			If mvarSymbolFirst.Value Then
				If mvarWithBlank.Value Then
					ChnFormat = ChnCodeAlpha & " " & ChnFormat
				Else
					ChnFormat = ChnCodeAlpha & ChnFormat
				End If
			Else
				If mvarWithBlank.Value Then
					ChnFormat = ChnFormat & " " & ChnCodeAlpha
				Else
					ChnFormat = ChnFormat & ChnCodeAlpha
				End If
			End If
			GetFormatCurr = ChnFormat
		End If
	End Function
	' -------------------------------------------------------------------------------------------------
	' GAddNew : 04/03/1999
	' -------------------------------------------------------------------------------------------------
	Function AddNew(ByVal GCommit As Boolean) As Boolean
		Dim Status As Boolean
		
		' Validation is the same as for Update. AddNewCurrency is called only when it passes.
		Status = ValidateAddNew
		If Status Then
			Status = GGlobal.MPayment.AddNewCurrency(Me, GCommit)
		End If
		
		AddNew = Status
	End Function
	' -------------------------------------------------------------------------------------
	' -- Mandatory Field --
	' -------------------------------------------------------------------------------------
	Private Function Mandatory() As Boolean
		Dim Found As Boolean
		Dim TCurrency As GCurrency
		Dim Status As Boolean
		
		' Checks about Number
		Status = True
		' Checks stop recording errors after the first failure, so at most one message is
		' reported. An empty company code reports the same message as an empty Code.
		If mvarCompanyCode.Value = "" Then 'Code Company = Mandatory
			GGlobal.GDI.Error.Init(GGlobal.MMessage, 15, MessageEnum.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GCurrency", "Mandatory")
			Status = False
		End If
		If Status And mvarCode.Value = "" Then  'Code = mandatory
			GGlobal.GDI.Error.Init(GGlobal.MMessage, 15, MessageEnum.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GCurrency", "Mandatory")
			Status = False
		End If
		If Status And mvarCodeAlpha.Value = "" Then 'Code Alpha = mandatory
			GGlobal.GDI.Error.Init(GGlobal.MMessage, 15, MessageEnum.EMandatoryCodeAlpha, GBasic.GDeclaration.EErrorLevel.ELError, "GCurrency", "Mandatory")
			Status = False
		End If
		If Status And mvarLabel.Value = "" Then 'Label = mandatory
			GGlobal.GDI.Error.Init(GGlobal.MMessage, 15, MessageEnum.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.ELError, "GCurrency", "Mandatory")
			Status = False
		End If
		If Status And mvarCFormat.Value = "" Then 'Cformat = mandatory
			GGlobal.GDI.Error.Init(GGlobal.MMessage, 15, MessageEnum.EMandatoryFormat, GBasic.GDeclaration.EErrorLevel.ELError, "GCurrency", "Mandatory")
			Status = False
		End If
		' ECTNone is the value set by the constructor, so a new object fails here until
		' CurrencyType is assigned.
		If Status And mvarCurrencyType = GDeclaration.ECurrencyType.ECTNone Then 'Currency Type = Mandatory
			GGlobal.GDI.Error.Init(GGlobal.MMessage, 15, MessageEnum.EMandatoryCurrencyType, GBasic.GDeclaration.EErrorLevel.ELError, "GCurrency", "Mandatory")
			Status = False
		End If
		
		'Create a temporary Currency
		TCurrency = New GCurrency
		
		'If check currency iso code
		If Status AndAlso mvarCodeIso.Value <> "" Then
			' The temporary object receives any currency already holding this ISO code. An empty
			' ISO code skips the check.
			Found = GGlobal.MPayment.FindCurrencyByCodeIso(mvarCodeIso, TCurrency)
			' A match counts as a duplicate only when its Code differs; company code is not
			' compared. Re-saving the same currency therefore passes.
			If Found And TCurrency.Code.Value <> mvarCode.Value Then 'Duplicata
				GGlobal.GDI.Error.Init(GGlobal.MMessage, 15, MessageEnum.EMandatoryCodeIso, GBasic.GDeclaration.EErrorLevel.ELError, Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
				Status = False
			End If
		End If
		Mandatory = Status
	End Function
	' -------------------------------------------------------------------------------------------------
	' Validate Update : 07/11/1999
	' -------------------------------------------------------------------------------------------------
	Private Function ValidateUpdate() As Boolean
		Dim Status As Boolean
		
		Status = Mandatory
		If Status Then
			Status = ValidateBusinessRound
		End If
		
		ValidateUpdate = Status
	End Function
	' -------------------------------------------------------------------------------------------------
	' Validate Delete : 19/05/1999
	' -------------------------------------------------------------------------------------------------
	Private Function ValidateDelete() As Boolean
		Dim Status As Boolean
		
		Status = True
		' Both checks always run. A currency that is both the main and the euro currency records
		' the error twice and still returns False.
		If GGlobal.GDI.MainCurrency.Code.Value = mvarCode.Value And GGlobal.GDI.MainCurrency.CompanyCode.Value = mvarCompanyCode.Value Then
			GGlobal.GDI.Error.Init(GGlobal.MMessage, 15, MessageEnum.EValidateDelete, GBasic.GDeclaration.EErrorLevel.ELError, "GCurrency", "ValidateDelete")
			Status = False
		End If
		If GGlobal.GDI.EuroCurrency.Code.Value = mvarCode.Value And GGlobal.GDI.EuroCurrency.CompanyCode.Value = mvarCompanyCode.Value Then
			GGlobal.GDI.Error.Init(GGlobal.MMessage, 15, MessageEnum.EValidateDelete, GBasic.GDeclaration.EErrorLevel.ELError, "GCurrency", "ValidateDelete")
			Status = False
		End If
		
		ValidateDelete = Status
	End Function
	' -------------------------------------------------------------------------------------------------
	' Validate Add New : 07/11/1999
	' -------------------------------------------------------------------------------------------------
	Private Function ValidateAddNew() As Boolean
		Dim Status As Boolean
		
		Status = Mandatory
		If Status Then
			Status = ValidateBusinessRound
		End If
		
		ValidateAddNew = Status
	End Function
	' -------------------------------------------------------------------------------------------------
	' Validate Business Round : 03/03/1999
	' -------------------------------------------------------------------------------------------------
	Private Function ValidateBusinessRound() As Boolean
		Dim Status As Boolean
		
		Status = True
		' With the defaults, 0.01 against 1 passes. A currency precision of 0.05 with a business
		' round of 0.01 fails.
		If CurrencyPrecision.Value > BusinessRound.Value Then 'Numerator < Denominator
			GGlobal.GDI.Error.Init(GGlobal.MMessage, 15, MessageEnum.EValidateBusinessRound, GBasic.GDeclaration.EErrorLevel.ELError, "GCurrency", "ValidateBusinessRound")
			Status = False
		End If
		
		ValidateBusinessRound = Status
	End Function
	' -------------------------------------------------------------------------------------------------
	' Currency Symbol First
	' -------------------------------------------------------------------------------------------------
	Public Property SymbolFirst() As GBasic.GBBoolean
		Get
			' Returns the stored object itself, so changing its Value changes formatting for this
			' currency.
			SymbolFirst = mvarSymbolFirst
		End Get
		Set(ByVal value As GBasic.GBBoolean)
			mvarSymbolFirst = value
		End Set
	End Property
	' -------------------------------------------------------------------------------------------------
	' External Reference
	' -------------------------------------------------------------------------------------------------
	Public Property ExternalRef() As GBasic.GBString
		Get
			ExternalRef = mvarExternalRef
		End Get
		Set(ByVal value As GBasic.GBString)
			mvarExternalRef = value
		End Set
	End Property
	' Currency Type - Business Round Rule - Status - Precision
	Public Property CurrencyType() As GDeclaration.ECurrencyType
		Get
			CurrencyType = mvarCurrencyType
		End Get
		Set(ByVal Value As GDeclaration.ECurrencyType)
			mvarCurrencyType = Value
		End Set
	End Property
	Public Property CashRoundRule() As GBasic.GDeclaration.ERoundDoubleMode
		Get
			CashRoundRule = mvarCashRoundRule
		End Get
		Set(ByVal Value As GBasic.GDeclaration.ERoundDoubleMode)
			mvarCashRoundRule = Value
		End Set
	End Property
	Public Property BusinessRoundRule() As GBasic.GDeclaration.ERoundDoubleMode
		Get
			BusinessRoundRule = mvarBusinessRoundRule
		End Get
		Set(ByVal Value As GBasic.GDeclaration.ERoundDoubleMode)
			mvarBusinessRoundRule = Value
		End Set
	End Property
	Public Property BusinessRound() As GBasic.GBDouble
		Get
			BusinessRound = mvarBusinessRound
		End Get
		Set(ByVal Value As GBasic.GBDouble)
			mvarBusinessRound = Value
		End Set
	End Property
	Public Property WithBlank() As GBasic.GBBoolean
		Get
			WithBlank = mvarWithBlank
		End Get
		Set(ByVal Value As GBasic.GBBoolean)
			' Unlike the other setters, this copies only the Value into the existing field instead
			' of storing the given object.
			mvarWithBlank.Value = Value.Value
		End Set
	End Property
	' Precisions
	Public Property CashPrecision() As GBasic.GBDouble
		Get
			CashPrecision = mvarCashPrecision
		End Get
		Set(ByVal Value As GBasic.GBDouble)
			' The cash precision drives rounding in RoundCashPrecision, as well as the thresholds
			' in IsZero and CalculPaymentDifference.
			mvarCashPrecision = Value
		End Set
	End Property
	Public Property CurrencyPrecision() As GBasic.GBDouble
		Get
			CurrencyPrecision = mvarCurrencyPrecision
		End Get
		Set(ByVal Value As GBasic.GBDouble)
			' Changing this affects RoundCurrencyPrecision and IsZero, and must keep
			' ValidateBusinessRound satisfied before AddNew or Update.
			mvarCurrencyPrecision = Value
		End Set
	End Property
	' Code Currency - Alpha - Label - number format Currency
	Public Property Code() As GBasic.GBString
		Get
			Code = mvarCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			' Code and CompanyCode together identify the record for equality, deletion and price
			' removal.
			mvarCode = Value
		End Set
	End Property
	Public Property CodeAlpha() As GBasic.GBString
		Get
			CodeAlpha = mvarCodeAlpha
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarCodeAlpha = Value
		End Set
	End Property
	Public Property Label() As GBasic.GBString
		Get
			Label = mvarLabel
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarLabel = Value
		End Set
	End Property
	Public Property CFormat() As GBasic.GBString
		Get
			CFormat = mvarCFormat
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarCFormat = Value
		End Set
	End Property
	Public Property Status() As Byte
		Get
			Status = mvarStatus
		End Get
		Set(ByVal Value As Byte)
			mvarStatus = Value
		End Set
	End Property
	' Code Iso
	Public Property CodeIso() As GBasic.GBString
		Get
			CodeIso = mvarCodeIso
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarCodeIso = Value
		End Set
	End Property
	' Code Company
	Public Property CompanyCode() As GBasic.GBString
		Get
			CompanyCode = mvarCompanyCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarCompanyCode = Value
		End Set
	End Property
	' -------------------------------------------------------------------------------------------------
	' Class_Initialize
	' -------------------------------------------------------------------------------------------------
	Private Sub Class_Initialize_Renamed()
		mvarCompanyCode.Value = ""
		mvarCode.Value = ""
		mvarCodeAlpha.Value = ""
		mvarLabel.Value = ""
		mvarCFormat.Value = ""
		
		mvarCurrencyType = GDeclaration.ECurrencyType.ECTNone
		mvarBusinessRoundRule = 0
		' CashRoundRule is not set here and keeps its type's default value.
		mvarStatus = 1
		' Default precisions satisfy ValidateBusinessRound (0.01 does not exceed 1).
		mvarCurrencyPrecision.Value = 0.01
		mvarCashPrecision.Value = 0.05
		mvarBusinessRound.Value = 1
		
		mvarCodeIso.Value = ""
		' By default, formatted amounts show the code after the number, separated by a space.
		mvarWithBlank.Value = True
		mvarSymbolFirst.Value = False
	End Sub
	Public Sub New()
		MyBase.New()
		' Every new instance starts from these defaults before any property is set.
		Class_Initialize_Renamed()
	End Sub
	' -------------------------------------------------------------------------------------------------
	' DeleteAllPrices : 16/12/2005
	' -------------------------------------------------------------------------------------------------
	Function DeleteAllPrices(ByVal GCommit As Boolean) As Boolean
		Dim Status As Boolean
		Dim Command As String
		
		' The transaction is opened only when the caller asks to commit; otherwise the delete runs
		' inside whatever transaction the caller manages.
		If GCommit Then
			Status = GGlobal.MDB.BeginTransaction()
		End If
		' Deletes price rows matching both Code and CompanyCode, with each value turned into SQL
		' text by VBtoSQLEgal.
		Command = "DELETE FROM Price WHERE TCurrency_Code" & mvarCode.VBtoSQLEgal
		Command = Command & " AND TCurrency_CompanyCode" & mvarCompanyCode.VBtoSQLEgal
		Status = GGlobal.MDB.ExecuteQuery(Command)
		If GCommit Then
			' The query's outcome is passed to EndTransaction, so the transaction's end depends on
			' whether the delete succeeded.
			GGlobal.MDB.EndTransaction(Status)
		End If
		DeleteAllPrices = Status
	End Function
End Class
