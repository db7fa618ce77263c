''' <summary>
''' Shows a dialog where the user picks an order cancellation reason from a combo filled by a
''' database query, and reports the choice through public fields that the caller reads after the
''' form closes. Load sets the default flags, then fills the combo and the captions. Each combo
''' change copies the selected code into CancelReason and enables OK only for a non-blank code.
''' Closing the window any way other than OK or All OK leaves Canceled True.
''' </summary>
Friend Class frmCancelReason
	Inherits System.Windows.Forms.Form
	
	Private Modify As Boolean
    ''' <summary>
    ''' Holds the bound code of the current selection, not its label.
    ''' </summary>
    Public CancelReason As New GBasic.GBString

    Public AllOK As Boolean             'Take all tickets of the same group
    Public Canceled As Boolean          'If the form have been canceled

#Region "Définitions des constantes locales"
	
	''' <summary>
	''' Each value is a message index within message group 8, used by LoadMessage.
	''' </summary>
	Private Enum ELabel
		ETitle = 0
		EcmdOK = 1
		EcmdAllOK = 2
		EcmdCancel = 3
	End Enum
#End Region

    ''' <summary>
    ''' OK alone keeps AllOK False, as set in Load.
    ''' </summary>
    Private Sub cmdAllOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAllOK.Click

        Canceled = False
        AllOK = True

        Close()

    End Sub


	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
        Canceled = True

        Me.Close()

    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        Canceled = False

        Me.Close()

    End Sub

    ''' <summary>
    ''' The blank row's code ' ' trims to "", so picking it disables OK.
    ''' </summary>
    Private Sub UpdateContext()

        '** If the user did not select a reason, do not allows this cancellation
        cmdOK.Enabled = (Trim(GcboReason.BoundText) <> "")

    End Sub


	Private Sub frmCancelReason_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        
        AllOK = False       'Default value
        ' Closing the window without a button still counts as a cancel.
        Canceled = True     'Default value

        loadCombo()
        LoadMessage()

	End Sub

	Private Sub LoadMessage()

        Text = GGlobal.MMessage.FindMessage(8, ELabel.ETitle)
        cmdOK.Text = GGlobal.MMessage.FindMessage(8, ELabel.EcmdOK)
        cmdAllOK.Text = GGlobal.MMessage.FindMessage(8, ELabel.EcmdAllOK)
        cmdCancel.Text = GGlobal.MMessage.FindMessage(8, ELabel.EcmdCancel)

    End Sub

    Private Sub loadCombo()

        Dim sqlQuery As String

        sqlQuery = "SELECT LTRIM(RTRIM(Code)) AS LCode,LTRIM(RTRIM(Label)) AS LLabel"
        sqlQuery = sqlQuery & " FROM tmpInfoLabel"
        sqlQuery = sqlQuery & " WHERE CompanyCode" & DallaBexGGCGlobal_definst.GGC.CompanyCode.VBtoSQLEgal
        sqlQuery = sqlQuery & " AND InfoList_Code" & DallaBexGGCGlobal_definst.GGC.CConfig.OrderCancelReasonList.VBtoSQLEgal
        sqlQuery = sqlQuery & " AND InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList
        ' UNION drops duplicates, so one blank row results, however many rows tmpInfoLabel has.
        sqlQuery = sqlQuery & " UNION SELECT ' ' as LCode, '' as LLabel"
        sqlQuery = sqlQuery & " FROM tmpInfoLabel"
        sqlQuery = sqlQuery & " ORDER BY LCode"

        Me.GcboReason.DSN = DallaBexGGCGlobal_definst.GGC.DSN
        Me.GcboReason.SQL = DallaBexGGCGlobal_definst.GGC.MakeQueryUnicode(sqlQuery)
        ' BoundText returns the trimmed code while the list shows the label.
        Me.GcboReason.BoundColumn = "LCode"
        Me.GcboReason.ListField = "LLabel"

    End Sub

    Private Sub GcboReason_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcboReason.Change
        
        CancelReason.Value = GcboReason.BoundText
        
        UpdateContext()

    End Sub

End Class
