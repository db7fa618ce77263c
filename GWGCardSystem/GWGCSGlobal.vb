''' <summary>Entry point of the card-system windows: the one GGWGCardSystem of the process.</summary>
Public Class GWGCSGlobal
    Private Shared ReadOnly mvarGWGCS As New GGWGCardSystem

    Public ReadOnly Property GWGCS() As GGWGCardSystem
        Get
            Return mvarGWGCS
        End Get
    End Property
End Class

''' <summary>The choice of a card system by the operator.</summary>
Public Class GGWGCardSystem
    Public Function Init() As Boolean
        Return New GGCardSystem.GCSGlobal().GGCS.Init()
    End Function

    ''' <summary>
    ''' The card system to work with, among those other than Excluded: the only one there is, or
    ''' the one the operator picks in a list (False when there is none or the operator cancels).
    ''' The order mode and Generic do not narrow the list.
    ''' </summary>
    Public Function ChooseCardSystem(ByVal Owner As IWin32Window, ByVal OrderMode As GBasic.GBInteger, ByVal Generic As GBasic.GBBoolean, ByRef CardSystem As GGCardSystem.GCardSystem, ByVal Excluded As GGCardSystem.GDeclaration.ECardSystem) As Boolean
        Dim systems As GGCardSystem.GCollectionGCardSystem = New GGCardSystem.GCSGlobal().GGCS.MakeCardSystemList(Excluded)
        If systems.Count = 0 Then Return False
        If systems.Count = 1 Then
            CardSystem = systems(1)
            Return True
        End If
        Using window As New Form With {.FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent, .MinimizeBox = False, .MaximizeBox = False, .Size = New Drawing.Size(300, 240)}
            Dim list As New ListBox With {.Dock = DockStyle.Fill, .DisplayMember = "Text"}
            For Each cs As GGCardSystem.GCardSystem In systems
                list.Items.Add(cs.Label.Value)
            Next
            list.SelectedIndex = 0
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
            window.Controls.Add(list)
            window.Controls.Add(ok)
            window.AcceptButton = ok
            AddHandler list.DoubleClick, Sub() window.DialogResult = DialogResult.OK
            If window.ShowDialog(Owner) <> DialogResult.OK OrElse list.SelectedIndex < 0 Then Return False
            CardSystem = systems(list.SelectedIndex + 1)
            Return True
        End Using
    End Function
End Class

''' <summary>Cards of whatever card system, read on the card reader of GDevice.</summary>
Public Module GWGCardSystem
    ''' <summary>What an order is made for (the card systems are chosen for it).</summary>
    Public Enum GOrderModeEnum
        Badge
    End Enum

    ''' <summary>
    ''' The serial number of the card put on the reader of the card printer (the print support
    ''' whose paper source is the printed card production list): a badge request is queued in
    ''' GDevice for it and read by the printing task. NewBadge stays "" when there is no such
    ''' printer, no card, or the operator cancels the wait.
    ''' </summary>
    Public Sub GetNewBadgeEveryCardSystem(ByVal Owner As IWin32Window, ByRef NewBadge As GBasic.GBString)
        Dim support As GData.GPrintSupport = Nothing
        NewBadge.Value = ""
        For Each candidate As GData.GPrintSupport In GData.GPrintSupport.GetSupports(GDevice.GDeclaration.SupportTypeEnum.EPrintSupport)
            If candidate.PrinterSource.Value = GDevice.GDeclaration.EPaperSource.ePrintedCardProductionList Then
                support = candidate
                Exit For
            End If
        Next
        If support Is Nothing Then Exit Sub

        Dim session As DallaBex.GDallaBex = New DallaBex.GGCGlobal().GGC
        Dim request As New GDevice.GRequest
        request.CashDeskCode.Value = session.CashDeskCode.Value
        request.UserCode.Value = session.UserCode.Value
        request.CompanyCode.Value = session.CompanyCode.Value
        request.Code.Value = "Badge"
        request.LocalPrinterCode = support.Printer.LocalPrinterCode
        request.DistantPrinterCode = support.Printer.DistantPrinterCode
        request.RequestType = GDevice.GDeclaration.ERequestType.eGTSKBadgeOnClient
        request.PaperSource = support.PrinterSource.Value
        request.StartValidityDate.Value = Now
        request.StopValidityDate.Value = Now
        request.Status = GDevice.GDeclaration.ERequestStatus.eBeforeProcess
        If Not request.AddNew() Then Exit Sub
        GDevice.GTskPrinting.StartTskPrinting()
        If request.WaitingStatus(support.Support.Label.Value, support.Printer.PrinterName, support.Printer.LocalPrinterCode) Then
            NewBadge.Value = request.SerialNumber.Value
        Else
            request.DeleteWait()
        End If
    End Sub
End Module
