' A form that exports accounting data for a chosen period, by disk or by network according to
' transmissionMode. On load, it fills the captions and fills the start and end fields with the
' stored period for this company's accounting export. Send stays enabled only while the two date
' texts form a valid period. The first successful send does the full partial export, and later
' clicks use SendPartialExportBase. After a success the date fields are locked, so every later
' send covers the same period.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports UpgradeSupport
Friend Class frmAccountingExport
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' These values index message group 29 (EUIDDAccountingExport); EAELFrameDate = 3 gives FindMessage(EUIDataDomain.EUIDDAccountingExport, 3).
	''' </summary>
	Enum ELabel
		EAELblTitle = 0
		EAEByDisk
		EAEByNetworkModem
		EAELFrameDate
	End Enum
	
	''' <summary>
	''' Read by LoadMessage at load time to pick the title suffix, and passed to both send routines;
	''' a mode other than disk or network leaves the title without a suffix.
	''' </summary>
	Public transmissionMode As GTransmission.GDeclaration.ETransMode
	
	'à la première transmission, on doit envoyer les infos classiques et les
	'infos complémentaires : parametre TransmissionPA
	'pour cela, on intialise le mode intiial, qui est celui à la première transmission
	'après ce traitement on affectera FirstTrans a False
	Private mb_isFirstSend As Boolean
	
	
	Private Sub LoadMessage()
        Text = MMessage.FindMessage(EUIDataDomain.EUIDDAccountingExport, ELabel.EAELblTitle)
		' Only the disk and network modes add a suffix; any other value keeps the bare title.
		Select Case transmissionMode
			Case GTransmission.GDeclaration.ETransMode.ETransModeDisk
				Text = Text & " " & MMessage.FindMessage(EUIDataDomain.EUIDDAccountingExport, ELabel.EAEByDisk)
			Case GTransmission.GDeclaration.ETransMode.ETransModeNetwork
				Text = Text & " " & MMessage.FindMessage(EUIDataDomain.EUIDDAccountingExport, ELabel.EAEByNetworkModem)
		End Select
        CmdClose.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDClose)
        CmdHelp.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDHelp)
		cmdSend.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDSend)
		FrameDate.Text = MMessage.FindMessage(EUIDataDomain.EUIDDAccountingExport, ELabel.EAELFrameDate)
        lblStartDate.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUIDStartDateLabel)
        lblEndDate.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUIDEndDateLabel)
		MDIMainWindow.MyStatusBar.State(1, "")
	End Sub
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClose.Click
		Me.Close()
	End Sub
	
	Private Sub cmdSend_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSend.Click
		Dim progress As GBasic.GBProgressBar
		
		Dim wDateBegining As GBasic.GBDate
		Dim wDateEnd As GBasic.GBDate
		
		Dim sPath As String = String.Empty
		Dim gMBox As New GUI.GMessageBox
		
		Dim res As Boolean
		Dim pstPATransmission As New GTransmission.GPartialTransDate
		
		
        progress = New GBasic.GBProgressBar()

        res = True
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor 'sablier
		MDIMainWindow.MyStatusBar.State(1, "")
		
		wDateBegining = New GBasic.GBDate
		wDateEnd = New GBasic.GBDate
		
		' These texts were last checked by UpdateContext, which keeps Send disabled while
		' IsPeriodFieldValid rejects them.
		wDateBegining.Value = CDate(GMskStartDate.Text)
		wDateEnd.Value = CDate(GMskEndDate.Text)
		
		
		If mb_isFirstSend Then 
			' pstPATransmission is handed to FindPartialTransDate for this company and the
			' accounting-export type before ExportPartialAccount receives it.
			UpgradeSupport.GTransmissionGTGlobal_definst.GT.FindPartialTransDate(GGlobal.UI.Company.Code, GTransmission.GDeclaration.ETypeOfTransmission.ETAccountingExport, pstPATransmission)
			res = MSendPA.ExportPartialAccount(transmissionMode, wDateBegining, wDateEnd, pstPATransmission)
			' Failure jumps to ErrorPath, which keeps first-send mode and leaves the dates
			' editable, so the next click retries the full export.
			If Not res Then GoTo ErrorPath
		Else
			res = MSendPA.SendPartialExportBase(transmissionMode, wDateBegining, wDateEnd)
			' A failed later send only restores the cursor; the flag stays False and the date
			' fields stay locked.
			If res = False Then
				Me.Cursor = System.Windows.Forms.Cursors.Default 'flecheee
				Exit Sub
			End If
		End If
		' After success, later clicks take the SendPartialExportBase branch with the locked
		' period.
		mb_isFirstSend = False
		
		GMskStartDate.GEnabled = False
		GMskEndDate.GEnabled = False
		Me.Cursor = System.Windows.Forms.Cursors.Default 'flecheee
        Exit Sub
		
ErrorPath: 
		' if an error occured, let's inform the user and delete the
		' distination file
		
		MDIMainWindow.MyStatusBar.State(1, "")
		
		If sPath <> "" Then 
			On Error Resume Next
			Kill(sPath)
			On Error GoTo 0
		End If
		
		mb_isFirstSend = True
		
		GMskStartDate.GEnabled = True
		GMskEndDate.GEnabled = True
		
		Me.Cursor = System.Windows.Forms.Cursors.Default 'flecheee
    End Sub
	
	Private Sub frmAccountingExport_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim mLDate As GBasic.GBDate
		Dim mRDate As GBasic.GBDate
		
		mLDate = New GBasic.GBDate
		mRDate = New GBasic.GBDate
		
		Call LoadMessage()
		
		CmdHelp.Enabled = False
		
		' The first click after loading always takes the full ExportPartialAccount branch.
		mb_isFirstSend = True
		
		' Fills mLDate and mRDate with the stored period for this company's accounting export;
		' their DateFormatString values become the field texts.
		UpgradeSupport.GTransmissionGTGlobal_definst.GT.GetDatesFromPTD(GGlobal.UI.Company.Code, GTransmission.GDeclaration.ETypeOfTransmission.ETAccountingExport, mLDate, mRDate)
		
		GMskStartDate.Text = mLDate.DateFormatString
		GMskEndDate.Text = mRDate.DateFormatString
		
		' Sets the Send button's state for the loaded dates.
		Call UpdateContext()
		
	End Sub
	
	Private Sub frmAccountingExport_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
		
		' Clears the status bar state that this form set while open.
		MDIMainWindow.MyStatusBar.State(1, "")
		
	End Sub
	
	'Cette fonction gere l'état du bouton ENVOI
	Private Sub UpdateContext()
		' Both label controls are passed along with the two texts; Send is enabled only when the
		' check returns True.
		cmdSend.Enabled = UpgradeSupport.GUIGUIGlobal_definst.GU.IsPeriodFieldValid(GMskStartDate.Text, GMskEndDate.Text, lblStartDate, lblEndDate)
	End Sub
	
	Private Sub GMskEndDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMskEndDate.Change
		' Each edit to either date re-checks the period, so Send follows the current texts.
		Call UpdateContext()
	End Sub
	
	Private Sub GMskStartDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMskStartDate.Change
		Call UpdateContext()
	End Sub
End Class
