' Lists the cash desks whose transmission setting matches the window type (modem or network), lets
' the user select some, zips an export into the temp directory and sends that one archive to every
' selected desk, then deletes the local zip. LoadList fills the list box and the CashDesks
' collection in step, and cmdSending_Click depends on that alignment to map selections to desk
' codes. CDLists and TWType are public and must be set before the form loads, because Load reads
' both.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class frmSendingExport
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Members are passed as message ids to MMessage.FindMessage, numbered implicitly from 0, so
	''' inserting a member shifts the id of every later one.
	''' </summary>
	Private Enum ELabel
		ELTitleNetwork = 0
		ELSending
		ELClose
		ELHelp
		ELDestination
		ELTitleModem
        ELCompressing
	End Enum
	
	Const NBCHAR As Short = 32
	
	Private CashDesks As GBasic.GCollectionGBString
	Private Modify As Boolean
    Private Cal As Boolean

    Public CDLists As New GTransmission.GCollectionGCashDeskList
    Public TWType As GDeclaration.ETypeWindow
	
    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Cal = True
        Me.Close()
    End Sub
	
    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
    End Sub
	
    Private Sub cmdSending_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSending.Click
        Dim oCashDesks As New GBasic.GCollectionGBString
        Dim CashDesk As GBasic.GBString
        Dim IndexItem As Short
        Dim bResult As Boolean
        Dim ZipFile As String
        Dim FileExport As New GTransFile
        Dim DestDir As String
        Dim DestFile As String
        Dim FileList As New GCollectionGTransFile
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' CashDesks is 1-based while the list box is 0-based, hence IndexItem + 1; list entry 0
        ' maps to collection item 1 only because LoadList adds to both in the same order.
        For IndexItem = 0 To lstCashDesk.Items.Count - 1
            CashDesk = CashDesks.Item(IndexItem + 1)
            If lstCashDesk.GetSelected(IndexItem) Then
                oCashDesks.Add(CashDesk, vbNullString, Nothing, Nothing)
            End If
        Next

        ' With no selection the cursor is restored and nothing is zipped or sent.
        If oCashDesks.Count = 0 Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If
        ' The compressing message stays in the status bar only while ZipExport runs and is cleared
        ' whatever the result.
        MDIMainWindow.MyStatusBar.State(1, MMessage.FindMessage(EUIDataDomain.EUIDDSendingExport, ELabel.ELCompressing) & "...")

        DestFile = "GImportExport.zip"
        DestDir = GBasicGBGlobal_definst.GB.FSystem.GetTempDir

        ' ZipFile is the full path, while DestFile holds only the name; FileExport joins DestFile
        ' with LocalDir, so both must name the same file.
        ZipFile = DestDir & "\GImportExport.zip"
        bResult = GTrans.ZipExport(ZipFile, False, SelectedExportComment)
        MDIMainWindow.MyStatusBar.State(1, "")
        If bResult = False Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            GUI.GErrorMessage.Display(GTransmissionGTGlobal_definst.GT.Error, True, "")
            Exit Sub
        End If

        ' The temp archive is uploaded into the remote WorkTrans relative directory.
        With FileExport
            .RemotePathType = GTransmission.GDeclaration.EPathType.EPTWorkTrans
            .Filename = DestFile
            .LocalDir = DestDir
            .RemoteRelDir = "WorkTrans"
        End With
        FileList.Add(FileExport, Nothing, Nothing, Nothing)
        ' One single-file list is sent to all selected desks in a single call.
        GTrans.SendFilesToMultipleCD(GDeclaration.ELabelModel.ELModelPartGD, oCashDesks, FileList, False)

        ' Errors from Kill, such as a missing or locked file, are ignored so the form still
        ' refreshes.
        On Error Resume Next
        Kill(ZipFile)
        On Error GoTo 0

        ' Rebuilding the list also recreates CashDesks, keeping it aligned with the list box, and
        ' the first entry is then reselected.
        LoadList()
        lstCashDesk.Refresh()
        If lstCashDesk.Items.Count <> 0 Then lstCashDesk.SetSelected(0, True)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
	
    Private Sub frmSendingExport_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Modify = False

        LoadMessage()
        LoadList()

        If lstCashDesk.Items.Count <> 0 Then lstCashDesk.SetSelected(0, True)
        ' Only modem windows load an icon from the install path; network windows keep the picture
        ' box as designed.
        Select Case TWType
            Case GDeclaration.ETypeWindow.ETWModem
                picSendingExport.Image = GBasicCS.Tool.BitmapFromFile(GBasicGBGlobal_definst.GB.G7Path & "\Picture\telecom.ico")
            Case GDeclaration.ETypeWindow.ETWNetwork
        End Select
	End Sub

    Private Sub frmSendingExport_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Only the modem image was loaded from file here; it is detached from the picture box
        ' before Dispose so the control never holds a disposed image.
        If TWType = GDeclaration.ETypeWindow.ETWModem AndAlso picSendingExport.Image IsNot Nothing Then
            Dim Img As System.Drawing.Image = picSendingExport.Image
            picSendingExport.Image = Nothing
            Img.Dispose()
        End If
    End Sub
	
	Private Sub LoadMessage()
		' Any type other than network gets the modem title.
		If TWType = GDeclaration.ETypeWindow.ETWNetwork Then
            Me.Text = MMessage.FindMessage(EUIDataDomain.EUIDDSendingExport, ELabel.ELTitleNetwork)
		Else
            Me.Text = MMessage.FindMessage(EUIDataDomain.EUIDDSendingExport, ELabel.ELTitleModem)
		End If
        cmdSending.Text = MMessage.FindMessage(EUIDataDomain.EUIDDSendingExport, ELabel.ELSending)
        cmdClose.Text = MMessage.FindMessage(EUIDataDomain.EUIDDSendingExport, ELabel.ELClose)
        cmdHelp.Text = MMessage.FindMessage(EUIDataDomain.EUIDDSendingExport, ELabel.ELHelp)
        lblDestination.Text = MMessage.FindMessage(EUIDataDomain.EUIDDSendingExport, ELabel.ELDestination)
	End Sub
	
	
	Private Sub LoadList()
        Dim CDList As GTransmission.GCashDeskList
        Dim Lnew As String
        Dim myCD As GTransmission.GTransmissionConfig
        Dim bFound As Boolean
        Dim Index As Short
        Dim CashDesk As GBasic.GBString

        myCD = New GTransmission.GTransmissionConfig
        lstCashDesk.Items.Clear()
        CashDesks = New GBasic.GCollectionGBString

        For Index = 1 To CDLists.Count
            CDList = CDLists.Item(Index)
            ' FindByCashDeskCode fills the shared myCD; a desk is listed only when it is found and
            ' its Current type equals TWType, e.g. label "Front" with code "03" shows as
            ' "Front(03)".
            bFound = GTransmission.GTransmissionConfig.FindByCashDeskCode(UI.Company.Code, CDLists.Item(Index).CashDeskCode, myCD)
            If bFound And myCD.Current = TWType Then
                Lnew = CDList.CashDeskLabel.Value & "(" & CDList.CashDeskCode.Value & ")"
                CashDesk = New GBasic.GBString
                CashDesk.Value = CDList.CashDeskCode.Value
                CashDesks.Add(CashDesk, Nothing, Nothing, Nothing)

                lstCashDesk.Items.Add(Lnew)
            End If
        Next

    End Sub
	
    Private Sub lstCashDesk_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCashDesk.SelectedIndexChanged
        Modify = True
    End Sub

End Class
