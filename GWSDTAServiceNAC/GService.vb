''' <summary>
''' The back end of a company whose access control is reached by the HS2 handshake only (NAC):
''' blockings go to the HS2 server as black-list records and permissions are asked of it, on the
''' [HS2] settings of GSDControl.ini. An identification is the data carrier "chip-serial".
''' </summary>
Public Class GService
    Inherits GWSDTAService.GContractorService

    Public Sub New(ByVal Session As GWSDTAService.ISession)
        MyBase.New(Session)
    End Sub

    Private Shared Function SendBlocking(ByVal Identification As Identification, ByVal Action As GGlobal.EACHS2Action) As IdentificationError
        Dim serial As String = If(Identification?.SerialNumber, "")
        Dim record As New GBlackListRecord With {.Action = Action, .BlockingType = GGlobal.EACHS2BlockingType.EACHS2BTDataCarrierBlocking, .BlockingReason = GGlobal.EACHS2BlockingReason.EACHS2BRTicketBlocked}
        record.SetCodingAndUTID(GGlobal.MakeCoding(serial), GGlobal.MakeUTID(serial))
        Dim answer As GResponseView = SendHS2(Sub(r) r.AddBlacklistRecord(record))
        If answer.Status = GResponseView.StatusEnum.Success Then Return Nothing
        Return New IdentificationError With {.Identification = Identification, .ErrorCode = 2, .ErrorMessage = "Refused by the access control: " & answer.Status.ToString()}
    End Function

    Public Overrides Function BlockIdentifications(ByVal BlockIdentificationCallItems() As BlockIdentificationCallItem) As IdentificationError()
        Dim errors As New List(Of IdentificationError)
        For Each item As BlockIdentificationCallItem In If(BlockIdentificationCallItems, {})
            Dim failure As IdentificationError = SendBlocking(item.Identification, GGlobal.EACHS2Action.EACHS2AInsert)
            If failure IsNot Nothing Then errors.Add(failure)
        Next
        Return errors.ToArray()
    End Function

    Public Overrides Function UnblockIdentifications(ByVal Identifications() As Identification) As IdentificationError()
        Dim errors As New List(Of IdentificationError)
        For Each identification As Identification In If(Identifications, {})
            Dim failure As IdentificationError = SendBlocking(identification, GGlobal.EACHS2Action.EACHS2ADelete)
            If failure IsNot Nothing Then errors.Add(failure)
        Next
        Return errors.ToArray()
    End Function

    ''' <summary>The HS2 server is asked about a data carrier, not about a permission alone: a permission serial number by itself is unknown here.</summary>
    Public Overrides Function GetPermission(ByVal PermissionSerialNumber As String) As Permission
        Return Nothing
    End Function

    ''' <summary>The permissions the HS2 server holds on the data carrier; with OnlyValidOnes, only those it does not block.</summary>
    Public Overrides Function GetPermissions(ByVal Identification As Identification, ByVal StartDate As Date, ByVal StartDateSpecified As Boolean, ByVal EndDate As Date, ByVal EndDateSpecified As Boolean, ByVal OnlyValidOnes As Boolean) As Permission()
        Dim serial As String = If(Identification?.SerialNumber, "")
        Dim answer As GResponseView = SendHS2(Sub(r) r.AddInquiryPermissions(GGlobal.MakeCoding(serial), GGlobal.MakeUTID(serial)))
        If answer.Status <> GResponseView.StatusEnum.Success OrElse answer.HSHAnswer Is Nothing Then Throw New InvalidOperationException("Access control: " & answer.Status.ToString())
        Dim permissions As New List(Of Permission)
        Dim inquiry As GInquiry = answer.HSHAnswer.GetFirstInquiry
        Do While inquiry IsNot Nothing
            Dim ticket As GTicket = inquiry.GetFirstTicket
            Do While ticket IsNot Nothing
                Dim p As GHandShake.GPermission = ticket.GetFirstPermission
                Do While p IsNot Nothing
                    If Not OnlyValidOnes OrElse Not (p.IsBlocked OrElse ticket.DataCarrierStatus = DataCarrierStatusEnum.Blocked) Then permissions.Add(New Permission With {.SerialNumber = p.UPId, .IsUsed = p.PermissionUsed})
                    p = ticket.GetNextPermission
                Loop
                ticket = inquiry.GetNextTicket
            Loop
            inquiry = answer.HSHAnswer.GetNextInquiry
        Loop
        Return permissions.ToArray()
    End Function

    Public Overrides Function CheckOnlineStatus() As AccessLocationItem()
        Return {New AccessLocationItem With {.AccessLoccationId = "HS2", .SystemOnlineFlag = SendHS2(Sub(r) Return).Status = GResponseView.StatusEnum.Success}}
    End Function
End Class
