' Shows a grid of limit records (Code and Label) for the current company and criteria type, and
' lets the user open, create or delete them, or pick one code when the form is opened in select
' mode. Loading binds the grid wrapper, sets the localized captions, runs the query built by
' MakeReq and then sets the buttons. Each action re-queries through RefreshList and then calls
' UpdateContext, so the buttons always match the rows and the selection. Shared fields carry state
' between callers and this form: GSelect and CodeSelected for picking, AllowUpd for edit rights,
' and LimitCode for the row to focus after a create.
Option Strict Off
Option Explicit On
Imports System.Collections.Generic
Friend Class frmLimitList
	Inherits System.Windows.Forms.Form
	
	Private MyList As New GUI.GTDBGrid
	''' <summary>
	''' The grid taken back from MyList in InitGrid; it is Nothing until InitGrid runs, and every
	''' handler reads rows and selection through it.
	''' </summary>
	Private TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	
	Private Const CCODE As Short = 0
	Private Const CLABEL As Short = 1
	Private Const NBCOL As Short = 2
	''' <summary>
	''' Column index used for sorting, compared with the header's ColIndex; it starts at 0, so the
	''' first query sorts by Code ascending.
	''' </summary>
	Private ColOrder As Short
	Private DescOrder As Boolean
	
	Friend Shared AllowUpd As Boolean
	
	Private Enum EfrmBatchList
		ETitleClient = 0 '"Client"
		EcmdOpen '"Ouvrir"
		EcmdNew '"Nouveau"
		EcmdDelete '"Effacer"
		EcmdClose '"Fermer"
		EcmdSelect '"Sélectionner"
		ECCode '"Code"
		ECLabel '"Label"
		ETitleOrder
		ETitlePaymentOrder
	End Enum
	
	''' <summary>
	''' When True, Open becomes Select and hands the current code back in CodeSelected, which has no
	''' New here and needs an instance before a pick.
	''' </summary>
	Public Shared GSelect As Boolean
	Public Shared CodeSelected As GBasic.GBString
	
	''' <summary>
	''' Read by cmdNew_Click after ShowLimit returns; a non-empty value refreshes the grid and moves
	''' to the row with that code.
	''' </summary>
	Friend Shared LimitCode As New GBasic.GBString
	
	
	Private Sub LoadMessage()
		' Any other criteria type leaves the window title unchanged.
		Select Case CriteriaType
			Case DallaBex.GDeclaration.ERefCriteriaType.ERCTClient
				Me.Text = GGlobal.MMessage.FindMessage(ESydeLorDomain.EGWGCDfrmLimitList, 0)
			Case DallaBex.GDeclaration.ERefCriteriaType.ERCTOrder
				Me.Text = GGlobal.MMessage.FindMessage(ESydeLorDomain.EGWGCDfrmLimitList, 8)
			Case DallaBex.GDeclaration.ERefCriteriaType.ERCTPaymentOrder
				Me.Text = GGlobal.MMessage.FindMessage(ESydeLorDomain.EGWGCDfrmLimitList, 9)
		End Select
		cmdOpen.Text = GGlobal.MMessage.FindMessage(ESydeLorDomain.EGWGCDfrmLimitList, CInt(IIf(GSelect, EfrmBatchList.EcmdSelect, EfrmBatchList.EcmdOpen)))
		cmdNew.Text = GGlobal.MMessage.FindMessage(ESydeLorDomain.EGWGCDfrmLimitList, EfrmBatchList.EcmdNew)
		cmdDelete.Text = GGlobal.MMessage.FindMessage(ESydeLorDomain.EGWGCDfrmLimitList, EfrmBatchList.EcmdDelete)
		cmdClose.Text = GGlobal.MMessage.FindMessage(ESydeLorDomain.EGWGCDfrmLimitList, EfrmBatchList.EcmdClose)
		
		TDBGrid1.Columns(CCODE).Caption = GGlobal.MMessage.FindMessage(ESydeLorDomain.EGWGCDfrmLimitList, EfrmBatchList.ECCode)
		TDBGrid1.Columns(CLABEL).Caption = GGlobal.MMessage.FindMessage(ESydeLorDomain.EGWGCDfrmLimitList, EfrmBatchList.ECLabel)
	End Sub
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Me.Close()
	End Sub
	
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		Dim myLimit As New GLimit
		Dim Ok As Boolean
		' This local shadows the shared LimitCode, so deleting rows does not change the code that
		' cmdNew_Click searches for.
		Dim LimitCode As New GBasic.GBString
		Dim I As Integer
		
		Ok = True
		If GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ConfirmDelete) = MsgBoxResult.Yes Then
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			
            ' Deletes each selected row in turn and stops at the first failure; rows deleted
            ' before it stay deleted, and the list is refreshed either way.
            For Each I In MyList.SelBookmarks
                ' Referencing an Array element with the For ... Each
                LimitCode.Value = TL.Columns(0).CellText(I)
                Ok = myLimit.Find(GGC.CompanyCode, LimitCode, CriteriaType)
                If Ok Then Ok = myLimit.Delete(True)
                If Not Ok Then Exit For
            Next 
			If Not Ok Then GErrorMessage.Display(GD.Error, True)
			RefreshList()
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
		UpdateContext()
	End Sub
	
	Private Sub cmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
		Dim myLimit As New GLimit
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		GWGCI.ShowLimit(myLimit)
		
		If LimitCode.Value <> "" Then
			MyList.Refresh()
			For LL As Integer = 0 To MyList.RowCount - 1
				' The cell text is trimmed before the comparison, but LimitCode.Value is not.
				If Trim(TL.Columns(CCODE).CellText(LL)) = LimitCode.Value Then
					TL.Row = LL
					Exit For
				End If
			Next 
			UpdateContext()
		End If
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
		Dim myLimit As New GLimit
		Dim myCodeLimit As New GBasic.GBString
		
		
		If GSelect Then
			' With no visible rows nothing is returned and the form stays open.
			If TL.VisibleRows > 0 Then
				CodeSelected.Value = TL.Columns(CCODE).Text
				Me.Close()
			End If
		Else
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			myCodeLimit.Value = TL.Columns(CCODE).Text
			' If the code is no longer found, no editor opens, but the list is still refreshed.
			If myLimit.Find(GGC.CompanyCode, myCodeLimit, CriteriaType) Then
				GWGCI.ShowLimit(myLimit)
			End If
			RefreshList()
			UpdateContext()
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
	End Sub
	
	Private Sub frmLimitList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		' InitGrid must come first, because RefreshList and UpdateContext use MyList and TL.
		InitGrid()
		LoadMessage()
		Me.Refresh()
		RefreshList()
		UpdateContext()
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Function MakeReq() As String
		Dim Tmp As String
		
		'------- Format de la requete
		
		Tmp = "SELECT Code, Label"
		Tmp = Tmp & " FROM Limit"
		' No '=' is written here, so VBtoSQLEgal supplies the comparison together with the value.
		Tmp = Tmp & " WHERE CompanyCode" & GGC.CompanyCode.VBtoSQLEgal
		Tmp = Tmp & " AND CriteriaTypeCode=" & CStr(CriteriaType)
		Tmp = Tmp & " ORDER BY "
		' Only index 1 sorts by Label; for example, ColOrder 1 with DescOrder True ends the query
		' with "ORDER BY Label DESC".
		Select Case ColOrder
			Case 1
				Tmp = Tmp & "Label"
			Case Else
				Tmp = Tmp & "Code"
		End Select
		Tmp = Tmp & CStr(IIf(DescOrder, " DESC", " ASC"))
		
		MakeReq = GGC.MakeQueryUnicode(Tmp)
	End Function
	
	Private Sub RefreshList()
		' A failed refresh is ignored, and the grid keeps whatever it showed before.
		On Error Resume Next
		MyList.Refresh()
	End Sub
	
	Private Sub frmLimitList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
		
		' GSelect is shared, so it is reset here and the next opening starts in browse mode unless
		' a caller sets it again.
		GSelect = False
	End Sub
	
	Private Sub UpdateContext()
		' For example, with rows shown and two selected, Delete stays enabled (given AllowUpd and
		' browse mode), while Open is disabled because the selection count is 2.
		cmdDelete.Enabled = (TL.VisibleRows > 0) And AllowUpd And Not GSelect
		cmdNew.Enabled = AllowUpd
		cmdOpen.Enabled = TL.VisibleRows > 0 And MyList.SelBookmarks.Count < 2
	End Sub
	
	Private Sub TDBGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TDBGrid1.DoubleClick
		If cmdOpen.Enabled Then cmdOpen_Click(cmdOpen, New System.EventArgs())
	End Sub
	
	Private Sub TDBGrid1_HeadClick(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		' Clicking the current sort column flips the direction; a different column starts
		' ascending. For example, Code ascending, then a click on Code, gives Code descending.
		If eventArgs.ColIndex = ColOrder Then
			DescOrder = Not DescOrder
		Else
			DescOrder = False
		End If
		ColOrder = eventArgs.ColIndex
		MyList.Req = MakeReq()
		RefreshList()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub TDBGrid1_SelChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
		UpdateContext()
	End Sub
	
	Private Sub TDBGrid1_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
		
		UpdateContext()
	End Sub
	
	Private Sub InitGrid()
		
		MyList.List = TDBGrid1
		TL = MyList.List
		
		' The query must be set before Init, which opens the list on the DSN.
		MyList.Req = MakeReq()
		MyList.bResetGrid = False
		MyList.MultipleSelect = True
		MyList.Init(GGC.DSN)
		
		' Binds the grid columns to the fields returned by the SELECT in MakeReq.
		TL.Columns(CCODE).DataField = "Code"
		TL.Columns(CLABEL).DataField = "Label"
	End Sub
End Class
