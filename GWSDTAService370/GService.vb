''' <summary>
''' The back end of a company whose access control is the SD370 server (W370): data carriers are
''' blocked, unblocked and read through GSDControl (its SD370 database, and the HS2 server when
''' GSDControl.ini names one). An identification is the data carrier "chip-serial".
''' </summary>
Public Class GService
    Inherits GWSDTAService.GContractorService

    ''' <summary>
    ''' The end date of every blocking made here, so a blocking has no real end until it is
    ''' unblocked.
    ''' </summary>
    Private Shared ReadOnly NoEnd As New Date(9999, 12, 31)

    Public Sub New(ByVal Session As GWSDTAService.ISession)
        MyBase.New(Session)
    End Sub

    Private Shared ReadOnly Property Control() As GAccessControl
        Get
            ' No current access control means GSDControl's start did not set one. Every call that
            ' needs it then fails with this error.
            If GAccessControl.CurrentAccessControl Is Nothing Then Throw New InvalidOperationException("No access control (GSDControl.ini)")
            Return GAccessControl.CurrentAccessControl
        End Get
    End Property

    Private Shared Function Carrier(ByVal Identification As Identification) As DataCarrierIdView
        Dim serial As String = If(Identification?.SerialNumber, "")
        Dim dash As Integer = serial.IndexOf("-"c)
        Dim chip As Integer
        ' The text before the first dash must be a whole number and the dash cannot be first.
        ' "7-AB12" gives chip 7 and serial "AB12"; "AB-12", "-12" and "712" give Nothing. Later
        ' dashes stay in the serial, so "7-A-B" gives "A-B".
        If dash < 1 OrElse Not Integer.TryParse(serial.Substring(0, dash), chip) Then Return Nothing
        Return New DataCarrierIdView(chip, serial.Substring(dash + 1))
    End Function

    Public Overrides Function BlockIdentifications(ByVal BlockIdentificationCallItems() As BlockIdentificationCallItem) As IdentificationError()
        Dim errors As New List(Of IdentificationError)
        For Each item As BlockIdentificationCallItem In If(BlockIdentificationCallItems, {})
            Dim card As DataCarrierIdView = Carrier(item.Identification)
            ' An unspecified start blocks from now.
            Dim start As Date = If(item.BlockingStartDateSpecified, item.BlockingStartDate, Now)
            If card Is Nothing Then
                errors.Add(New IdentificationError With {.Identification = item.Identification, .ErrorCode = 1, .ErrorMessage = "Not a data carrier"})
            ElseIf Not Control.BlockDataCarrier(Session.CompanyCode.Value, card, start, NoEnd, If(item.BlockingReasonSpecified, item.BlockingReason.ToString(), "")).Value Then
                ' Code 2 carries the suite's error text, read straight after the refused call.
                errors.Add(New IdentificationError With {.Identification = item.Identification, .ErrorCode = 2, .ErrorMessage = GBasic.GBGlobal.GB.Error.ToString()})
            End If
        Next
        Return errors.ToArray()
    End Function

    Public Overrides Function UnblockIdentifications(ByVal Identifications() As Identification) As IdentificationError()
        Dim errors As New List(Of IdentificationError)
        For Each identification As Identification In If(Identifications, {})
            Dim card As DataCarrierIdView = Carrier(identification)
            If card Is Nothing Then
                errors.Add(New IdentificationError With {.Identification = identification, .ErrorCode = 1, .ErrorMessage = "Not a data carrier"})
            ElseIf Not Control.UnblockDataCarrier(Session.CompanyCode.Value, card).Value Then
                errors.Add(New IdentificationError With {.Identification = identification, .ErrorCode = 2, .ErrorMessage = GBasic.GBGlobal.GB.Error.ToString()})
            End If
        Next
        Return errors.ToArray()
    End Function

    Private Shared Function ToPermission(ByVal View As PermissionView) As Permission
        ' ValidTo and ExpiryDate both take the end of validity, and the label serves as the
        ' validity category.
        Return New Permission With {.SerialNumber = View.AccessControlPermId, .ValidFrom = View.StartValididityDate, .ValidTo = View.EndValidityDate,
            .ExpiryDate = View.EndValidityDate, .ValidityCategoryId = View.Label, .IsUsed = View.IsAlreadyUsed}
    End Function

    Public Overrides Function GetPermission(ByVal PermissionSerialNumber As String) As Permission
        Dim view As PermissionView = Control.GetPermission(Session.CompanyCode.Value, PermissionSerialNumber)
        ' An unknown serial gives Nothing rather than an exception.
        Return If(view Is Nothing, Nothing, ToPermission(view))
    End Function

    ''' <summary>The data carrier's permissions that meet the dates given; with OnlyValidOnes, only those neither blocked nor expired.</summary>
    Public Overrides Function GetPermissions(ByVal Identification As Identification, ByVal StartDate As Date, ByVal StartDateSpecified As Boolean, ByVal EndDate As Date, ByVal EndDateSpecified As Boolean, ByVal OnlyValidOnes As Boolean) As Permission()
        Dim card As DataCarrierIdView = Carrier(Identification)
        ' Throws instead of returning an error, since the result can only hold permissions.
        If card Is Nothing Then Throw New ArgumentException("Not a data carrier: " & Identification?.SerialNumber)
        Dim permissions As New List(Of Permission)
        For Each view As PermissionView In Control.GetKeycardPermissions(Session.CompanyCode.Value, card).Permissions
            ' Dates are compared by day, so a permission ending on StartDate is kept and one
            ' ending the day before is dropped.
            If StartDateSpecified AndAlso view.EndValidityDate.Date < StartDate.Date Then Continue For
            ' A permission whose start is unknown is never dropped by EndDate.
            If EndDateSpecified AndAlso view.IsKnownStartValididityDate AndAlso view.StartValididityDate.Date > EndDate.Date Then Continue For
            ' Valid means status OK and an end no earlier than today.
            If OnlyValidOnes AndAlso (view.StatusCode <> PermissionView.StatusCodeEnum.OK OrElse view.EndValidityDate.Date < Today) Then Continue For
            permissions.Add(ToPermission(view))
        Next
        Return permissions.ToArray()
    End Function

    Public Overrides Function CheckOnlineStatus() As AccessLocationItem()
        ' A single location, "SD370", online when InitSD370 succeeds for the company.
        Return {New AccessLocationItem With {.AccessLoccationId = "SD370", .SystemOnlineFlag = New GSDGlobal().GGSD370.InitSD370(Session.CompanyCode.Value)}}
    End Function
End Class
