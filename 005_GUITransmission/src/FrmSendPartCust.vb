' Shows a list of cash desks whose transmission setting matches SubMediaType and sends one zip
' file to the ones the user selects. The caller fills CsDkLists and sets SubMediaType before the
' form loads, because Load uses both to build the list and choose the title and picture. LoadList
' fills the list box and the private CashDesks collection together, so a desk has the same
' position in both. The send handler uses that pairing to turn selected rows into desk codes,
' sends the file, and then rebuilds both lists.
Option Strict Off
Option Explicit On

Imports GTransmission.GDeclaration
Imports GUI.GDeclaration
Imports GBasic.GErrorHandler

Friend Class FrmSendPartCust
	Inherits System.Windows.Forms.Form
	
	Private Const NBCHAR As Short = 32
	
	''' <summary>
	''' Holds the desk codes in list order, 1-based, so list row i matches CashDesks.Item(i + 1).
	''' </summary>
	Private CashDesks As GBasic.GCollectionGBString
	Private Modify As Boolean
	Private Cal As Boolean
	
	''' <summary>
	''' Input supplied by the caller and read with 1-based indexes by LoadList.
	''' </summary>
	Public CsDkLists As New GTransmission.GCollectionGCashDeskList
	Public SubMediaType As GDeclaration.ETypeWindow
	
	Private Enum ELabel
		ELTitleNetwork = 0
		ELDestination
		ELTitleModem
	End Enum
	
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClose.Click
		
		Cal = True
		Me.Close()
		
	End Sub
	
	Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdHelp.Click
		
	End Sub
	
	Private Sub cmdSending_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSending.Click
		Dim CDSelected As GBasic.GCollectionGBString
		
		Dim CashDesk As GBasic.GBString
		Dim i As Short
		Dim TGTransFile As GTransFile
		Dim CollTrafile As GCollectionGTransFile
		
		
		CDSelected = New GBasic.GCollectionGBString
		TGTransFile = New GTransFile
		CollTrafile = New GCollectionGTransFile
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
        ' Converts selected rows into codes: if row 0 is selected, CashDesks.Item(1) is added.
        For i = 0 To lstCashDesk.Items.Count - 1
            CashDesk = CashDesks.Item(i + 1)
            If lstCashDesk.GetSelected(CInt(i)) Then
                CDSelected.Add(CashDesk, Nothing, Nothing, Nothing)
            End If
        Next i
		
		' If no row is selected, the cursor is restored and nothing is sent.
		If CDSelected.Count = 0 Then
			Me.Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If
		
		
		' Describes the single file to send, client.zip from the expcli folder under G7Path, going
		' to the WorkTrans remote directory.
		With TGTransFile
			.Filename = "client.zip"
			.LocalDir = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\expcli"
			.RemotePathType = GTransmission.GDeclaration.EPathType.EPTWorkTrans
			.RemoteRelDir = "WorkTrans"
		End With
		
		CollTrafile.Add(TGTransFile, Nothing, Nothing, Nothing)
		
		' The same one-file collection goes to every selected desk.
		GGlobal.GTrans.SendFilesToMultipleCD(12, CDSelected, CollTrafile, False)
		
		
		' suppression de la liste et chargement a nouveau de la liste
		lstCashDesk.Items.Clear()
		' The list box is cleared first because LoadList only appends, while LoadList replaces
		' CashDesks itself, so the two stay aligned.
		Call LoadList()
		lstCashDesk.Refresh()
		
		' Selects the first row again so that a desk stays selected after reloading.
		If lstCashDesk.Items.Count <> 0 Then
			lstCashDesk.SetSelected(0, True)
		End If
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
	
	Private Sub FrmSendPartCust_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Modify = False
		Call LoadMessage()
		
		Call LoadList()
		
		If lstCashDesk.Items.Count <> 0 Then
			lstCashDesk.SetSelected(0, True)
		End If
		
		' suivant le type de la media charger le fichier image correspondant
		Select Case SubMediaType
			' Only modem mode loads an icon from disk; network mode leaves the picture box as it
			' is.
			Case GDeclaration.ETypeWindow.ETWModem
				picSendingExport.Image = GBasicCS.Tool.BitmapFromFile(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\Picture\" & "telecom.ico")
			Case GDeclaration.ETypeWindow.ETWNetwork
		End Select
		
	End Sub
	
	Private Sub FrmSendPartCust_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		
		' Only the modem image was loaded from a file by this form, so only it is detached from
		' the control and then disposed.
		If SubMediaType = GDeclaration.ETypeWindow.ETWModem AndAlso picSendingExport.Image IsNot Nothing Then
			Dim Img As System.Drawing.Image = picSendingExport.Image
			picSendingExport.Image = Nothing
			Img.Dispose()
		End If
		
	End Sub
	
	Private Sub LoadMessage()
		
		' Any media type other than network gets the modem title.
		If SubMediaType = GDeclaration.ETypeWindow.ETWNetwork Then
			Me.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMSendPartCust, ELabel.ELTitleNetwork)
		Else
			Me.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMSendPartCust, ELabel.ELTitleModem)
		End If
		
		cmdSending.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDSend)
		CmdClose.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.Abort)
		CmdHelp.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDHelp)
		
		lblDestination.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMSendPartCust, ELabel.ELDestination)
		
	End Sub
	
	Private Sub LoadList()
		Dim CsDkList As GTransmission.GCashDeskList
		Dim CasDesk As GBasic.GBString
		Dim i As Short
		Dim Trg As GTransmission.GTransmissionConfig
		Dim StrLine As String
		Dim CDCode As String
		Dim Found As Boolean
		
		Trg = New GTransmission.GTransmissionConfig
		
		Found = True
		CashDesks = New GBasic.GCollectionGBString
		
		For i = 1 To CsDkLists.Count
			CsDkList = CsDkLists.Item(i)
			' Looks up the transmission settings for the desk in the current company; Trg receives
			' the result.
			Found = GTransmission.GTransmissionConfig.FindByCashDeskCode(GGlobal.UI.Company.Code, CsDkLists.Item(CInt(i)).CashDeskCode, Trg)
			' A desk with label "Shop" and code "07" is shown as "Shop(07)", and "07" is added to
			' CashDesks at the same position.
			If Found And (Trg.Current = SubMediaType) Then
				
				'Calcul de la longueur de la chaine pour l'affichage
				CDCode = "(" & CsDkList.CashDeskCode.Value & ")"
				'calcul de la longeur du libelle de la caisse
				StrLine = CsDkList.CashDeskLabel.Value & CDCode
				
				CasDesk = New GBasic.GBString
				CasDesk.Value = CsDkList.CashDeskCode.Value
				CashDesks.Add(CasDesk, Nothing, Nothing, Nothing)
				lstCashDesk.Items.Add(StrLine)
			End If
		Next 
		
		Trg = Nothing
		
	End Sub
	
	Private Sub lstCashDesk_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCashDesk.SelectedIndexChanged
		
		' Marks that the selection has changed since the form loaded.
		Modify = True
		
	End Sub
End Class
