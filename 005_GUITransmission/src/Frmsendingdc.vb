' Lets the user pick cash desks and sends the active season's GDevice.ini to them. The caller sets
' CDLists and TWType before the form loads. On load, captions come from the EGSending message
' group, and the list shows only desks whose transmission configuration's Current equals TWType.
' CashDesks holds the codes in the same order as the list rows, and cmdSending_Click relies on
' that order to turn selected rows back into codes for SendFilesToMultipleCD.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class frmSendingDC
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Read once by LoadList during Load, so changes after the form is shown do not reach the list.
	''' </summary>
	Public CDLists As New GTransmission.GCollectionGCashDeskList
	Public TWType As GDeclaration.ETypeWindow
	''' <summary>
	''' One-based and parallel to lstCashDesk: row N's code is item N+1. Only LoadList adds to it.
	''' </summary>
	Private CashDesks As New GBasic.GCollectionGBString
	
	Private Modify As Boolean
	Private Cal As Boolean
	
	Private Const NBSPACE As Short = 21
	'=========================================
	'Definition of the message label number
	'=========================================
	Private Enum ELabel
		ELTitleDisk = 0
		ELSending = 1
		ELClose = 2
		ELHelp = 3
		ELDestination = 4
		ELDiskette = 5
		ELMessageTitle = 6
		ELMessageSendingOk = 7
		ELMessageBad = 8
		ELTitleNetwork = 9
		ELTitleModem = 10
		ELFailure = 11
		ELSucces = 12
		ELCashDesk = 13
		ELTransmission = 14
        ELerrDescription = 15
        ERasNotConnected = 16
        ELTransfering = 17
	End Enum

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Cal = True
		Me.Close()
	End Sub
	
    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        Call GGlobal.MHelp.DisplayTopic(Me.Handle.ToInt32, "GUITransmission_PeripheralConfiguration.htm")
	End Sub
	
    Private Sub cmdSending_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSending.Click
        '========================================
        Dim CashDeskSel As New GBasic.GCollectionGBString
        Dim CashDeskCode As GBasic.GBString
        Dim GFiles As New GCollectionGTransFile
        Dim GFile As New GTransFile
        Dim CurrentDir As String
        Dim N As Short
        ' For example, row 0 maps to CashDesks item 1. Unselected rows are skipped, so CashDeskSel
        ' keeps the list order.
        For N = 0 To lstCashDesk.Items.Count - 1 Step 1
            CashDeskCode = CashDesks.Item(N + 1)
            If lstCashDesk.GetSelected(N) Then
                '-> If the cash desk is selected then have to be send
                CashDeskSel.Add(CashDeskCode)
            End If
        Next N
        '-> Have to send something
        If CashDeskSel.Count = 0 Then Exit Sub
        '-> Seasons files to be send
        CurrentDir = "LocalIni\" & UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonCode
        ' With active season code S, the file is read from GLocalPath\LocalIni\S, and LocalIni\S
        ' is sent as the relative remote directory under the package path type.
        With GFile
            .Filename = "GDevice.ini"
            .LocalDir = UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\" & CurrentDir
            .RemotePathType = GTransmission.GDeclaration.EPathType.PTPackage
            .RemoteRelDir = CurrentDir
        End With
        GFiles.Add(GFile)
        '-> Cash desks
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Call GGlobal.GTrans.SendFilesToMultipleCD(GDeclaration.ELabelModel.ELModelDeviceConfig, CashDeskSel, GFiles, True)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
	
    Private Sub frmSendingDC_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Modify = False
		LoadMessage()
		LoadList()
		' An empty list is skipped because SetSelected(0) would raise an out-of-range error there.
		' Selecting row 0 also fires SelectedIndexChanged, so Modify ends Load as True.
		If lstCashDesk.Items.Count <> 0 Then
			lstCashDesk.SetSelected(0, True)
		End If
        ' Only the modem window loads an icon, and FormClosed disposes it under the same
        ' condition.
        If TWType = GDeclaration.ETypeWindow.ETWModem Then
            picSendingDC.Image = GBasicCS.Tool.BitmapFromFile(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\Picture\telecom.ico")
        End If
	End Sub

    Private Sub frmSendingDC_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If TWType = GDeclaration.ETypeWindow.ETWModem AndAlso picSendingDC.Image IsNot Nothing Then
            ' The image is detached from the picture box before it is disposed, so the control is
            ' never left holding a disposed image.
            Dim Img As System.Drawing.Image = picSendingDC.Image
            picSendingDC.Image = Nothing
            Img.Dispose()
        End If
    End Sub
	
    Private Sub LoadMessage()
        '========================
        Select Case TWType
            Case GDeclaration.ETypeWindow.ETWDisk
                Me.Text = GGlobal.MMessage.FindMessage(GUI.GDeclaration.ETYpeMessage.EGSending, ELabel.ELTitleDisk)
            Case GDeclaration.ETypeWindow.ETWNetwork
                Me.Text = GGlobal.MMessage.FindMessage(GUI.GDeclaration.ETYpeMessage.EGSending, ELabel.ELTitleNetwork)
            Case GDeclaration.ETypeWindow.ETWModem
                Me.Text = GGlobal.MMessage.FindMessage(GUI.GDeclaration.ETYpeMessage.EGSending, ELabel.ELTitleModem)
        End Select
        ' The label numbers come from ELabel and are looked up in the EGSending message group.
        cmdSending.Text = GGlobal.MMessage.FindMessage(GUI.GDeclaration.ETYpeMessage.EGSending, ELabel.ELSending)
        cmdClose.Text = GGlobal.MMessage.FindMessage(GUI.GDeclaration.ETYpeMessage.EGSending, ELabel.ELClose)
        cmdHelp.Text = GGlobal.MMessage.FindMessage(GUI.GDeclaration.ETYpeMessage.EGSending, ELabel.ELHelp)
        lblDestination.Text = GGlobal.MMessage.FindMessage(GUI.GDeclaration.ETYpeMessage.EGSending, ELabel.ELDestination)
    End Sub
	
    Private Sub LoadList()
        '=================
        Dim GTransmissionConfig As New GTransmission.GTransmissionConfig
        Dim CashDeskCode As GBasic.GBString
        Dim CDList As GTransmission.GCashDeskList
        Dim N As Short
        Dim Found As Boolean
        Dim Str As String
        For N = 1 To CDLists.Count
            CDList = CDLists.Item(N)
            Found = GTransmission.GTransmissionConfig.FindByCashDeskCode(GGlobal.UI.Company.Code, CDLists.Item(N).CashDeskCode, GTransmissionConfig)
            ' A desk is listed only when its configuration is found and its Current type matches
            ' this window's type.
            If Found And GTransmissionConfig.Current = TWType Then
                ' The row text is the label followed by the code in brackets, for example
                ' Shop(12).
                Str = CDList.CashDeskLabel.Value & "(" & CDList.CashDeskCode.Value & ")"
                ' A fresh GBString per desk keeps each CashDesks entry a separate object.
                CashDeskCode = New GBasic.GBString
                CashDeskCode.Value = CDList.CashDeskCode.Value
                CashDesks.Add(CashDeskCode)
                lstCashDesk.Items.Add((Str))
            End If
        Next N
    End Sub

    Private Sub lstCashDesk_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCashDesk.SelectedIndexChanged
		Modify = True
	End Sub
End Class
