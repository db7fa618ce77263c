' Records a block on one badge and reflects it in the caller's grid. Load fetches the badge's
' history into myBadgeHisto and fills the date, time, cause and card fields, and cmdOK_Click saves
' that same object. Saving happens inside a GGC transaction that is opened first and ended exactly
' once on every branch. Depending on access-control settings and the user's answer, the
' transaction also covers a data-carrier block. The caller must set BadgeRows, row, InternalRef
' and NumBadge before Load, because the title, the history lookup and the grid write-back read
' them.
Option Strict Off
Option Explicit On

Imports GWGCardSystem.GWGCSGlobal
Imports GGCard.GGCardExam
Imports GSDControl

Imports UpgradeSupport

Partial Friend Class frmBadgeBlocked
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Implicit values 0 to 9 are message indexes within message group 30, so reordering members
	''' changes which text each label, button or dialog receives.
	''' </summary>
	Private Enum ELabel
        ETitle = 0
		ElblBlockDate
		ElblBlockLabel
		ElblBlockCard
		EcmdOK
		EcmdCancel
        EBlockedTitle
        EBlocked
		ELblConfirmationTitle
		ELblConfirmation
    End Enum
    
    ''' <summary>
    ''' Column indexes in the caller's grid BadgeRows, written for row after a successful block.
    ''' </summary>
    Private Const CEDATE As Short  = 5
    Private Const CVALID As Short  = 6
    Private Const CBDATE As Short  = 7
    Private Const CCAUSE As Short  = 8
	
    ''' <summary>
    ''' The caller must set BadgeRows, row, InternalRef, NumBadge and CompanyCode before showing the form.
    ''' Load and the title depend on them.
    ''' </summary>
    Public BadgeRows As GUI.GXArray
    Public row As Short
    Public InternalRef As New GBasic.GBString
	Public CliCode As New GBasic.GBString
	Public NumBadge As New GBasic.GBString
	Public CompanyCode As New GBasic.GBString
    
    
    Dim Modify As Boolean
    ''' <summary>
    ''' Filled by FindBadgeHisto during Load and saved by cmdOK_Click; a Valid flag of False marks a
    ''' recorded block, and Load then shows the stored cause data instead of defaults.
    ''' </summary>
    Private myBadgeHisto As New DallaBex.GBadgeHisto
	
	
    Private Sub LoadMessage()

        ' The title appends the badge number, so NumBadge must be set before the form loads.
        Text = GGlobal.MMessage.FindMessage(30, ELabel.ETitle) & " " & NumBadge.Value

        lblBlockDate.Text = GGlobal.MMessage.FindMessage(30, ELabel.ElblBlockDate)
        lblBlockLabel.Text = GGlobal.MMessage.FindMessage(30, ELabel.ElblBlockLabel)
        lblBlockCard.Text = GGlobal.MMessage.FindMessage(30, ELabel.ElblBlockCard)
        cmdOK.Text = GGlobal.MMessage.FindMessage(30, ELabel.EcmdOK)
        cmdCancel.Text = GGlobal.MMessage.FindMessage(30, ELabel.EcmdCancel)
		
		
    End Sub
	
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        Me.Close()

    End Sub
	
    Private Sub cmdDay_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDay.Click


        Dim DTCurrent As New GBasic.GBDate
        Dim DTTmp As New GBasic.GBDate
        Dim CancelPressed As New GBasic.GBBoolean

        ' The day picker is limited to the configured start and end dates; DTCurrent receives the
        ' choice and CancelPressed reports whether the user backed out.
        GUIGUIGlobal_definst.GU.ShowDay(GDataGDGlobal_definst.GD.GDConfig.StartDate, GDataGDGlobal_definst.GD.GDConfig.EndDate, DTCurrent, CancelPressed)

        If CancelPressed.Value = False Then

            mskBlockDate.Text = DTCurrent.DateFormatString

            ' The picked time is kept only when its day matches that of the freshly created DTTmp;
            ' otherwise the hour field falls back to the no-time placeholder.
            If DTCurrent.IsDayEgalTo(DTTmp) Then
                mskBlockHour.Text = DTCurrent.TimeFormatString
            Else
                mskBlockHour.Text = GUIGUIGlobal_definst.GU.NOHOURMINSEC
            End If

        End If


    End Sub
	
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        Dim HInfoListItem As New GData.GInfoListItem
        Dim BCI As GSDControl.DataCarrierIdView = Nothing
        Dim MB As MsgBoxResult

        Dim BadgeIsBlocked As Boolean = True

        Dim StartDate As New GBasic.GBDate
        Dim MyStartDate As New GBasic.GBDate
        Dim MyEndDate As New GBasic.GBDate

        ' The transaction starts before any write, so the history update and the optional carrier
        ' block are committed or rolled back together by the single EndTransaction on each branch.
        Me.Cursor = Cursors.WaitCursor
        StartDate.SetDateTimeNull()
        DallaBexGGCGlobal_definst.GGC.BeginTransaction()

        ' Clearing Valid is what marks the history as blocked; Load reads this flag to decide
        ' between showing the stored block and proposing current defaults.
        myBadgeHisto.Valid.Value = False

        'UPGRADE_WARNING: Couldn't resolve default property of object GUI.NODATE. Click for more: 'ms-help://MS.VSCC.2003/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        If mskBlockDate.Text = GUIGUIGlobal_definst.GU.NODATE Or mskBlockDate.Text = "" Then
            ' An empty date field or the no-date placeholder stores a null cause date rather than
            ' a parsed one.
            myBadgeHisto.CauseDate.SetDateTimeNull()
        Else
            ' The date and hour texts are joined with a space and parsed by CDate using the
            ' current culture.
            myBadgeHisto.CauseDate.Value = CDate(mskBlockDate.Text & " " & mskBlockHour.Text)
        End If

        myBadgeHisto.Cause_ListCode.Value = cboBlockLabel.BoundText

        ' The write runs inside the open transaction; its result decides the commit on the No and
        ' no-access-control paths, and whether the error message appears later.
        Dim HistoUpdated As Boolean = myBadgeHisto.Update(False)

        If GGlobal.GWGCI.IsControlAllowed AndAlso GAccessControl.CurrentAccessControl IsNot Nothing Then

            ' No is the default button. Yes also blocks the carrier, No commits only the history,
            ' and Cancel rolls everything back and skips the grid update.
            MB = MsgBox(GGlobal.MMessage.FindMessage(30, ELabel.ELblConfirmation), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, GGlobal.MMessage.FindMessage(30, ELabel.ELblConfirmationTitle))
            If MB = MsgBoxResult.Yes Then
                Dim IDPart() As String
                ' mskBlockCard.Text --> 12-1234567890123 

                IDPart = mskBlockCard.Text.Split("-"c)
                ' "12-1234567890123" splits into 12 and "1234567890123"; text without a dash
                ' leaves BCI as Nothing, so only the history result is committed.
                If IDPart.Length > 1 Then
                    BCI = New GSDControl.DataCarrierIdView(CInt(IDPart(0)), IDPart(1))
                End If

                If BCI IsNot Nothing Then
                    Dim EndValidity As Date
                    ' A null end of validity falls back to the configured end date, so the block
                    ' runs from now until then.
                    If myBadgeHisto.EndValidityDate.DateIsNull Then
                        EndValidity = GDataGDGlobal_definst.GD.GDConfig.EndDate.Value
                    Else
                        EndValidity = myBadgeHisto.EndValidityDate.Value
                    End If

                    ' The block uses the cause's displayed text; its result both commits or rolls
                    ' back the transaction and decides whether the grid row is updated.
                    Dim BC As ValidationView = GAccessControl.CurrentAccessControl.BlockDataCarrier(CompanyCode.Value, BCI, Now, EndValidity, cboBlockLabel.defText)
                    DallaBexGGCGlobal_definst.GGC.EndTransaction(BC.Value)
                    BadgeIsBlocked = BC.Value
                Else
                    DallaBexGGCGlobal_definst.GGC.EndTransaction(HistoUpdated)
                End If
            ElseIf MB = MsgBoxResult.Cancel Then
                DallaBexGGCGlobal_definst.GGC.EndTransaction(False)
                BadgeIsBlocked = False
            Else
                DallaBexGGCGlobal_definst.GGC.EndTransaction(HistoUpdated)
            End If
        Else
            DallaBexGGCGlobal_definst.GGC.EndTransaction(HistoUpdated)
        End If

        ' The status, block date and cause label are written to the caller's row at the columns
        ' declared above.
        If BadgeIsBlocked Then
            'UPGRADE_WARNING: Couldn't resolve default property of object Z(). Click for more: 'ms-help://MS.VSCC.2003/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            BadgeRows.Value(row, CVALID) = GGlobal.GWGCI.CardStatus(myBadgeHisto.NumBadge.Value)
            BadgeRows.Value(row, CBDATE) = myBadgeHisto.CauseDate.DateFormatString
            ' BadgeIsBlocked is reused to hold the cause lookup result; an unknown cause code
            ' clears the cause column instead.
            BadgeIsBlocked = GDataGDGlobal_definst.GD.FindInfoListItem(myBadgeHisto.CompanyCode, DallaBexGGCGlobal_definst.GGC.CConfig.InfoListCause, myBadgeHisto.Cause_ListCode, HInfoListItem)
            If BadgeIsBlocked Then
                BadgeRows.Value(row, CCAUSE) = HInfoListItem.Label.Value
            Else
                BadgeRows.Value(row, CCAUSE) = ""
            End If
        Else
            ' Reached after Cancel or a refused carrier block; the message appears only when the
            ' history update also failed.
            If Not (HistoUpdated) Then
                MsgBox(GGlobal.MMessage.FindMessage(30, ELabel.EBlocked), MsgBoxStyle.OkOnly, GGlobal.MMessage.FindMessage(30, ELabel.EBlockedTitle))
            End If
        End If

        Me.Cursor = Cursors.Default

        ' The form closes on every outcome, including Cancel and failures.
        Me.Close()

    End Sub
	
	
    ''' <summary>
    ''' OK is enabled only when the date is valid or the no-date placeholder and the time is valid
    ''' or the no-time placeholder; both checks are reported against lblBlockDate.
    ''' </summary>
    Private Sub UpdateContext()


        Dim IsValid As Boolean

        IsValid = True

        'UPGRADE_WARNING: Couldn't resolve default property of object GUI.NODATE. Click for more: 'ms-help://MS.VSCC.2003/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        IsValid = IsValid And GUIGUIGlobal_definst.GU.IsFieldValid(GUIGUIGlobal_definst.GU.IsDateFieldValid(mskBlockDate.Text) Or mskBlockDate.Text = GUIGUIGlobal_definst.GU.NODATE, lblBlockDate)
        'UPGRADE_WARNING: Couldn't resolve default property of object GUI.NOHOURMINSEC. Click for more: 'ms-help://MS.VSCC.2003/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        IsValid = IsValid And GUIGUIGlobal_definst.GU.IsFieldValid(GUIGUIGlobal_definst.GU.IsTimeFieldValid(mskBlockHour.Text, "00:00:00") Or mskBlockHour.Text = GUIGUIGlobal_definst.GU.NOHOURMINSEC, lblBlockDate)
        cmdOK.Enabled = IsValid
		
    End Sub
	
    Private Sub frmBadgeBlocked_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
		
        'UPGRADE_WARNING: Form event frmBadgeBlocked.Activate has a new behavior. Click for more: 'ms-help://MS.VSCC.2003/commoner/redir/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        mskBlockDate.Focus()
		
    End Sub
	
    ''' <summary>
    ''' Placeholders come first, then texts and the cause list, then history values override them;
    ''' UpdateContext runs last so the OK button reflects the final field contents.
    ''' </summary>
    Private Sub frmBadgeBlocked_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim ADate As New GBasic.GBDate

        ADate.SetDateNull()

        Me.Cursor = Cursors.WaitCursor

        mskBlockDate.Text = GUIGUIGlobal_definst.GU.NODATE
        mskBlockHour.Text = GUIGUIGlobal_definst.GU.NOHOURMINSEC
		

        LoadMessage()
        loadCombo()


        ' The lookup uses GGC.CompanyCode, not this form's CompanyCode field, and InternalRef as
        ' the key; when no history is found, the fields keep their placeholders.
        If DallaBexGGCGlobal_definst.GGC.FindBadgeHisto(DallaBexGGCGlobal_definst.GGC.CompanyCode, InternalRef, myBadgeHisto) Then
            If Not (myBadgeHisto.Valid.Value) Then
                ' ADate was set to null, so a null stored cause date leaves the no-date
                ' placeholder in place.
                If myBadgeHisto.CauseDate.Value <> ADate.Value Then
                    mskBlockDate.Text = myBadgeHisto.CauseDate.DateFormatString
                End If
                cboBlockLabel.BoundText = myBadgeHisto.Cause_ListCode.Value
            Else
                loadContext()
            End If
            ' This overwrites the badge number that loadContext wrote, so the card field always
            ' shows the history's own number when a history exists.
            mskBlockCard.Text = myBadgeHisto.NumBadge.Value
        End If

        UpdateContext()

        Me.Cursor = Cursors.Default

    End Sub
	
    ''' <summary>
    ''' The list holds the company's trimmed cause codes and labels plus a blank entry coded as a
    ''' single space, which lets the user choose no cause. UNION removes duplicates, so the blank
    ''' entry appears once, and it appears only if InfoListItem has at least one row.
    ''' </summary>
    Private Sub loadCombo()
        Dim SQL As String

        SQL = "SELECT LTRIM(RTRIM(Code)) AS LCode, LTRIM(RTRIM(Label)) AS LLabel"
        SQL = SQL & " FROM InfoListItem"
        SQL = SQL & " WHERE CompanyCode" & DallaBexGGCGlobal_definst.GGC.CompanyCode.VBtoSQLEgal
        SQL = SQL & " AND InfoList_Code" & DallaBexGGCGlobal_definst.GGC.CConfig.InfoListCause.VBtoSQLEgal
        SQL = SQL & " UNION SELECT ' ' AS LCode, '' AS LLabel"
        SQL = SQL & " FROM InfoListItem"
        SQL = SQL & " ORDER BY LCode"

        ' BoundText reads and writes the LCode column, while LLabel is what the user sees.
        cboBlockLabel.DSN = GDataGDGlobal_definst.GD.DSN
        cboBlockLabel.SQL = SQL
        cboBlockLabel.BoundColumn = "LCode"
        cboBlockLabel.ListField = "LLabel"

    End Sub
	
    ''' <summary>
    ''' Defaults for a badge that is not yet blocked are the current date and time and the caller's
    ''' badge number.
    ''' </summary>
    Private Sub loadContext()

        Dim CurrentTime As New GBasic.GBDate

        CurrentTime.Value = Now

        mskBlockDate.Text = CurrentTime.DateFormatString
        mskBlockHour.Text = CurrentTime.TimeFormatString

        mskBlockCard.Text = NumBadge.Value

    End Sub
	
    ''' <summary>
    ''' Releases the combo's data connection opened through the DSN set in loadCombo.
    ''' </summary>
    Private Sub frmBadgeBlocked_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed

        cboBlockLabel.GConnectClose()

    End Sub
	
    ''' <summary>
    ''' Each edit re-runs validation so the OK button follows the field contents.
    ''' </summary>
    Private Sub mskBlockCard_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskBlockCard.Change

        UpdateContext()
		
    End Sub

    Private Sub mskBlockDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskBlockDate.Change

        UpdateContext()
		
    End Sub
	
End Class
