' Handles the client list's header clicks and its New, Open and Print buttons. The header handler
' and the grid redisplay share the ColOrder and DescOrder fields to track sorting. New and Open
' show the mdiClient dialog, and either can close this list afterwards. Print builds a list of
' reports, gets the user's choice, reads the report file name from configuration, sets up CR1 and
' passes the choice to Edit.
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports VB6 = GBasicCS.GlobalVB6
Partial Friend Class frmClientList
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clicking the header of the column already sorted flips DescOrder, and clicking another
    ''' column sorts it ascending. For example, two clicks on column 2 give ascending, then
    ''' descending. Nothing happens while myLimit is Nothing.
    ''' </summary>
    Private Sub TDBGrid1_HeadClick(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
        If Not myLimit Is Nothing Then
            Me.Cursor = Cursors.WaitCursor
            If eventArgs.ColIndex = ColOrder Then
                DescOrder = Not DescOrder
            Else
                DescOrder = False
            End If
            ColOrder = eventArgs.ColIndex
            DisplayClients()
            Me.Cursor = Cursors.Default
        End If
    End Sub

	
    Private Sub cmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
        Dim myClientFicheF As mdiClient

        Me.Cursor = Cursors.WaitCursor
        Me.Cursor = Cursors.Default
        myClientFicheF = New mdiClient
        myClientFicheF.DefaultName = GMaskName.Text
        myClientFicheF.DefaultSurname = GMaskSurname.Text
        ' Create = True opens the client form for a new record, prefilled from the name and
        ' surname mask texts.
        myClientFicheF.Create = True
        myClientFicheF.ShowDialog()
        myClientFicheF.Dispose()
        ' The dialog can ask for the client list to close as well, which is checked after it
        ' returns.
        If myClientFicheF.bCloseClientList Then Me.Close()
    End Sub

	Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
		Dim myCliCode As GBasic.GBString
		Dim myClientFicheF As mdiClient

		myCliCode = New GBasic.GBString
		
		' A negative bookmark means no row is selected, so nothing opens.
		If VB.Val(TL.Bookmark) < 0 Then Exit Sub
		
		Me.Cursor = Cursors.WaitCursor
		Me.Cursor = Cursors.Default
		' The first grid column holds the client code used in every branch below.
		myCliCode.Value = TL.Columns(0).Text
		
		' Search, list and client modes open the card for editing. New-card mode passes the code
		' back through the global client and closes. Sale, no-criteria and family modes close only
		' when FindClient loads the client.
		Select Case GGlobal.WindowMode
			Case DallaBex.GDeclaration.ECallMode.ECMSearch, DallaBex.GDeclaration.ECallMode.ECMList, DallaBex.GDeclaration.ECallMode.ECMClient
				myClientFicheF = New mdiClient
                myClientFicheF.CliCode.Value = myCliCode.Value
				myClientFicheF.Create = False
				myClientFicheF.ShowDialog()
				myClientFicheF.Dispose()
				If myClientFicheF.bCloseClientList Then
                Me.Close()
            End If
        Case DallaBex.GDeclaration.ECallMode.ECMNewCard
            DallaBexGGCGlobal_definst.GGC.Client = New DallaBex.GClient()
            DallaBexGGCGlobal_definst.GGC.Client.CompanyCode.Value = DallaBexGGCGlobal_definst.GGC.CompanyCode.Value
            DallaBexGGCGlobal_definst.GGC.Client.Code.Value = myCliCode.Value
            Me.Close()
        Case DallaBex.GDeclaration.ECallMode.ECMSale, DallaBex.GDeclaration.ECallMode.ECMWithoutCriteria, DallaBex.GDeclaration.ECallMode.ECMFamily
            DallaBexGGCGlobal_definst.GGC.Client = New DallaBex.GClient

            If DallaBexGGCGlobal_definst.GGC.FindClient(DallaBexGGCGlobal_definst.GGC.CompanyCode, myCliCode, DallaBexGGCGlobal_definst.GGC.Client) Then
                Me.Close()
            End If
        End Select
    End Sub


    Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
        Dim myStr As String
        Dim myDestination As GUI.GReportViewer.DestinationEnum
        Dim myReportFileName As String = ""
        Dim myCol As GBasic.GCollectionGMessage
        Dim myCommand As String = ""
        Dim myIndex, i As Integer
        Dim myres As Boolean
        myres = False
        myCol = New GBasic.GCollectionGMessage
        GGlobal.MMessage.GetList(GGlobal.ETableCode.GTableLists, myCol)

        Dim myCompany As GData.GCompany
        myCompany = New GData.GCompany
        ' A company that is not found is treated as Nothing, which keeps every list entry.
        If GDataGDGlobal_definst.GD.FindCompany(DallaBexGGCGlobal_definst.GGC.CompanyCode, myCompany) = False Then myCompany = Nothing

        If Not myCompany Is Nothing Then
            ' Without the SEPLoyaltyMilesCard permission, the entry whose text matches message 3
            ' is removed. The loop keeps the last match, and -1 means there is none.
            If Not myCompany.Allow("SEPLoyaltyMilesCard") Then
                myIndex = -1
                myStr = GGlobal.MMessage.FindMessage(GGlobal.ETableCode.GTableLists, 3)
                For i = 1 To myCol.Count
                    If myCol(i).Message = myStr Then
                        myIndex = i
                    End If
                Next i
                If myIndex >= 0 Then
                    myCol.Remove((myIndex))
                End If
            End If
        End If

        ' ShowPrintList fills myDestination and myCommand from the user's choice, and the command
        ' then selects the configuration key.
        GUIGUIGlobal_definst.GU.ShowPrintList(myCol, myDestination, myCommand, True, "")
        Select Case myCommand
            Case "0"
                myres = GGlobal.GWGCI.Config.ReadString("ClientList", "ReportList", "", myReportFileName, False)
            Case "1"
                myres = GGlobal.GWGCI.Config.ReadString("ClientList", "ReportListDet", "", myReportFileName, False)
            Case "2"
                myres = GGlobal.GWGCI.Config.ReadString("ClientList", "Report", "", myReportFileName, False)
            Case "3"
                ' Only the miles report has a default file name for when its key is absent.
                myres = GGlobal.GWGCI.Config.ReadString("ClientList", "ReportListMiles", "DesignReport\ClientListMiles.rpt", myReportFileName, False)
        End Select
        ' myres stays False for an unknown command or a failed read, so no report is set up.
        If myres Then
            Me.Cursor = Cursors.WaitCursor
            CR1.Reset()
            CR1.WindowState = FormWindowState.Maximized
            CR1.Destination = myDestination
            ' The configured file name is taken as relative to G7Path.
            CR1.ReportFileName = GBasicGBGlobal_definst.GB.G7Path & "\" & myReportFileName
            myIndex = TL.Bookmark
            ' Edit receives the chosen command and the grid's current bookmark as the row index.
            Edit(myCommand, myIndex)
            Me.Cursor = Cursors.Default
        End If
    End Sub
End Class
