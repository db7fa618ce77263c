' Exports invoice details for a chosen date period, by disk or by network depending on
' transmissionMode. On load the form fills the start and end date boxes from the stored partial
' transmission dates, and Send stays enabled only while the two dates form a valid period. The
' first Send looks up the partial transmission date record and runs the partial invoice export.
' Each later Send re-sends through the base partial export with the same dates. mb_isFirstSend and
' the enabled state of the date boxes change together: a successful send locks the period, and a
' failed first export unlocks it for another try.
Imports GTransmission.GDeclaration
Imports GBasic.EReadingFileMode

Friend Class frmInvoicingExport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must be set before the form loads, because LoadMessage reads it to add the disk or network
    ''' suffix to the title; any other mode leaves the title without a suffix.
    ''' </summary>
    Public transmissionMode As GTransmission.GDeclaration.ETransMode
    ''' <summary>
    ''' True until a send succeeds; cmdSend_Click uses it to choose between the partial invoice
    ''' export and the base re-send.
    ''' </summary>
    Private mb_isFirstSend As Boolean
    ''' <summary>
    ''' Message indexes within the invoicing-export domain, taken by enum order (EIELblTitle = 0,
    ''' EIELFrameDate = 1).
    ''' </summary>
    Private Enum ELabel
        EIELblTitle

        EIELFrameDate

    End Enum
    ''' <summary>
    ''' Sets the title, buttons, frame and date labels from the message catalogs, then resets the
    ''' status bar.
    ''' </summary>
    Private Sub LoadMessage()
        Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDInvoicingExport, ELabel.EIELblTitle)
        Select Case transmissionMode
            Case ETransMode.ETransModeDisk
                Text = Text & " " & GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccountingExport, 1)
            Case ETransMode.ETransModeNetwork
                Text = Text & " " & GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccountingExport, 2)
        End Select

        CmdClose.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDClose)
        CmdHelp.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDHelp)
        CmdSend.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDSend)

        FrameDate.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDInvoicingExport, ELabel.EIELFrameDate)

        LblStartDate.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUIDStartDateLabel)
        LblEndDate.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUIDEndDateLabel)

        GGlobal.MDIMainWindow.MyStatusBar.State(GUI.GStatusBar.EState.EIReady, "") 'STA_READY
    End Sub
    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClose.Click
        Me.Close()
    End Sub
    Private Sub cmdSend_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSend.Click
        Dim l_gbdStartDate As GBasic.GBDate = New GBasic.GBDate
        Dim l_gbdEndDate As GBasic.GBDate = New GBasic.GBDate
        Dim l_strExtractFileName As String
        Dim NewMsgBox As GUI.GMessageBox
        Dim l_PartialTransDate As GTransmission.GPartialTransDate
        Dim l_bSuccess As Boolean

        l_strExtractFileName = String.Empty
        NewMsgBox = New GUI.GMessageBox
        l_PartialTransDate = New GTransmission.GPartialTransDate
        l_bSuccess = True

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        GGlobal.MDIMainWindow.MyStatusBar.State(GUI.GStatusBar.EState.EIReady, "") 'STA_READY

        ' CDate raises an error on text that is not a date; Send is enabled only after
        ' IsPeriodFieldValid has accepted both texts.
        l_gbdStartDate.Value = CDate(GMskStartDate.Text)
        l_gbdEndDate.Value = CDate(GMskEndDate.Text)

        If mb_isFirstSend Then
            ' Fills l_PartialTransDate for the current company and invoice-detail transmission
            ' before it is passed to the export.
            GTransmissionGTGlobal_definst.GT.FindPartialTransDate(GGlobal.UI.Company.Code, ETypeOfTransmission.INVOICE_DETAIL, l_PartialTransDate)
            l_bSuccess = GGlobal.MSendPI.ExportPartialInvoice(transmissionMode, l_gbdStartDate, l_gbdEndDate, l_PartialTransDate)

            If Not l_bSuccess Then GoTo ERROR_TRT
        Else
            l_bSuccess = GGlobal.MSendPI.SendPartialExportBase(transmissionMode, l_gbdStartDate, l_gbdEndDate)

            ' A failed re-send only restores the cursor, so the flag stays False, the dates stay
            ' locked, and the next Send retries the base export.
            If Not l_bSuccess Then
                Me.Cursor = System.Windows.Forms.Cursors.Default
                Return
            End If
        End If

        ' After any success, later sends take the base path for the same locked period.
        mb_isFirstSend = False
        GMskStartDate.GEnabled = False
        GMskEndDate.GEnabled = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Return

' A failed first export resets the first-send state and re-enables both date boxes, so the user
' can change the period and retry.
ERROR_TRT:
        GGlobal.MDIMainWindow.MyStatusBar.State(GUI.GStatusBar.EState.EIReady, "") 'STA_READY
        If l_strExtractFileName <> "" Then
            On Error Resume Next
            Kill(l_strExtractFileName)
            On Error GoTo 0
        End If
        mb_isFirstSend = True
        GMskStartDate.GEnabled = True
        GMskEndDate.GEnabled = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub frmInvoicingExport_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim l_gbdStartDate As GBasic.GBDate = New GBasic.GBDate
        Dim l_gbdEndDate As GBasic.GBDate = New GBasic.GBDate

        LoadMessage()
        CmdHelp.Enabled = False
        mb_isFirstSend = True
        ' Sets the flag before reading the stored start and end dates for the company's
        ' invoice-detail transmission into the date boxes.
        GTransmissionGTGlobal_definst.GT.GetDatesFromPTD(GGlobal.UI.Company.Code, GTransmission.GDeclaration.ETypeOfTransmission.INVOICE_DETAIL, l_gbdStartDate, l_gbdEndDate)
        GMskStartDate.Text = l_gbdStartDate.DateFormatString
        GMskEndDate.Text = l_gbdEndDate.DateFormatString

        UpdateContext()
    End Sub
    Private Sub frmInvoicingExport_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        GGlobal.MDIMainWindow.MyStatusBar.State(GUI.GStatusBar.EState.EIReady, "")
    End Sub
    Private Sub UpdateContext()
        ' Runs on load and on every change to either date box, so Send follows the current
        ' validity of the period.
        CmdSend.Enabled = GUIGUIGlobal_definst.GU.IsPeriodFieldValid(GMskStartDate.Text, GMskEndDate.Text, LblStartDate, LblEndDate)
    End Sub
    Private Sub GMskEndDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMskEndDate.Change
        UpdateContext()
    End Sub
    Private Sub GMskStartDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMskStartDate.Change
        UpdateContext()
    End Sub
End Class
