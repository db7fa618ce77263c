''' <summary>The web methods of the DTA contractor service (025), which each back end does.</summary>
Public Interface IContractorService
    Function GetProductCatalog() As Catalog
    Function GetContractorData() As Contractor
    ''' <summary>
    ''' One confirmation per order, in the order given. Line errors are inside each confirmation.
    ''' </summary>
    Function BookOrders(ByVal OrderInformations() As OrderInformation) As OrderConfirmation()
    ''' <summary>
    ''' Returns only the items that could not be cancelled.
    ''' </summary>
    Function CancelItems(ByVal ItemIdentifiers() As ItemIdentifier) As CancelationError()
    Function CancelTicketItems(ByVal TicketItemIdentifiers() As TicketItemIdentifier) As CancelationError()
    ''' <summary>
    ''' Both back ends return only the entries that failed, so an empty array means all succeeded.
    ''' </summary>
    Function BlockIdentifications(ByVal BlockIdentificationCallItems() As BlockIdentificationCallItem) As IdentificationError()
    Function UnblockIdentifications(ByVal Identifications() As Identification) As IdentificationError()
    Function CheckOrderConsumptionStatus(ByVal ConsumptionIdentifierList() As ConsumptionIdentifier) As ConsumptionItem()
    Function CheckOnlineStatus() As AccessLocationItem()
    ''' <summary>
    ''' Returns Nothing when the back end cannot give the permission. CheckOrderConsumptionStatus
    ''' then reports it Valid.
    ''' </summary>
    Function GetPermission(ByVal PermissionSerialNumber As String) As Permission
    ''' <summary>
    ''' Each date applies only when its Specified flag is True.
    ''' </summary>
    Function GetPermissions(ByVal Identification As Identification, ByVal StartDate As Date, ByVal StartDateSpecified As Boolean, ByVal EndDate As Date, ByVal EndDateSpecified As Boolean, ByVal OnlyValidOnes As Boolean) As Permission()
    ''' <summary>
    ''' Returns only the serials the HS2 server refused.
    ''' </summary>
    Function BlockPermissions(ByVal BlockPermissionCallItems() As BlockPermissionCallItem) As PermissionError()
    Function UnblockPermissions(ByVal PermissionSerialNumbers() As String) As PermissionError()
    Function GetVersion() As FENDEVOCommon.Version
End Interface
