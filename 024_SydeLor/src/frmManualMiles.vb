' A modal dialog that collects a reason and a whole number of miles, and returns the number as
' positive for a credit or negative for a debit. The caller sets IsCredit before showing the form,
' because Load reads that flag to choose the title. After OK, the caller reads ManualMilesReason
' and ManualMilesValue. Each edit to either field reruns UpdateContext, which enables OK only when
' both fields are filled and the quantity is non-zero.
Imports GUI
Friend Class frmManualMiles
    Inherits System.Windows.Forms.Form
    '
    Private Enum ELabel
        ETitleMilesCredit = 0
        ETitleMilesDebit = 1
        ElblReason = 2
        ElblMilesQuantity = 3
    End Enum
    ''' <summary>
    ''' Defaults to credit when IsCredit is never set.
    ''' </summary>
    Private _positive As Boolean = True
    Friend WriteOnly Property IsCredit() As Boolean
        Set(ByVal Value As Boolean)
            _positive = Value
        End Set
    End Property
    Friend Property ManualMilesReason() As String
        Get
            Return txtReason.Text
        End Get
        Set(ByVal Value As String)
            txtReason.Text = Value
        End Set
    End Property
    Friend ReadOnly Property ManualMilesValue() As Integer
        Get
            ' The sign comes from the credit flag, so the text "25" gives 25 for a credit and -25
            ' for a debit.
            Return If(_positive, CType(gNumValue.Text, Integer), -CType(gNumValue.Text, Integer))
        End Get
    End Property
    Private Sub frmManualMiles_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Cursor = Cursors.WaitCursor
        LoadMessage()
        ' Allows one digit for each digit of Integer.MaxValue, which is 10.
        gNumValue.Mask = New String("9"c, Integer.MaxValue.ToString().Length)
        ' Starting at 1 means the quantity passes the non-zero check from the outset.
        gNumValue.Text = "1"
        Me.Refresh()
        UpdateContext()
        Cursor = Cursors.Default
    End Sub
    Private Sub LoadMessage()
        If _positive Then
            Me.Text = GGlobal.MMessage.FindMessage(15, CInt(ELabel.ETitleMilesCredit))
        Else
            Me.Text = GGlobal.MMessage.FindMessage(15, CInt(ELabel.ETitleMilesDebit))
        End If
        lblReason.Text = GGlobal.MMessage.FindMessage(15, CInt(ELabel.ElblReason))
        lblValue.Text = GGlobal.MMessage.FindMessage(15, CInt(ELabel.ElblMilesQuantity))
        cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDMOK)
        cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.GCancel)
    End Sub
    Private Sub UpdateContext()
        Dim enableOK As Boolean = True
        ' Uses And rather than AndAlso, so every IsFieldValid call still runs after an earlier
        ' check has failed.
        enableOK = enableOK And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(txtReason.Text <> "", lblReason)
        enableOK = enableOK And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(gNumValue.Text <> "", lblValue)
        Dim val As Integer
        ' If TryParse fails, val stays 0, so the non-zero check below fails too.
        Integer.TryParse(Trim(gNumValue.Text), val)
        enableOK = enableOK And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(val <> 0, lblValue)
        cmdOK.Enabled = enableOK
    End Sub
    Private Sub txtReason_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtReason.TextChanged
        UpdateContext()
    End Sub
    Private Sub gNumValue_Change(ByVal Sender As Object, ByVal e As System.EventArgs) Handles gNumValue.Change
        UpdateContext()
    End Sub
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        DialogResult = DialogResult.OK
        Me.Close()
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
