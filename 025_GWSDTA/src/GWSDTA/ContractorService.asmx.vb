' Exposes the contractor operations as a wrapped document/literal SOAP web service whose handlers
' share one pattern and hold no business logic. Each call creates a new session through GGlobal
' and opens it with the operation's enum value. For every operation but GetVersion, it also passes
' the authentication SOAP header. It then asks GGlobal for the backend service that matches the
' session and forwards its arguments unchanged. Exceptions are written to the session's audit log
' and rethrown, so the client still gets a fault, and the session is closed on every path. The
' header is bound to one property that refuses Nothing.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Imports GDta
Imports WelbeLor.FENDEVOCommon
Imports GWSDTAService

Namespace GWSDTA

    ''' <summary>
    ''' The class implements the same IContractorService contract as the backend services that
    ''' GetService returns, so each web method forwards to the member of the same name. The binding
    ''' declares WS-I Basic Profile 1.1 conformance, which any change to the SOAP attributes below
    ''' has to keep.
    ''' </summary>
    <System.Web.Services.WebService(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractorservice")> _
    <System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
    <Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Public Class ContractorService
        Inherits System.Web.Services.WebService
        Implements GWSDTAService.IContractorService

        ''' <summary>
        ''' SoapHeader makes the ASP.NET runtime read the incoming authentication header into
        ''' AuthenticationHeaderValue before this body runs. The wrapped literal style names the
        ''' request element GetProductCatalogRequest and puts the request and the response in the
        ''' contractor messages namespace.
        ''' </summary>
        <SoapHeader("AuthenticationHeaderValue"), WebMethod(), SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/GetProductCatalog", RequestElementName:="GetProductCatalogRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Overridable Function GetProductCatalog() As <XmlElement("Catalog")> GDTACommon.Catalog Implements GWSDTAService.IContractorService.GetProductCatalog
            ' Declared outside the Try so that it is still in scope for the Return after Finally.
            Dim Catalog As GDTACommon.Catalog = Nothing

            ' A new session for each call keeps per-request state apart. The same object is used
            ' for opening, backend selection, audit logging and closing, so it must not be
            ' replaced inside the Try.
            Dim Session As ISession = GGlobal.GetSession()

            Try
                ' Open must come before GetService, because GetService reads the session's control
                ' type to choose the backend. If Open itself throws, the Catch still logs through
                ' this session and Finally still closes it.
                Call Session.Open(GDeclaration.EContractorService.GetProductCatalog, AuthenticationHeaderValue)

                ' GetService may start the application on first use, and it throws if the
                ' application still cannot initialize. That exception takes the same logging path
                ' as a backend failure.
                Catalog = GGlobal.GetService(Session).GetProductCatalog()

            Catch oException As System.Exception
                ' The failure is written to the audit log before it is rethrown, because the
                ' client receives only a SOAP fault. The log entry is written before Finally
                ' closes the session, and the Try order guarantees that sequence.
                Call Session.AddNewAuditLog(GDeclaration.ELogType.Exception, oException)
                Throw oException
            Finally
                ' Runs on success and on failure alike, so each session created above is closed
                ' exactly once.
                Call Session.Close()
            End Try

            ' Reached only when no exception escaped, so Nothing here means the backend itself
            ' returned no catalog.
            Return Catalog
        End Function

        ''' <summary>
        ''' Same wrapper as GetProductCatalog, opened with the GetContractorData operation. The
        ''' result is serialized as a single Contractor element.
        ''' </summary>
        <SoapHeader("AuthenticationHeaderValue"), WebMethod(), SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/GetContractorData", RequestElementName:="GetContractorDataRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Overridable Function GetContractorData() As <XmlElement("Contractor")> FENDEVOCommon.Contractor Implements GWSDTAService.IContractorService.GetContractorData
            Dim Contractor As FENDEVOCommon.Contractor = Nothing

            Dim Session As ISession = GGlobal.GetSession()

            Try
                Call Session.Open(GDeclaration.EContractorService.GetContractorData, AuthenticationHeaderValue)

                Contractor = GGlobal.GetService(Session).GetContractorData()

            Catch oException As System.Exception
                Call Session.AddNewAuditLog(GDeclaration.ELogType.Exception, oException)
                Throw oException
            Finally
                Call Session.Close()
            End Try

            Return Contractor
        End Function

        ''' <summary>
        ''' Each order arrives as an OrderInformationItem element in the sales namespace. IsNullable
        ''' False means items are never written as nil elements, and the confirmations come back
        ''' inside an OrderConfirmations wrapper element.
        ''' </summary>
        <SoapHeader("AuthenticationHeaderValue"), WebMethod(), SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/BookOrders", RequestElementName:="BookOrdersRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Overridable Function BookOrders(<XmlArrayItem("OrderInformationItem", Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales", IsNullable:=False)> ByVal OrderInformations() As OrderInformation) As <XmlArray("OrderConfirmations"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales", IsNullable:=False)> OrderConfirmation() Implements GWSDTAService.IContractorService.BookOrders
            Dim OrderConfirmations() As OrderConfirmation

            Dim Session As ISession = GGlobal.GetSession()

            Try
                Call Session.Open(GDeclaration.EContractorService.BookOrders, AuthenticationHeaderValue)

                ' The whole array goes to the backend in one call, so all per-order handling is
                ' left to the selected service, including an empty or missing array.
                OrderConfirmations = GGlobal.GetService(Session).BookOrders(OrderInformations)

            Catch ooException As System.Exception
                Call Session.AddNewAuditLog(GDeclaration.ELogType.Exception, ooException)
                Throw ooException
            Finally
                Call Session.Close()
            End Try

            ' Reached only after a successful backend call, by which point Finally has already
            ' closed the session.
            Return OrderConfirmations
        End Function

        ''' <summary>
        ''' CancelItems and CancelTicketItems both answer with a CancelationErrorList element in the
        ''' common namespace. A client can tell the two apart only by the SOAP action and the
        ''' request element.
        ''' </summary>
        <SoapHeader("AuthenticationHeaderValue"), WebMethod(), SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/CancelItems", RequestElementName:="CancelItemsRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Overridable Function CancelItems(<XmlArrayItem(IsNullable:=False)> ByVal ItemIdentifiers() As FENDEVOCommon.ItemIdentifier) As <XmlArray("CancelationErrorList"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common", IsNullable:=False)> FENDEVOCommon.CancelationError() Implements GWSDTAService.IContractorService.CancelItems
            Dim CancelationErrors() As FENDEVOCommon.CancelationError

            Dim Session As ISession = GGlobal.GetSession()

            Try
                Call Session.Open(GDeclaration.EContractorService.CancelItems, AuthenticationHeaderValue)

                ' The result is the backend's array of cancelation errors, returned as it is.
                CancelationErrors = GGlobal.GetService(Session).CancelItems(ItemIdentifiers)

            Catch oException As System.Exception
                Call Session.AddNewAuditLog(GDeclaration.ELogType.Exception, oException)
                Throw oException
            Finally
                Call Session.Close()
            End Try

            Return CancelationErrors
        End Function

        ''' <summary>
        ''' The attributes are listed in a different order here, but SoapHeaderAttribute is the same
        ''' attribute as SoapHeader, so the header is bound exactly as in the other methods.
        ''' </summary>
        <WebMethod(), SoapHeaderAttribute("AuthenticationHeaderValue"), SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/CancelTicketItems", RequestElementName:="CancelTicketItemsRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Overridable Function CancelTicketItems(<XmlArrayItem(IsNullable:=False)> ByVal TicketItemIdentifiers() As FENDEVOCommon.TicketItemIdentifier) As <XmlArray("CancelationErrorList"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common", IsNullable:=False)> FENDEVOCommon.CancelationError() Implements GWSDTAService.IContractorService.CancelTicketItems
            Dim CancelationErrors() As FENDEVOCommon.CancelationError

            Dim Session As ISession = GGlobal.GetSession()

            Try
                Call Session.Open(GDeclaration.EContractorService.CancelTicketItems, AuthenticationHeaderValue)

                ' Ticket item identifiers go to the backend exactly as received, with no filtering
                ' or validation at this layer.
                CancelationErrors = GGlobal.GetService(Session).CancelTicketItems(TicketItemIdentifiers)

            Catch oException As System.Exception
                Call Session.AddNewAuditLog(GDeclaration.ELogType.Exception, oException)
                Throw oException
            Finally
                Call Session.Close()
            End Try

            Return CancelationErrors
        End Function

        ''' <summary>
        ''' The block call items carry no explicit item namespace, while the Identification items of
        ''' the unblock call are in the common namespace. Both operations return their errors as an
        ''' IdentificationErrorList.
        ''' </summary>
        <SoapHeader("AuthenticationHeaderValue"), WebMethod(), SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/BlockIdentifications", RequestElementName:="BlockIdentificationsRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Overridable Function BlockIdentifications(<XmlArrayItem(IsNullable:=False)> ByVal BlockIdentificationCallItems() As BlockIdentificationCallItem) As <XmlArray("IdentificationErrorList"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common", IsNullable:=False)> FENDEVOCommon.IdentificationError() Implements GWSDTAService.IContractorService.BlockIdentifications
            Dim IdentificationErrors() As FENDEVOCommon.IdentificationError

            Dim Session As ISession = GGlobal.GetSession()

            Try
                Call Session.Open(GDeclaration.EContractorService.BlockIdentifications, AuthenticationHeaderValue)

                IdentificationErrors = GGlobal.GetService(Session).BlockIdentifications(BlockIdentificationCallItems)

            Catch oException As System.Exception
                Call Session.AddNewAuditLog(GDeclaration.ELogType.Exception, oException)
                Throw oException
            Finally
                Call Session.Close()
            End Try

            Return IdentificationErrors
        End Function

        <SoapHeader("AuthenticationHeaderValue"), WebMethod(), SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/UnblockIdentifications", RequestElementName:="UnblockIdentificationsRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Overridable Function UnblockIdentifications(<XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common", IsNullable:=False)> ByVal Identifications() As GDTACommon.Identification) As <XmlArray("IdentificationErrorList"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common", IsNullable:=False)> FENDEVOCommon.IdentificationError() Implements GWSDTAService.IContractorService.UnblockIdentifications
            Dim IdentificationErrors() As FENDEVOCommon.IdentificationError

            Dim Session As ISession = GGlobal.GetSession()

            Try
                Call Session.Open(GDeclaration.EContractorService.UnblockIdentifications, AuthenticationHeaderValue)

                IdentificationErrors = GGlobal.GetService(Session).UnblockIdentifications(Identifications)

            Catch oException As System.Exception
                Call Session.AddNewAuditLog(GDeclaration.ELogType.Exception, oException)
                Throw oException
            Finally
                Call Session.Close()
            End Try

            Return IdentificationErrors
        End Function

        ''' <summary>
        ''' Putting the three attributes on separate lines means the same as listing them together.
        ''' Consumption identifiers are read from the sales namespace, and consumption items are
        ''' written back there under a ConsumptionList element.
        ''' </summary>
        <SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/CheckOrderConsumptionStatus", RequestElementName:="CheckOrderConsumptionStatusRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        <SoapHeader("AuthenticationHeaderValue")> _
        <WebMethod()> _
        Public Overridable Function CheckOrderConsumptionStatus(<XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales", IsNullable:=False)> ByVal ConsumptionIdentifierList() As FENDEVOCommon.ConsumptionIdentifier) As <XmlArray("ConsumptionList"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales", IsNullable:=False)> FENDEVOCommon.ConsumptionItem() Implements GWSDTAService.IContractorService.CheckOrderConsumptionStatus
            Dim ConsumptionItems() As FENDEVOCommon.ConsumptionItem

            Dim Session As ISession = GGlobal.GetSession()

            Try
                Call Session.Open(GDeclaration.EContractorService.CheckOrderConsumptionStatus, AuthenticationHeaderValue)

                ' The identifier list goes through in one call, and the order of the returned
                ' items is set by the backend.
                ConsumptionItems = GGlobal.GetService(Session).CheckOrderConsumptionStatus(ConsumptionIdentifierList)

            Catch oException As System.Exception
                Call Session.AddNewAuditLog(GDeclaration.ELogType.Exception, oException)
                Throw oException
            Finally
                Call Session.Close()
            End Try

            Return ConsumptionItems
        End Function

        ''' <summary>
        ''' Takes no arguments besides the header. The result is serialized under
        ''' SystemAvailabilities, with the items in the contractor namespace.
        ''' </summary>
        <WebMethod(), SoapHeaderAttribute("AuthenticationHeaderValue"), SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/CheckOnlineStatus", RequestElementName:="CheckOnlineStatusRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Overridable Function CheckOnlineStatus() As <XmlArray("SystemAvailabilities"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractor", IsNullable:=False)> FENDEVOCommon.AccessLocationItem() Implements GWSDTAService.IContractorService.CheckOnlineStatus
            Dim AccessLocationItems() As FENDEVOCommon.AccessLocationItem

            Dim Session As ISession = GGlobal.GetSession()

            Try
                Call Session.Open(GDeclaration.EContractorService.CheckOnlineStatus, AuthenticationHeaderValue)

                ' Which locations are reported depends entirely on the backend that the session's
                ' control type selects.
                AccessLocationItems = GGlobal.GetService(Session).CheckOnlineStatus()

            Catch oException As System.Exception
                Call Session.AddNewAuditLog(GDeclaration.ELogType.Exception, oException)
                Throw oException
            Finally
                Call Session.Close()
            End Try

            Return AccessLocationItems
        End Function

        ''' <summary>
        ''' The serial number is a plain string element. If the element is missing, the backend
        ''' receives Nothing and must handle it.
        ''' </summary>
        <SoapHeader("AuthenticationHeaderValue"), WebMethod(), SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/GetPermission", RequestElementName:="GetPermissionRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Overridable Function GetPermission(ByVal PermissionSerialNumber As String) As <XmlElement("Permission")> FENDEVOCommon.Permission Implements GWSDTAService.IContractorService.GetPermission
            Dim Permission As FENDEVOCommon.Permission
            Dim Session As ISession = GGlobal.GetSession()

            Try
                Call Session.Open(GDeclaration.EContractorService.GetPermission, AuthenticationHeaderValue)

                Permission = GGlobal.GetService(Session).GetPermission(PermissionSerialNumber)

            Catch oException As System.Exception
                Call Session.AddNewAuditLog(GDeclaration.ELogType.Exception, oException)
                Throw oException
            Finally
                Call Session.Close()
            End Try

            Return Permission
        End Function

        ''' <summary>
        ''' StartDateSpecified and EndDateSpecified carry XmlIgnore, so they are not request
        ''' elements of their own. They are forwarded next to their dates, because without them a
        ''' missing date could not be told apart from the default value of Date.
        ''' </summary>
        <SoapHeader("AuthenticationHeaderValue"), WebMethod(), SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/GetPermissions", RequestElementName:="GetPermissionsRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Overridable Function GetPermissions(ByVal Identification As GDTACommon.Identification, ByVal StartDate As Date, <XmlIgnore()> ByVal StartDateSpecified As Boolean, ByVal EndDate As Date, <XmlIgnore()> ByVal EndDateSpecified As Boolean, ByVal OnlyValidOnes As Boolean) As <XmlArray("Permissions"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/permission", IsNullable:=False)> FENDEVOCommon.Permission() Implements GWSDTAService.IContractorService.GetPermissions
            Dim Permissions() As FENDEVOCommon.Permission
            Dim Session As ISession = GGlobal.GetSession()

            Try
                Call Session.Open(GDeclaration.EContractorService.GetPermissions, AuthenticationHeaderValue)

                ' Arguments are forwarded by position, so the backend signature must keep the same
                ' order. Swapping StartDate and EndDate would still compile, because both are
                ' Date.
                Permissions = GGlobal.GetService(Session).GetPermissions(Identification, StartDate, StartDateSpecified, EndDate, EndDateSpecified, OnlyValidOnes)

            Catch oException As System.Exception
                Call Session.AddNewAuditLog(GDeclaration.ELogType.Exception, oException)
                Throw oException
            Finally
                Call Session.Close()
            End Try

            Return Permissions
        End Function

        ''' <summary>
        ''' The block items and the returned PermissionErrorList use the same permission and common
        ''' namespaces as UnblockPermissions, so both calls report failures in the same shape.
        ''' </summary>
        <SoapHeader("AuthenticationHeaderValue"), WebMethod(), SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/BlockPermissions", RequestElementName:="BlockPermissionsRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Overridable Function BlockPermissions(<XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/permission", IsNullable:=False)> ByVal BlockPermissionCallItems() As BlockPermissionCallItem) As <XmlArray("PermissionErrorList"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common", IsNullable:=False)> FENDEVOCommon.PermissionError() Implements GWSDTAService.IContractorService.BlockPermissions
            Dim PermissionErrors() As FENDEVOCommon.PermissionError
            Dim Session As ISession = GGlobal.GetSession()

            Try
                Call Session.Open(GDeclaration.EContractorService.BlockPermissions, AuthenticationHeaderValue)

                PermissionErrors = GGlobal.GetService(Session).BlockPermissions(BlockPermissionCallItems)

            Catch oException As System.Exception
                Call Session.AddNewAuditLog(GDeclaration.ELogType.Exception, oException)
                Throw oException
            Finally
                Call Session.Close()
            End Try

            Return PermissionErrors
        End Function

        ''' <summary>
        ''' Each serial number is a bare string element named PermissionSerialNumber. Without
        ''' ElementName, the items would be serialized under the default item name for strings.
        ''' </summary>
        <SoapHeader("AuthenticationHeaderValue"), WebMethod(), SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/UnblockPermissions", RequestElementName:="UnblockPermissionsRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Overridable Function UnblockPermissions(<XmlArrayItem(ElementName:="PermissionSerialNumber", Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/permission", IsNullable:=False)> ByVal PermissionSerialNumbers() As String) As <XmlArray("PermissionErrorList"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common", IsNullable:=False)> FENDEVOCommon.PermissionError() Implements GWSDTAService.IContractorService.UnblockPermissions
            Dim PermissionErrors() As FENDEVOCommon.PermissionError
            Dim Session As ISession = GGlobal.GetSession()

            Try
                Call Session.Open(GDeclaration.EContractorService.UnblockPermissions, AuthenticationHeaderValue)

                PermissionErrors = GGlobal.GetService(Session).UnblockPermissions(PermissionSerialNumbers)

            Catch oException As System.Exception
                Call Session.AddNewAuditLog(GDeclaration.ELogType.Exception, oException)
                Throw oException
            Finally
                Call Session.Close()
            End Try

            Return PermissionErrors
        End Function


        ''' <summary>
        ''' The version is returned as a single Version element inside the wrapped GetVersionRequest
        ''' response.
        ''' </summary>
        <SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/GetVersion", RequestElementName:="GetVersionRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        <WebMethod()> _
        <SoapHeaderAttribute("AuthenticationHeaderValue")> _
        Public Overridable Function GetVersion() As <XmlElement("Version")> FENDEVOCommon.Version Implements GWSDTAService.IContractorService.GetVersion
            Dim Version As FENDEVOCommon.Version = Nothing

            Dim Session As ISession = GGlobal.GetSession()

            Try
                ' This is the only operation whose session is opened without the authentication
                ' header, so a client's header is not handed to Open here.
                Call Session.Open(GDeclaration.EContractorService.GetVersion)

                ' The version comes from whichever backend the session's control type selects, not
                ' from this web layer.
                Version = GGlobal.GetService(Session).GetVersion()

            Catch oException As System.Exception
                Call Session.AddNewAuditLog(GDeclaration.ELogType.Exception, oException)
                Throw oException
            Finally
                Call Session.Close()
            End Try

            Return Version
        End Function

        ''' <summary>
        ''' Starts as a new header object rather than Nothing, and the setter refuses Nothing, so
        ''' code that reads the property never sees Nothing.
        ''' </summary>
        Private _AuthenticationHeaderValue As New GDTACommon.AuthenticationHeader
        <XmlElement(ElementName:="AuthenticationHeaderValue")> _
        Public Property AuthenticationHeaderValue As GDTACommon.AuthenticationHeader
            Get
                Return _AuthenticationHeaderValue
            End Get
            Set(ByVal value As GDTACommon.AuthenticationHeader)
                ' A Nothing value throws ArgumentNullException naming the property and leaves the
                ' current header in place.
                If (value Is Nothing) Then
                    Throw New System.ArgumentNullException("AuthenticationHeaderValue")
                Else
                    _AuthenticationHeaderValue = value
                End If
            End Set
        End Property
    End Class
End Namespace
