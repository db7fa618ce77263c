Option Strict Off
Option Explicit On

Imports GBasic

''' <summary>
''' Settings for one company, stored as one Config row keyed by CompanyCode. The GBasic wrapper
''' fields are all created in New, so they are never Nothing after construction. Each *_CompanyCode
''' field is saved and loaded together with the list or payment type beside it.
''' </summary>
Public Class GCConfig
    ''' <summary>
    ''' Each mvar field below maps to the Config column with the same name minus the mvar prefix. A
    ''' new setting must be added in several places to round-trip: the field list, New,
    ''' Class_Initialize_Renamed, Update, the SELECT list and read block of each Find overload, and
    ''' both the column list and the VALUES list of the INSERT in Find(CompanyCode). Missing any one
    ''' of them leaves the column unread, unwritten or misaligned.
    ''' </summary>
    Private mvarInfoListCountry As GBasic.GBString
    Private mvarILCountry_CompanyCode As GBasic.GBString
    Private mvarInfoListNationality As GBasic.GBString
    Private mvarILNationality_CompanyCode As GBasic.GBString
    Private mvarInfoListIdentity As GBasic.GBString
    Private mvarILIdentity_CompanyCode As GBasic.GBString
    Private mvarInfoListCause As GBasic.GBString
    Private mvarILCause_CompanyCode As GBasic.GBString
    Private mvarInfoListHeading As GBasic.GBString
    Private mvarILHeading_CompanyCode As GBasic.GBString
    ''' <summary>
    ''' CardSystemCode has no company-code partner and is written and read as a single column, like
    ''' the other string fields here that have no *_CompanyCode field beside them.
    ''' </summary>
    Private mvarCardSystemCode As GBasic.GBString
    ''' <summary>
    ''' A new object starts with False from Class_Initialize_Renamed. A company that gets a default
    ''' row from Find(CompanyCode) ends with True in memory and -1 in the database, so the starting
    ''' value depends on which path built the object.
    ''' </summary>
    Private mvarSaleHisto As GBasic.GBBoolean
    ''' <summary>
    ''' Plain enum fields, not wrappers. Find assigns the raw column value through the implicit
    ''' conversion that Option Strict Off allows, and Update concatenates the numeric value. The
    ''' default row stores 1 in both columns.
    ''' </summary>
    Private mvarIdClient As GDeclaration.EIDClient
    Private mvarCardQuantity As GDeclaration.ECardQuantity
    ''' <summary>
    ''' Both Find overloads skip NVCClientSelection and WarnIfNotValid when the column is NULL, and
    ''' the default row leaves both NULL. Loading such a row therefore keeps whatever the object
    ''' already held, which is False for a new object.
    ''' </summary>
    Private mvarNVCClientSelection As GBasic.GBBoolean
    Private mvarWarnIfNotValid As GBasic.GBBoolean
    ''' <summary>
    ''' Each payment type is stored with its own company code. ValidateOrderCreditPaymentType is the
    ''' only member here that checks one of these pairs, and it checks the credit pair.
    ''' </summary>
    Private mvarOrderEndPaymentType As GBasic.GBString
    Private mvarOEndPayment_CompanyCode As GBasic.GBString
    Private mvarOrderCreditPaymentType As GBasic.GBString
    Private mvarOCreditPayment_CompanyCode As GBasic.GBString
    Private mvarOrderCancelReasonList As GBasic.GBString
    Private mvarOCancelReason_CompanyCode As GBasic.GBString
    ''' <summary>
    ''' GBInteger wrappers use the same VBtoSQL and SQLToVB calls as the string fields. The default
    ''' row stores NULL in both columns, and a reset puts 0 in their values.
    ''' </summary>
    Private mvarOrderNbDaysBeforeSale As GBasic.GBInteger
    Private mvarOrderNbDaysBeforeSending As GBasic.GBInteger
    Private mvarOrderSourceList As GBasic.GBString
    Private mvarOSource_CompanyCode As GBasic.GBString
    ''' <summary>
    ''' OSourceForQueue has no *_CompanyCode partner. Both Find overloads pass it the column's value
    ''' rather than the column object.
    ''' </summary>
    Private mvarOSourceForQueue As GBasic.GBString
    Private mvarOrderStatusList As GBasic.GBString
    Private mvarOStatus_CompanyCode As GBasic.GBString
    Private mvarOrderPrintingSupport As GBasic.GBString
    Private mvarOPrintSupport_CompanyCode As GBasic.GBString
    ''' <summary>
    ''' When the column is NULL, OrderInvoice keeps its current value, which is EOIAlways for a new
    ''' object. The default row leaves this column NULL.
    ''' </summary>
    Private mvarOrderInvoice As GDeclaration.EOrderInvoice
    ''' <summary>
    ''' Small and Big share one enum type and are always read and written side by side.
    ''' Class_Initialize_Renamed sets both to EDNPNone, while the default row stores 0 in each.
    ''' </summary>
    Private mvarSmallOrderInvoice As GData.GDeclaration.EDeliveryNoteProperties
    Private mvarBigOrderInvoice As GData.GDeclaration.EDeliveryNoteProperties
    ''' <summary>
    ''' Plain Integer rather than a GBasic wrapper, so it has no SQLToVB or VBtoSQL. Update writes
    ''' it as a bare number.
    ''' </summary>
    Private mvarOrderInvoiceCopyQuantity As Integer
    ''' <summary>
    ''' OrderInvoiceTitle, QuoteInvoiceTitle and QuoteBodyText are reset to String.Empty. Both Find
    ''' overloads load them from the raw column value rather than from the column object.
    ''' </summary>
    Private mvarOrderInvoiceTitle As GBasic.GBString
    Private mvarQuoteInvoiceTitle As GBasic.GBString
    Private mvarQuoteBodyText As GBasic.GBString
    ''' <summary>
    ''' Plain Integer. Update writes it through ToString, and Find keeps the current value when the
    ''' column is NULL. It is 0 both after a reset and in the default row.
    ''' </summary>
    Private mvarQuoteValidityNumberOfRU As Integer
    ''' <summary>
    ''' Loaded with DirectCast rather than the implicit conversion used for the other enums. It is
    ''' ERUNone after a reset and 0 in the default row.
    ''' </summary>
    Private mvarQuoteValidityRefUnit As GData.GDeclaration.ERefUnit

    ''' <summary>
    ''' The family type and family link pairs follow the same list-plus-company-code pattern as the
    ''' InfoList fields and are reset to empty strings.
    ''' </summary>
    Private mvarFamilyTypeList As GBasic.GBString
    Private mvarFamilyType_CompanyCode As GBasic.GBString

    Private mvarFamilyLinkList As GBasic.GBString
    Private mvarFamilyLink_CompanyCode As GBasic.GBString

    ''' <summary>
    ''' Integer form of the mandatory fields, as stored in the MandatoryFields column.
    ''' _mandatoryFields is the object built from it. The setter, Update and Find(CompanyCode) keep
    ''' the two in step.
    ''' </summary>
    Private mvarMandatoryFields As Integer
    ''' <summary>
    ''' Cached object form of mvarMandatoryFields. It is Nothing after New, is built by the getter
    ''' or by Find(CompanyCode), and is replaced by the setter.
    ''' </summary>
    Private _mandatoryFields As GMandatoryFields

    ''' <summary>
    ''' Writes every field back to the Config row of CompanyCode in one UPDATE inside a transaction.
    ''' Returns False if the transaction could not be started or the statement failed.
    ''' </summary>
    Public Function Update(ByVal CompanyCode As GBasic.GBString) As Boolean

        ' The statement is assembled one column at a time. Each VBtoSQL call supplies the SQL text
        ' for its value, so the finished string carries literal values, not parameters.
        Dim SQLQuery As String

        ' Read through the property so an unset _mandatoryFields is built from the stored integer
        ' first. Changes made directly on the object returned by MandatoryFields reach the
        ' database only through this line, so it must run before the query is built.
        mvarMandatoryFields = MandatoryFields.ToInteger()

        ' Only this first assignment lacks a leading comma. Every later line starts with ", ", so
        ' columns can be added or removed anywhere after it without touching the others.
        SQLQuery = "UPDATE Config SET InfoListCountry=" & mvarInfoListCountry.VBtoSQL
        SQLQuery = SQLQuery & ", ILCountry_CompanyCode=" & mvarILCountry_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & ", InfoListNationality=" & mvarInfoListNationality.VBtoSQL
        SQLQuery = SQLQuery & ", ILNationality_CompanyCode=" & mvarILNationality_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & ", InfoListIdentity=" & mvarInfoListIdentity.VBtoSQL
        SQLQuery = SQLQuery & ", ILIdentity_CompanyCode=" & mvarILIdentity_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & ", InfoListCause=" & mvarInfoListCause.VBtoSQL
        SQLQuery = SQLQuery & ", ILCause_CompanyCode=" & mvarILCause_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & ", InfoListHeading=" & mvarInfoListHeading.VBtoSQL
        SQLQuery = SQLQuery & ", ILHeading_CompanyCode=" & mvarILHeading_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & ", CardSystemCode=" & mvarCardSystemCode.VBtoSQL
        ' Booleans are rendered with GGCI.BaseType passed in, unlike the string fields.
        SQLQuery = SQLQuery & ", SaleHisto=" & mvarSaleHisto.VBtoSQL(GGlobal.GGCI.BaseType)
        SQLQuery = SQLQuery & ", NVCClientSelection=" & mvarNVCClientSelection.VBtoSQL(GGlobal.GGCI.BaseType)
        SQLQuery = SQLQuery & ", WarnIfNotValid=" & mvarWarnIfNotValid.VBtoSQL(GGlobal.GGCI.BaseType)
        ' Under Option Strict Off an enum concatenates as its numeric value, so IdClient,
        ' CardQuantity and the invoice enums are stored as numbers.
        SQLQuery = SQLQuery & ", IdClient=" & mvarIdClient
        SQLQuery = SQLQuery & ", CardQuantity=" & mvarCardQuantity
        ' The order of the SET assignments need not match the SELECT or INSERT lists, because each
        ' assignment names its own column.
        SQLQuery = SQLQuery & ", OrderEndPaymentType=" & mvarOrderEndPaymentType.VBtoSQL
        SQLQuery = SQLQuery & ", OEndPayment_CompanyCode=" & mvarOEndPayment_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & ", OrderCreditPaymentType=" & mvarOrderCreditPaymentType.VBtoSQL
        SQLQuery = SQLQuery & ", OCreditPayment_CompanyCode=" & mvarOCreditPayment_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & ", OrderCancelReasonList=" & mvarOrderCancelReasonList.VBtoSQL
        SQLQuery = SQLQuery & ", OCancelReason_CompanyCode=" & mvarOCancelReason_CompanyCode.VBtoSQL
        ' GBInteger.VBtoSQL is called without the BaseType argument that the boolean fields pass.
        SQLQuery = SQLQuery & ", OrderNbDaysBeforeSale=" & mvarOrderNbDaysBeforeSale.VBtoSQL
        SQLQuery = SQLQuery & ", OrderNbDaysBeforeSending=" & mvarOrderNbDaysBeforeSending.VBtoSQL
        SQLQuery = SQLQuery & ", OrderSourceList=" & mvarOrderSourceList.VBtoSQL
        SQLQuery = SQLQuery & ", OSource_CompanyCode=" & mvarOSource_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & ", OSourceForQueue=" & mvarOSourceForQueue.VBtoSQL
        SQLQuery = SQLQuery & ", OrderStatusList=" & mvarOrderStatusList.VBtoSQL
        SQLQuery = SQLQuery & ", OStatus_CompanyCode=" & mvarOStatus_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & ", OrderPrintingSupport=" & mvarOrderPrintingSupport.VBtoSQL
        SQLQuery = SQLQuery & ", OPrintSupport_CompanyCode=" & mvarOPrintSupport_CompanyCode.VBtoSQL
        ' These enums and the copy quantity below are value types concatenated as bare numbers, so
        ' they never produce NULL. A NULL stored in one of these columns becomes a number after
        ' the first Update. For example, a member whose value is 2 produces the text ",
        ' OrderInvoice=2".
        SQLQuery = SQLQuery & ", OrderInvoice=" & mvarOrderInvoice
        SQLQuery = SQLQuery & ", SmallOrderInvoice=" & mvarSmallOrderInvoice
        SQLQuery = SQLQuery & ", BigOrderInvoice=" & mvarBigOrderInvoice
        SQLQuery = SQLQuery & ", OrderInvoiceCopyQuantity=" & mvarOrderInvoiceCopyQuantity
        SQLQuery = SQLQuery & ", OrderInvoiceTitle=" & mvarOrderInvoiceTitle.VBtoSQL
        SQLQuery = SQLQuery & ", FamilyTypeList=" & mvarFamilyTypeList.VBtoSQL
        SQLQuery = SQLQuery & ", FamilyType_CompanyCode=" & mvarFamilyType_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & ", FamilyLinkList=" & mvarFamilyLinkList.VBtoSQL
        SQLQuery = SQLQuery & ",  FamilyLink_CompanyCode=" & mvarFamilyLink_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & ", MandatoryFields=" & mvarMandatoryFields.ToString
        SQLQuery = SQLQuery & ", QuoteInvoiceTitle=" & mvarQuoteInvoiceTitle.VBtoSQL
        SQLQuery = SQLQuery & ", QuoteBodyText=" & mvarQuoteBodyText.VBtoSQL
        ' Plain Integer again. ToString produces the digits, so 30 becomes ",
        ' QuoteValidityNumberOfRU=30".
        SQLQuery = SQLQuery & ", QuoteValidityNumberOfRU=" & mvarQuoteValidityNumberOfRU.ToString
        ' Written as its number, which matches the DirectCast read of the same column in both Find
        ' overloads.
        SQLQuery = SQLQuery & ", QuoteValidityRefUnit=" & mvarQuoteValidityRefUnit
        ' VBtoSQLEgal supplies both the comparison and the value, which is why no "=" is written
        ' after CompanyCode.
        SQLQuery = SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal

        ' The statement runs only if the transaction started. EndTransaction is called in both
        ' cases and receives the outcome flag.
        Update = GGlobal.GGCI.BeginTransaction()
        If Update Then Update = GGlobal.GGCI.ExecuteQuery(SQLQuery)
        GGlobal.GGCI.EndTransaction(Update)

    End Function
    ''' <summary>
    ''' Loads the first Config row with no company filter. Unlike Find(CompanyCode), it never
    ''' inserts a row, never resets fields to defaults and does not rebuild _mandatoryFields, so
    ''' MandatoryFields keeps any object already built.
    ''' </summary>
    Public Function Find() As Boolean
        ' rs and rowCount are filled by the ExecuteQueryWithResult call below and are read only
        ' after it returns.
        Dim SQLQuery As String
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim rowCount As Integer
        ' This column list is identical to the one in Find(CompanyCode). Every column name read
        ' from rs below must appear in it.
        SQLQuery = "SELECT TOP 1 InfoListCountry,ILCountry_CompanyCode,InfoListNationality,ILNationality_CompanyCode,InfoListIdentity,ILIdentity_CompanyCode,InfoListCause,"
        SQLQuery = SQLQuery & "ILCause_CompanyCode,InfoListHeading,ILHeading_CompanyCode,CardSystemCode,SaleHisto,IdClient,CardQuantity,NVCClientSelection, WarnIfNotValid,"
        SQLQuery = SQLQuery & " OrderEndPaymentType,OEndPayment_CompanyCode,OrderCreditPaymentType,OCreditPayment_CompanyCode,OrderCancelReasonList,"
        SQLQuery = SQLQuery & "OCancelReason_CompanyCode,OrderNbDaysBeforeSale,OrderNbDaysBeforeSending,OrderSourceList,OSource_CompanyCode,"
        SQLQuery = SQLQuery & "OSourceForQueue,OrderStatusList,OStatus_CompanyCode,OrderPrintingSupport,OPrintSupport_CompanyCode,OrderInvoice"
        SQLQuery = SQLQuery & ",SmallOrderInvoice,BigOrderInvoice,OrderInvoiceCopyQuantity,OrderInvoiceTitle,FamilyTypeList,FamilyType_CompanyCode,"
        SQLQuery = SQLQuery & "FamilyLinkList, FamilyLink_CompanyCode,MandatoryFields,QuoteInvoiceTitle,QuoteBodyText,QuoteValidityNumberOfRU,QuoteValidityRefUnit"
        ' There is no WHERE and no ORDER BY. When the table holds several Config rows, TOP 1
        ' returns whichever row the database yields first.
        SQLQuery = SQLQuery & " FROM Config"

        ' Find is True only if the query itself ran. The row count is checked separately below.
        Find = GGlobal.GGCI.ExecuteQueryWithResult(SQLQuery, rs, rowCount)

        If Find Then
            ' With TOP 1, a count other than 1 means no row came back. That case is reported at a
            ' different error level than a failed query.
            If rowCount <> 1 Then
                GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCValidateGCConfig, EValidateGCConfig.EFindConfig, GBasic.GDeclaration.EErrorLevel.ELError, "GCConfig", "FindConfig", "", "", 0, "")
                Find = False
            Else
                ' The string and integer wrappers receive the column object and convert it
                ' themselves. The enums, booleans and plain Integers further down are assigned
                ' from .value, with their own IsDBNull checks where present.
                mvarInfoListCountry.SQLToVB(rs.rdoColumns("infolistcountry"))
                mvarILCountry_CompanyCode.SQLToVB(rs.rdoColumns("ILCountry_CompanyCode"))
                mvarInfoListNationality.SQLToVB(rs.rdoColumns("InfoListNationality"))
                mvarILNationality_CompanyCode.SQLToVB(rs.rdoColumns("ILNationality_CompanyCode"))
                mvarInfoListIdentity.SQLToVB(rs.rdoColumns("InfoListIdentity"))
                mvarILIdentity_CompanyCode.SQLToVB(rs.rdoColumns("ILIdentity_CompanyCode"))
                mvarInfoListCause.SQLToVB(rs.rdoColumns("InfoListCause"))
                mvarILCause_CompanyCode.SQLToVB(rs.rdoColumns("ILCause_CompanyCode"))
                mvarInfoListHeading.SQLToVB(rs.rdoColumns("InfoListHeading"))
                mvarILHeading_CompanyCode.SQLToVB(rs.rdoColumns("ILHeading_CompanyCode"))
                mvarCardSystemCode.SQLToVB(rs.rdoColumns("CardSystemCode"))
                ' When the column is NULL, the field keeps its current value: the constructor
                ' default or the value from an earlier load.
                If Not (IsDBNull(rs.rdoColumns("SaleHisto").value)) Then mvarSaleHisto.Value = rs.rdoColumns("SaleHisto").value
                ' Assigning the Object value to an enum field relies on the implicit conversion
                ' that Option Strict Off allows. A stored number that matches no member is kept as
                ' it is.
                If Not (IsDBNull(rs.rdoColumns("IdClient").value)) Then mvarIdClient = rs.rdoColumns("IdClient").value
                If Not (IsDBNull(rs.rdoColumns("CardQuantity").value)) Then mvarCardQuantity = rs.rdoColumns("CardQuantity").value
                If Not (IsDBNull(rs.rdoColumns("NVCClientSelection").value)) Then mvarNVCClientSelection.Value = rs.rdoColumns("NVCClientSelection").value
                If Not (IsDBNull(rs.rdoColumns("WarnIfNotValid").value)) Then mvarWarnIfNotValid.Value = rs.rdoColumns("WarnIfNotValid").value
                mvarOrderEndPaymentType.SQLToVB(rs.rdoColumns("OrderEndPaymentType"))
                mvarOEndPayment_CompanyCode.SQLToVB(rs.rdoColumns("OEndPayment_CompanyCode"))
                mvarOrderCreditPaymentType.SQLToVB(rs.rdoColumns("OrderCreditPaymentType"))
                mvarOCreditPayment_CompanyCode.SQLToVB(rs.rdoColumns("OCreditPayment_CompanyCode"))
                mvarOrderCancelReasonList.SQLToVB(rs.rdoColumns("OrderCancelReasonList"))
                mvarOCancelReason_CompanyCode.SQLToVB(rs.rdoColumns("OCancelReason_CompanyCode"))
                mvarOrderNbDaysBeforeSale.SQLToVB(rs.rdoColumns("OrderNbDaysBeforeSale"))
                mvarOrderNbDaysBeforeSending.SQLToVB(rs.rdoColumns("OrderNbDaysBeforeSending"))
                mvarOrderSourceList.SQLToVB(rs.rdoColumns("OrderSourceList"))
                mvarOSource_CompanyCode.SQLToVB(rs.rdoColumns("OSource_CompanyCode"))
                ' This read, like the three text fields further down, passes the column's value
                ' rather than the column object.
                mvarOSourceForQueue.SQLToVB(rs.rdoColumns("OSourceForQueue").value)
                mvarOStatus_CompanyCode.SQLToVB(rs.rdoColumns("OStatus_CompanyCode"))
                mvarOrderStatusList.SQLToVB(rs.rdoColumns("OrderStatusList"))
                mvarOrderPrintingSupport.SQLToVB(rs.rdoColumns("OrderPrintingSupport"))
                mvarOPrintSupport_CompanyCode.SQLToVB(rs.rdoColumns("OPrintSupport_CompanyCode"))
                If Not (IsDBNull(rs.rdoColumns("OrderInvoice").value)) Then mvarOrderInvoice = rs.rdoColumns("OrderInvoice").value
                ' These three are read without an IsDBNull check. A NULL in any of them raises an
                ' InvalidCastException when assigned. The default row inserted by
                ' Find(CompanyCode) stores 0, 0 and 1 in them.
                mvarSmallOrderInvoice = rs.rdoColumns("SmallOrderInvoice").value
                mvarBigOrderInvoice = rs.rdoColumns("BigOrderInvoice").value
                mvarOrderInvoiceCopyQuantity = rs.rdoColumns("OrderInvoiceCopyQuantity").value
                mvarOrderInvoiceTitle.SQLToVB(rs.rdoColumns("OrderInvoiceTitle").value)
                mvarFamilyTypeList.SQLToVB(rs.rdoColumns("FamilyTypeList"))
                mvarFamilyType_CompanyCode.SQLToVB(rs.rdoColumns("FamilyType_CompanyCode"))
                mvarFamilyLinkList.SQLToVB(rs.rdoColumns("FamilyLinkList"))
                mvarFamilyLink_CompanyCode.SQLToVB(rs.rdoColumns("FamilyLink_CompanyCode"))
                ' A NULL MandatoryFields falls back to 1, the same value the default row inserts.
                If Not (IsDBNull(rs.rdoColumns("MandatoryFields").value)) Then mvarMandatoryFields = rs.rdoColumns("MandatoryFields").value Else mvarMandatoryFields = 1
                mvarQuoteInvoiceTitle.SQLToVB(rs.rdoColumns("QuoteInvoiceTitle").value)
                mvarQuoteBodyText.SQLToVB(rs.rdoColumns("QuoteBodyText").value)
                ' QuoteValidityNumberOfRU keeps its current value on NULL, whereas MandatoryFields
                ' above falls back to 1.
                If Not (IsDBNull(rs.rdoColumns("QuoteValidityNumberOfRU").value)) Then mvarQuoteValidityNumberOfRU = rs.rdoColumns("QuoteValidityNumberOfRU").value
                ' DirectCast from Object unboxes only when the column value is already of the
                ' enum's underlying type. A column returned with another integer width throws
                ' InvalidCastException.
                If Not (IsDBNull(rs.rdoColumns("QuoteValidityRefUnit").value)) Then mvarQuoteValidityRefUnit = DirectCast(rs.rdoColumns("QuoteValidityRefUnit").value, GData.GDeclaration.ERefUnit)
            End If
        Else
            ' Find is already False from the query call, so this branch only adds the message.
            GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCValidateGCConfig, EValidateGCConfig.EFindConfig, GBasic.GDeclaration.EErrorLevel.EInfo, "GCConfig", "FindConfig", "", "", 0, "")
        End If

        ' rs stays Nothing when the query fails, hence the check before closing.
        If Not rs Is Nothing Then rs.Close()
    End Function

    ''' <summary>
    ''' Loads the Config row of CompanyCode. If none exists and the code is not empty, it inserts a
    ''' default row and resets the fields to their defaults. In every path it rebuilds
    ''' _mandatoryFields from the stored integer.
    ''' </summary>
    Public Function Find(ByVal CompanyCode As GBasic.GBString) As Boolean
        ' rowCount drives the three branches below: 0 inserts a row or resets, 1 loads the row,
        ' and any other count only posts a message.
        Dim SQLQuery As String
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim rowCount As Integer
        SQLQuery = "SELECT TOP 1 InfoListCountry,ILCountry_CompanyCode,InfoListNationality,ILNationality_CompanyCode,InfoListIdentity,ILIdentity_CompanyCode,InfoListCause,"
        SQLQuery = SQLQuery & "ILCause_CompanyCode,InfoListHeading,ILHeading_CompanyCode,CardSystemCode,SaleHisto,IdClient,CardQuantity,NVCClientSelection, WarnIfNotValid,"
        SQLQuery = SQLQuery & " OrderEndPaymentType,OEndPayment_CompanyCode,OrderCreditPaymentType,OCreditPayment_CompanyCode,OrderCancelReasonList,"
        SQLQuery = SQLQuery & "OCancelReason_CompanyCode,OrderNbDaysBeforeSale,OrderNbDaysBeforeSending,OrderSourceList,OSource_CompanyCode,"
        SQLQuery = SQLQuery & "OSourceForQueue,OrderStatusList,OStatus_CompanyCode,OrderPrintingSupport,OPrintSupport_CompanyCode,OrderInvoice"
        SQLQuery = SQLQuery & ",SmallOrderInvoice,BigOrderInvoice,OrderInvoiceCopyQuantity,OrderInvoiceTitle,FamilyTypeList,FamilyType_CompanyCode,"
        SQLQuery = SQLQuery & "FamilyLinkList, FamilyLink_CompanyCode,MandatoryFields,QuoteInvoiceTitle,QuoteBodyText,QuoteValidityNumberOfRU,QuoteValidityRefUnit"
        ' VBtoSQLEgal produces the comparison and the literal, as it does in Update's WHERE
        ' clause. The same code value therefore selects the row that Update later writes.
        SQLQuery = SQLQuery & " FROM Config WHERE CompanyCode" & CompanyCode.VBtoSQLEgal

        Find = GGlobal.GGCI.ExecuteQueryWithResult(SQLQuery, rs, rowCount)

        If Find Then
            ' No row for this company.
            If rowCount = 0 Then
                ' An empty company code inserts nothing. Defaults are still loaded below and Find
                ' stays True.
                If Not CompanyCode.Value = "" Then
                    ' The VALUES list is positional and must keep the same order and count as this
                    ' column list: CompanyCode plus 45 values. For example, -1 goes to SaleHisto,
                    ' 1 and 1 to IdClient and CardQuantity, 0, 0, 1 to SmallOrderInvoice,
                    ' BigOrderInvoice and OrderInvoiceCopyQuantity, 1 to MandatoryFields and 0, 0
                    ' to the two quote validity columns. Every other column gets NULL.
                    SQLQuery = "INSERT INTO Config (CompanyCode, InfoListCountry, ILCountry_CompanyCode, InfoListNationality, ILNationality_CompanyCode, InfoListIdentity,"
                    SQLQuery = SQLQuery & "ILIdentity_CompanyCode, InfoListCause, ILCause_CompanyCode, InfoListHeading, ILHeading_CompanyCode, CardSystemCode, SaleHisto,"
                    SQLQuery = SQLQuery & "IdClient, CardQuantity, OrderEndPaymentType, OEndPayment_CompanyCode, OrderCreditPaymentType, OCreditPayment_CompanyCode,"
                    SQLQuery = SQLQuery & "OrderCancelReasonList, OCancelReason_CompanyCode, OrderNbDaysBeforeSale , OrderNbDaysBeforeSending, OrderSourceList,"
                    SQLQuery = SQLQuery & "OSource_CompanyCode, OSourceForQueue, OrderStatusList, OStatus_CompanyCode, OrderPrintingSupport, OPrintSupport_CompanyCode, "
                    SQLQuery = SQLQuery & "OrderInvoice, SmallOrderInvoice, BigOrderInvoice, OrderInvoiceCopyQuantity,OrderInvoiceTitle,FamilyTypeList, FamilyType_CompanyCode,"
                    SQLQuery = SQLQuery & "FamilyLinkList, FamilyLink_CompanyCode, NVCClientSelection, WarnIfNotValid,MandatoryFields,QuoteInvoiceTitle,"
                    ' Here CompanyCode goes through VBtoSQL, not VBtoSQLEgal, because the VALUES
                    ' list needs only the literal.
                    SQLQuery = SQLQuery & "QuoteBodyText,QuoteValidityNumberOfRU,QuoteValidityRefUnit) VALUES (" & CompanyCode.VBtoSQL()
                    SQLQuery = SQLQuery & ",NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,-1,1,1,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,"
                    SQLQuery = SQLQuery & "NULL,NULL,NULL,NULL,NULL,NULL,NULL,0,0,1,NULL,NULL,NULL,NULL,NULL,NULL,NULL,1,NULL,NULL,0,0)"
                    ' Find now carries the outcome of the insert, not of the select.
                    Find = GGlobal.GGCI.ExecuteQuery(SQLQuery)
                    ' This message is posted after the insert whether the insert succeeded or not.
                    GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCValidateGCConfig, EValidateGCConfig.EFindConfig, GBasic.GDeclaration.EErrorLevel.ELError, "GCConfig", "FindConfig", "", "", 0, "")
                End If
                ' Resets the in-memory fields so nothing from an earlier load survives when no row
                ' was found.
                Class_Initialize_Renamed()
                ' Class_Initialize_Renamed sets SaleHisto to False and the copy quantity to 0.
                ' These three lines override them to match the -1 and 1 that the default row
                ' stores. They also set mvarMandatoryFields, which the reset leaves alone, to 1,
                ' so the rebuild after the If block creates GMandatoryFields(1).
                mvarSaleHisto.Value = True
                mvarMandatoryFields = 1
                mvarOrderInvoiceCopyQuantity = 1
            ElseIf rowCount = 1 Then
                ' With exactly one row, the fields are mapped as in Find(), including the
                ' unchecked reads of the two delivery-note enums and the copy quantity.
                mvarInfoListCountry.SQLToVB(rs.rdoColumns("infolistcountry"))
                mvarILCountry_CompanyCode.SQLToVB(rs.rdoColumns("ILCountry_CompanyCode"))
                mvarInfoListNationality.SQLToVB(rs.rdoColumns("InfoListNationality"))
                mvarILNationality_CompanyCode.SQLToVB(rs.rdoColumns("ILNationality_CompanyCode"))
                mvarInfoListIdentity.SQLToVB(rs.rdoColumns("InfoListIdentity"))
                mvarILIdentity_CompanyCode.SQLToVB(rs.rdoColumns("ILIdentity_CompanyCode"))
                mvarInfoListCause.SQLToVB(rs.rdoColumns("InfoListCause"))
                mvarILCause_CompanyCode.SQLToVB(rs.rdoColumns("ILCause_CompanyCode"))
                mvarInfoListHeading.SQLToVB(rs.rdoColumns("InfoListHeading"))
                mvarILHeading_CompanyCode.SQLToVB(rs.rdoColumns("ILHeading_CompanyCode"))
                mvarCardSystemCode.SQLToVB(rs.rdoColumns("CardSystemCode"))
                If Not (IsDBNull(rs.rdoColumns("SaleHisto").value)) Then mvarSaleHisto.Value = rs.rdoColumns("SaleHisto").value
                If Not (IsDBNull(rs.rdoColumns("IdClient").value)) Then mvarIdClient = rs.rdoColumns("IdClient").value
                If Not (IsDBNull(rs.rdoColumns("CardQuantity").value)) Then mvarCardQuantity = rs.rdoColumns("CardQuantity").value
                If Not (IsDBNull(rs.rdoColumns("NVCClientSelection").value)) Then mvarNVCClientSelection.Value = rs.rdoColumns("NVCClientSelection").value
                If Not (IsDBNull(rs.rdoColumns("WarnIfNotValid").value)) Then mvarWarnIfNotValid.Value = rs.rdoColumns("WarnIfNotValid").value
                mvarOrderEndPaymentType.SQLToVB(rs.rdoColumns("OrderEndPaymentType"))
                mvarOEndPayment_CompanyCode.SQLToVB(rs.rdoColumns("OEndPayment_CompanyCode"))
                mvarOrderCreditPaymentType.SQLToVB(rs.rdoColumns("OrderCreditPaymentType"))
                mvarOCreditPayment_CompanyCode.SQLToVB(rs.rdoColumns("OCreditPayment_CompanyCode"))
                mvarOrderCancelReasonList.SQLToVB(rs.rdoColumns("OrderCancelReasonList"))
                mvarOCancelReason_CompanyCode.SQLToVB(rs.rdoColumns("OCancelReason_CompanyCode"))
                mvarOrderNbDaysBeforeSale.SQLToVB(rs.rdoColumns("OrderNbDaysBeforeSale"))
                mvarOrderNbDaysBeforeSending.SQLToVB(rs.rdoColumns("OrderNbDaysBeforeSending"))
                mvarOrderSourceList.SQLToVB(rs.rdoColumns("OrderSourceList"))
                mvarOSource_CompanyCode.SQLToVB(rs.rdoColumns("OSource_CompanyCode"))
                mvarOSourceForQueue.SQLToVB(rs.rdoColumns("OSourceForQueue").value)
                mvarOrderStatusList.SQLToVB(rs.rdoColumns("OrderStatusList"))
                mvarOStatus_CompanyCode.SQLToVB(rs.rdoColumns("OStatus_CompanyCode"))
                mvarOrderPrintingSupport.SQLToVB(rs.rdoColumns("OrderPrintingSupport"))
                mvarOPrintSupport_CompanyCode.SQLToVB(rs.rdoColumns("OPrintSupport_CompanyCode"))
                If Not (IsDBNull(rs.rdoColumns("OrderInvoice").value)) Then mvarOrderInvoice = rs.rdoColumns("OrderInvoice").value
                mvarSmallOrderInvoice = rs.rdoColumns("SmallOrderInvoice").value
                mvarBigOrderInvoice = rs.rdoColumns("BigOrderInvoice").value
                mvarOrderInvoiceCopyQuantity = rs.rdoColumns("OrderInvoiceCopyQuantity").value
                mvarOrderInvoiceTitle.SQLToVB(rs.rdoColumns("OrderInvoiceTitle").value)
                mvarFamilyTypeList.SQLToVB(rs.rdoColumns("FamilyTypeList"))
                mvarFamilyType_CompanyCode.SQLToVB(rs.rdoColumns("FamilyType_CompanyCode"))
                mvarFamilyLinkList.SQLToVB(rs.rdoColumns("FamilyLinkList"))
                mvarFamilyLink_CompanyCode.SQLToVB(rs.rdoColumns("FamilyLink_CompanyCode"))
                If Not (IsDBNull(rs.rdoColumns("MandatoryFields").value)) Then mvarMandatoryFields = rs.rdoColumns("MandatoryFields").value Else mvarMandatoryFields = 1
                mvarQuoteInvoiceTitle.SQLToVB(rs.rdoColumns("QuoteInvoiceTitle").value)
                mvarQuoteBodyText.SQLToVB(rs.rdoColumns("QuoteBodyText").value)
                If Not (IsDBNull(rs.rdoColumns("QuoteValidityNumberOfRU").value)) Then mvarQuoteValidityNumberOfRU = rs.rdoColumns("QuoteValidityNumberOfRU").value
                If Not (IsDBNull(rs.rdoColumns("QuoteValidityRefUnit").value)) Then mvarQuoteValidityRefUnit = DirectCast(rs.rdoColumns("QuoteValidityRefUnit").value, GData.GDeclaration.ERefUnit)
            Else
                ' Reached only for a count other than 0 or 1. The error is posted, but Find keeps
                ' the select's result.
                GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCValidateGCConfig, EValidateGCConfig.EFindConfig, GBasic.GDeclaration.EErrorLevel.EInfo, "GCConfig", "FindConfig", "", "", 0, "")
            End If
        Else
            ' The query failed. Find is already False from the call above, and only the message is
            ' added.
            GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCValidateGCConfig, EValidateGCConfig.EFindConfig, GBasic.GDeclaration.EErrorLevel.EInfo, "GCConfig", "FindConfig", "", "", 0, "")
        End If

        ' Runs on every path, including failures. After a failed query, MandatoryFields therefore
        ' reflects whatever mvarMandatoryFields already held.
        _mandatoryFields = New GMandatoryFields(mvarMandatoryFields)

        ' Closed after _mandatoryFields is rebuilt. The rebuild reads only mvarMandatoryFields,
        ' not rs.
        If Not rs Is Nothing Then rs.Close()
    End Function

    ''' <summary>
    ''' Each wrapper property below is a plain pass-through, with no validation, no change tracking
    ''' and no database access. Values reach the database only through Update.
    ''' </summary>
    Public Property InfoListCountry() As GBasic.GBString
        Get
            InfoListCountry = mvarInfoListCountry
        End Get
        Set(ByVal Value As GBasic.GBString)
            ' Assigning Nothing here would leave the field Nothing, against the class summary, and
            ' the next Update or Find would then call VBtoSQL or SQLToVB on it.
            mvarInfoListCountry = Value
        End Set
    End Property

    Public Property ILCountry_CompanyCode() As GBasic.GBString
        Get
            ILCountry_CompanyCode = mvarILCountry_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarILCountry_CompanyCode = Value
        End Set
    End Property

    Public Property InfoListNationality() As GBasic.GBString
        Get
            InfoListNationality = mvarInfoListNationality
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarInfoListNationality = Value
        End Set
    End Property

    Public Property ILNationality_CompanyCode() As GBasic.GBString
        Get
            ILNationality_CompanyCode = mvarILNationality_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarILNationality_CompanyCode = Value
        End Set
    End Property

    Public Property InfoListIdentity() As GBasic.GBString
        Get
            InfoListIdentity = mvarInfoListIdentity
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarInfoListIdentity = Value
        End Set
    End Property

    Public Property ILIdentity_CompanyCode() As GBasic.GBString
        Get
            ILIdentity_CompanyCode = mvarILIdentity_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarILIdentity_CompanyCode = Value
        End Set
    End Property

    Public Property InfoListCause() As GBasic.GBString
        Get
            InfoListCause = mvarInfoListCause
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarInfoListCause = Value
        End Set
    End Property

    Public Property ILCause_CompanyCode() As GBasic.GBString
        Get
            ILCause_CompanyCode = mvarILCause_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarILCause_CompanyCode = Value
        End Set
    End Property

    Public Property InfoListHeading() As GBasic.GBString
        Get
            InfoListHeading = mvarInfoListHeading
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarInfoListHeading = Value
        End Set
    End Property

    Public Property ILHeading_CompanyCode() As GBasic.GBString
        Get
            ILHeading_CompanyCode = mvarILHeading_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarILHeading_CompanyCode = Value
        End Set
    End Property

    Public Property CardSystemCode() As GBasic.GBString
        Get
            CardSystemCode = mvarCardSystemCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCardSystemCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the wrapper whose .Value Find sets directly and whose VBtoSQL(BaseType) output Update
    ''' writes.
    ''' </summary>
    Public Property SaleHisto() As GBasic.GBBoolean
        Get
            SaleHisto = mvarSaleHisto
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarSaleHisto = Value
        End Set
    End Property

    ''' <summary>
    ''' The enum setters accept any value of the underlying type without a range check. Update
    ''' writes whatever number the field holds.
    ''' </summary>
    Public Property IdClient() As GDeclaration.EIDClient
        Get
            IdClient = mvarIdClient
        End Get
        Set(ByVal Value As GDeclaration.EIDClient)
            mvarIdClient = Value
        End Set
    End Property

    Public Property CardQuantity() As GDeclaration.ECardQuantity
        Get
            CardQuantity = mvarCardQuantity
        End Get
        Set(ByVal Value As GDeclaration.ECardQuantity)
            mvarCardQuantity = Value
        End Set
    End Property

    Public Property NVCClientSelection() As GBasic.GBBoolean
        Get
            NVCClientSelection = mvarNVCClientSelection
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarNVCClientSelection = Value
        End Set
    End Property

    Public Property WarnIfNotValid() As GBasic.GBBoolean
        Get
            WarnIfNotValid = mvarWarnIfNotValid
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarWarnIfNotValid = Value
        End Set
    End Property

    Public Property OrderEndPaymentType() As GBasic.GBString
        Get
            OrderEndPaymentType = mvarOrderEndPaymentType
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarOrderEndPaymentType = Value
        End Set
    End Property

    Public Property OEndPayment_CompanyCode() As GBasic.GBString
        Get
            OEndPayment_CompanyCode = mvarOEndPayment_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarOEndPayment_CompanyCode = Value
        End Set
    End Property

    Public Property OrderCreditPaymentType() As GBasic.GBString
        Get
            OrderCreditPaymentType = mvarOrderCreditPaymentType
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarOrderCreditPaymentType = Value
        End Set
    End Property

    Public Property OCreditPayment_CompanyCode() As GBasic.GBString
        Get
            OCreditPayment_CompanyCode = mvarOCreditPayment_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarOCreditPayment_CompanyCode = Value
        End Set
    End Property

    Public Property OrderCancelReasonList() As GBasic.GBString
        Get
            OrderCancelReasonList = mvarOrderCancelReasonList
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarOrderCancelReasonList = Value
        End Set
    End Property

    Public Property OCancelReason_CompanyCode() As GBasic.GBString
        Get
            OCancelReason_CompanyCode = mvarOCancelReason_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarOCancelReason_CompanyCode = Value
        End Set
    End Property

    Public Property OrderNbDaysBeforeSale() As GBasic.GBInteger
        Get
            OrderNbDaysBeforeSale = mvarOrderNbDaysBeforeSale
        End Get
        Set(ByVal Value As GBasic.GBInteger)
            mvarOrderNbDaysBeforeSale = Value
        End Set
    End Property

    Public Property OrderNbDaysBeforeSending() As GBasic.GBInteger
        Get
            OrderNbDaysBeforeSending = mvarOrderNbDaysBeforeSending
        End Get
        Set(ByVal Value As GBasic.GBInteger)
            mvarOrderNbDaysBeforeSending = Value
        End Set
    End Property

    Public Property OrderSourceList() As GBasic.GBString
        Get
            OrderSourceList = mvarOrderSourceList
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarOrderSourceList = Value
        End Set
    End Property

    Public Property OSource_CompanyCode() As GBasic.GBString
        Get
            OSource_CompanyCode = mvarOSource_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarOSource_CompanyCode = Value
        End Set
    End Property

    Public Property OSourceForQueue() As GBasic.GBString
        Get
            OSourceForQueue = mvarOSourceForQueue
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarOSourceForQueue = Value
        End Set
    End Property

    Public Property OrderStatusList() As GBasic.GBString
        Get
            OrderStatusList = mvarOrderStatusList
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarOrderStatusList = Value
        End Set
    End Property

    Public Property OStatus_CompanyCode() As GBasic.GBString
        Get
            OStatus_CompanyCode = mvarOStatus_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarOStatus_CompanyCode = Value
        End Set
    End Property

    Public Property OrderPrintingSupport() As GBasic.GBString
        Get
            OrderPrintingSupport = mvarOrderPrintingSupport
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarOrderPrintingSupport = Value
        End Set
    End Property

    Public Property OPrintSupport_CompanyCode() As GBasic.GBString
        Get
            OPrintSupport_CompanyCode = mvarOPrintSupport_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarOPrintSupport_CompanyCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns EOIAlways on a new object until a Find loads a non-NULL OrderInvoice column.
    ''' </summary>
    Public Property OrderInvoice() As GDeclaration.EOrderInvoice
        Get
            OrderInvoice = mvarOrderInvoice
        End Get
        Set(ByVal Value As GDeclaration.EOrderInvoice)
            mvarOrderInvoice = Value
        End Set
    End Property
    ''' <summary>
    ''' Declared here before SmallOrderInvoice, but Update and both Find overloads handle Small
    ''' first. The order of properties has no effect on the SQL.
    ''' </summary>
    Public Property BigOrderInvoice() As GData.GDeclaration.EDeliveryNoteProperties
        Get
            BigOrderInvoice = mvarBigOrderInvoice
        End Get
        Set(ByVal Value As GData.GDeclaration.EDeliveryNoteProperties)
            mvarBigOrderInvoice = Value
        End Set
    End Property

    Public Property SmallOrderInvoice() As GData.GDeclaration.EDeliveryNoteProperties
        Get
            SmallOrderInvoice = mvarSmallOrderInvoice
        End Get
        Set(ByVal Value As GData.GDeclaration.EDeliveryNoteProperties)
            mvarSmallOrderInvoice = Value
        End Set
    End Property

    ''' <summary>
    ''' No range check. A new object holds 0, a company given a default row holds 1, and Find reads
    ''' any stored number without a NULL check.
    ''' </summary>
    Public Property OrderInvoiceCopyQuantity() As Integer
        Get
            OrderInvoiceCopyQuantity = mvarOrderInvoiceCopyQuantity
        End Get
        Set(ByVal Value As Integer)
            mvarOrderInvoiceCopyQuantity = Value
        End Set
    End Property

    Public Property OrderInvoiceTitle() As GBasic.GBString
        Get
            OrderInvoiceTitle = mvarOrderInvoiceTitle
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarOrderInvoiceTitle = Value
        End Set
    End Property
    ''' <summary>
    ''' Reset to String.Empty and loaded from the raw column value, like OrderInvoiceTitle and
    ''' QuoteBodyText.
    ''' </summary>
    Public Property QuoteInvoiceTitle() As GBasic.GBString
        Get
            QuoteInvoiceTitle = mvarQuoteInvoiceTitle
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarQuoteInvoiceTitle = Value
        End Set
    End Property

    Public Property FamilyTypeList() As GBasic.GBString
        Get
            FamilyTypeList = mvarFamilyTypeList
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarFamilyTypeList = Value
        End Set
    End Property

    Public Property FamilyType_CompanyCode() As GBasic.GBString
        Get
            FamilyType_CompanyCode = mvarFamilyType_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarFamilyType_CompanyCode = Value
        End Set
    End Property

    Public Property FamilyLinkList() As GBasic.GBString
        Get
            FamilyLinkList = mvarFamilyLinkList
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarFamilyLinkList = Value
        End Set
    End Property

    Public Property FamilyLink_CompanyCode() As GBasic.GBString
        Get
            FamilyLink_CompanyCode = mvarFamilyLink_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarFamilyLink_CompanyCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Built lazily from the stored integer on first read. The setter needs a non-Nothing value,
    ''' since it calls ToInteger on it to keep mvarMandatoryFields in sync.
    ''' </summary>
    Public Property MandatoryFields() As GMandatoryFields
        Get
            ' Once built, the object stays cached until the setter or Find(CompanyCode) replaces
            ' it. For example, if it was built from 1 and Find() then reads 5, this getter still
            ' returns the object built from 1, and Update writes that object's ToInteger result.
            If _mandatoryFields Is Nothing Then _mandatoryFields = New GMandatoryFields(mvarMandatoryFields)
            Return _mandatoryFields
        End Get
        Set(ByVal value As GMandatoryFields)
            ' The object itself is kept, not copied, so later changes made on it still reach the
            ' database through the ToInteger call at the start of Update.
            _mandatoryFields = value
            mvarMandatoryFields = _mandatoryFields.ToInteger()
        End Set
    End Property

    Public Property QuoteBodyText() As GBasic.GBString
        Get
            QuoteBodyText = mvarQuoteBodyText
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarQuoteBodyText = Value
        End Set
    End Property

    ''' <summary>
    ''' Plain Integer with no range check. It is 0 on a new object and in the default row.
    ''' </summary>
    Public Property QuoteValidityNumberOfRU() As Integer
        Get
            QuoteValidityNumberOfRU = mvarQuoteValidityNumberOfRU
        End Get
        Set(ByVal Value As Integer)
            mvarQuoteValidityNumberOfRU = Value
        End Set
    End Property
    ''' <summary>
    ''' ERUNone on a new object. Find keeps the current unit when the column is NULL.
    ''' </summary>
    Public Property QuoteValidityRefUnit() As GData.GDeclaration.ERefUnit
        Get
            QuoteValidityRefUnit = mvarQuoteValidityRefUnit
        End Get
        Set(ByVal Value As GData.GDeclaration.ERefUnit)
            mvarQuoteValidityRefUnit = Value
        End Set
    End Property


    ''' <summary>
    ''' Sets the default in-memory values. It does not touch mvarMandatoryFields or
    ''' _mandatoryFields; Find(CompanyCode) sets those itself after a reset.
    ''' </summary>
    Public Sub Class_Initialize_Renamed()
        ' Public, so callers can reset a loaded object. The reset stays in memory only until
        ' Update writes it. Find(CompanyCode) also calls it when no row exists for the company.
        mvarInfoListCountry.Value = ""
        mvarILCountry_CompanyCode.Value = ""
        mvarInfoListNationality.Value = ""
        mvarILNationality_CompanyCode.Value = ""
        mvarInfoListIdentity.Value = ""
        mvarILIdentity_CompanyCode.Value = ""
        mvarInfoListCause.Value = ""
        mvarILCause_CompanyCode.Value = ""
        mvarInfoListHeading.Value = ""
        mvarILHeading_CompanyCode.Value = ""
        mvarCardSystemCode.Value = ""
        ' False here, although Find(CompanyCode) sets True right after calling this method for a
        ' company without a row.
        mvarSaleHisto.Value = False
        ' IdClient and CardQuantity get named members here, while the default row in the database
        ' stores the number 1 for each.
        mvarIdClient = GDeclaration.EIDClient.EIDCCashDesk
        mvarCardQuantity = GDeclaration.ECardQuantity.ECQOneCard
        mvarNVCClientSelection.Value = False
        mvarWarnIfNotValid.Value = False
        mvarOrderEndPaymentType.Value = ""
        mvarOEndPayment_CompanyCode.Value = ""
        mvarOrderCreditPaymentType.Value = ""
        mvarOCreditPayment_CompanyCode.Value = ""
        mvarOrderCancelReasonList.Value = ""
        mvarOCancelReason_CompanyCode.Value = ""
        mvarOrderNbDaysBeforeSale.Value = 0
        mvarOrderNbDaysBeforeSending.Value = 0
        mvarOrderSourceList.Value = ""
        mvarOSource_CompanyCode.Value = ""
        ' String.Empty and "" are the same value; both forms appear in this method.
        mvarOSourceForQueue.Value = String.Empty
        mvarOrderStatusList.Value = ""
        mvarOStatus_CompanyCode.Value = ""
        mvarOrderPrintingSupport.Value = ""
        mvarOPrintSupport_CompanyCode.Value = ""
        mvarOrderInvoice = GDeclaration.EOrderInvoice.EOIAlways
        mvarSmallOrderInvoice = GData.GDeclaration.EDeliveryNoteProperties.EDNPNone
        mvarBigOrderInvoice = GData.GDeclaration.EDeliveryNoteProperties.EDNPNone
        ' 0 here. Find(CompanyCode) overrides it with 1 after a reset, so only a new object that
        ' has not been loaded holds 0.
        mvarOrderInvoiceCopyQuantity = 0
        mvarOrderInvoiceTitle.Value = String.Empty
        mvarFamilyTypeList.Value = ""
        mvarFamilyType_CompanyCode.Value = ""
        mvarFamilyLinkList.Value = ""
        mvarFamilyLink_CompanyCode.Value = ""
        mvarQuoteInvoiceTitle.Value = String.Empty
        mvarQuoteBodyText.Value = String.Empty
        mvarQuoteValidityNumberOfRU = 0
        mvarQuoteValidityRefUnit = GData.GDeclaration.ERefUnit.ERUNone
    End Sub
    ''' <summary>
    ''' The wrappers must be created before Class_Initialize_Renamed runs, because it sets .Value on
    ''' each of them. Adding a GBasic field without creating it here would make that call fail on
    ''' Nothing.
    ''' </summary>
    Public Sub New()
        mvarInfoListCountry = New GBString
        mvarILCountry_CompanyCode = New GBString
        mvarInfoListNationality = New GBString
        mvarILNationality_CompanyCode = New GBString
        mvarInfoListIdentity = New GBString
        mvarILIdentity_CompanyCode = New GBString
        mvarInfoListCause = New GBString
        mvarILCause_CompanyCode = New GBString
        mvarInfoListHeading = New GBString
        mvarILHeading_CompanyCode = New GBString
        mvarCardSystemCode = New GBString
        mvarSaleHisto = New GBBoolean
        mvarNVCClientSelection = New GBBoolean
        mvarWarnIfNotValid = New GBBoolean
        mvarOrderEndPaymentType = New GBString
        mvarOEndPayment_CompanyCode = New GBString
        mvarOrderCreditPaymentType = New GBString
        mvarOCreditPayment_CompanyCode = New GBString
        mvarOrderCancelReasonList = New GBString
        mvarOCancelReason_CompanyCode = New GBString
        mvarOrderNbDaysBeforeSale = New GBInteger
        mvarOrderNbDaysBeforeSending = New GBInteger
        mvarOrderSourceList = New GBString
        mvarOSource_CompanyCode = New GBString
        mvarOSourceForQueue = New GBString
        mvarOrderStatusList = New GBString
        mvarOStatus_CompanyCode = New GBString
        mvarOrderPrintingSupport = New GBString
        mvarOPrintSupport_CompanyCode = New GBString
        mvarOrderInvoiceTitle = New GBString
        mvarQuoteInvoiceTitle = New GBString
        mvarQuoteBodyText = New GBString
        mvarFamilyTypeList = New GBString
        mvarFamilyType_CompanyCode = New GBString
        mvarFamilyLinkList = New GBString
        mvarFamilyLink_CompanyCode = New GBString
        ' Left Nothing so the MandatoryFields getter builds it from mvarMandatoryFields on first
        ' use.
        _mandatoryFields = Nothing

        ' Fills the defaults. mvarMandatoryFields is not set here, so it keeps the Integer default
        ' of 0 until a Find loads it or the setter runs. A getter call before that builds
        ' GMandatoryFields(0).
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Checks that a credit payment type is set, then that it exists for
    ''' OCreditPayment_CompanyCode. An empty type stops before the lookup and posts the empty-field
    ''' message. Only the lookup's success flag is used; PaymentType is only a target for it.
    ''' </summary>
    Public Function ValidateOrderCreditPaymentType() As Boolean
        Dim PaymentType As New GData.GPaymentType

        ValidateOrderCreditPaymentType = ValidateNotEmpty(mvarOrderCreditPaymentType, EValidateGCConfig.EOrderCreditPaymentType)

        If ValidateOrderCreditPaymentType Then
            ' OCreditPayment_CompanyCode is passed as it stands, with no check here, so an empty
            ' company code is left to the lookup to handle.
            ValidateOrderCreditPaymentType = UpgradeSupport.GDataGDGlobal_definst.GD.FindPaymentType(mvarOCreditPayment_CompanyCode, mvarOrderCreditPaymentType, PaymentType)
        End If
    End Function
    ''' <summary>
    ''' Posts an error naming the field and returns False when FieldValue is exactly an empty
    ''' string. A value of spaces passes.
    ''' </summary>
    Private Function ValidateNotEmpty(ByRef FieldValue As GBasic.GBString, ByRef FieldNameCode As EValidateGCConfig) As Boolean

        ' Starts True. The only path to False is the empty case below.
        ValidateNotEmpty = True

        ' The VB "=" comparison treats a Nothing string as equal to "", so a value of Nothing also
        ' counts as empty.
        If FieldValue.Value = "" Then
            ' FieldNameCode doubles as a message code in group 16, which fills in the field name
            ' shown in the message.
            GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCValidateGCConfig, EValidateGCConfig.EFieldEmpty, GBasic.GDeclaration.EErrorLevel.ELError, "GCConfig", "ValidateNotEmpty", GGlobal.MMessage.FindMessage(EGGCDomain.EGGCValidateGCConfig, FieldNameCode), "", 0, "")
            Return False
        End If

        ' Reached only when the value is not empty, so this returns the True set at the top.
        Return ValidateNotEmpty

    End Function

    ''' <summary>
    ''' Values are implicit, starting at 0, and are used as message codes in group 16. Reordering or
    ''' inserting members shifts which message each one shows.
    ''' </summary>
    Private Enum EValidateGCConfig As Integer
        ''' <summary>
        ''' The generic empty-field message. Its text takes the field name that ValidateNotEmpty
        ''' looks up from FieldNameCode.
        ''' </summary>
        EFieldEmpty
        ''' <summary>
        ''' Passed as FieldNameCode, so its message supplies the name of the credit payment field.
        ''' </summary>
        EOrderCreditPaymentType
        ''' <summary>
        ''' Both Find overloads use this code for every message they post, at ELError or EInfo level
        ''' depending on the case.
        ''' </summary>
        EFindConfig
    End Enum

End Class
