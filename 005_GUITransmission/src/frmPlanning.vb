Option Strict Off
Option Explicit On
Imports GBasic

''' <summary>
''' The planning of transmissions that the batch switch BATCH:file runs (GBatchTrans.InitPlanning,
''' GTransmission.GPlanning): an ini file with [Planning] Lines=n and, for each line i, [Line&lt;i&gt;]
''' Model, Direction and CashDesks. Init opens it on the transmission that the menu or window chose,
''' which Add puts at the end; Delete takes the selected lines out.
''' </summary>
Friend Class frmPlanning
    Inherits System.Windows.Forms.Form

    ''' <summary>Message numbers of domain 23 (EUIDDPlanning).</summary>
    Private Enum ELabel
        ELTitle = 0
        ELFile = 1
        ELAdd = 2
        ELDelete = 3
    End Enum

    Public WithEvents txtFile As New TextBox With {.Location = New Point(12, 12), .Size = New Size(476, 22), .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right}
    Public WithEvents lstLines As New ListBox With {.Location = New Point(12, 40), .Size = New Size(476, 180), .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right, .SelectionMode = SelectionMode.MultiExtended}
    Public WithEvents cmdAdd As New Button With {.Location = New Point(152, 230), .Size = New Size(110, 27), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
    Public WithEvents cmdDelete As New Button With {.Location = New Point(265, 230), .Size = New Size(110, 27), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
    Public WithEvents cmdClose As New Button With {.Location = New Point(378, 230), .Size = New Size(110, 27), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}

    ''' <summary>
    ''' Lines keeps the file's lines in their order: item i here is section [Line&lt;i+1&gt;] of the
    ''' file and also item i of lstLines, which cmdDelete relies on.
    ''' </summary>
    Private ReadOnly Lines As New List(Of GTransmission.GPlanningLine)
    ''' <summary>
    ''' NewLine is the line that Init prepares, and cmdAdd adds this same object.
    ''' </summary>
    Private NewLine As New GTransmission.GPlanningLine

    Public Sub New()
        MyBase.New()
        ClientSize = New Size(500, 266)
        Font = New Font("Tahoma", 9.75!)
        StartPosition = FormStartPosition.CenterParent
        Controls.AddRange(New Control() {txtFile, lstLines, cmdAdd, cmdDelete, cmdClose})
    End Sub

    ''' <summary>Shows the planning file of this workstation, with Model in Direction to CashDesks (none: the model's own destinations) ready to add.</summary>
    Public Shared Sub Init(ByVal Model As String, ByVal Direction As GTransmission.GDeclaration.ETransDir, ByVal CashDesks As GCollectionString)
        ' Each call builds a new form, so NewLine is filled before ShowDialog, and Load can use
        ' its model in the title.
        Dim frm As New frmPlanning
        frm.NewLine.strModel = Model
        frm.NewLine.nDir = Direction
        ' When CashDesks is Nothing, NewLine keeps the cash desks it was created with.
        If CashDesks IsNot Nothing Then frm.NewLine.CashDesks = CashDesks
        ' This is only the default path: the user may type another one, and leaving the box reads
        ' that file.
        frm.txtFile.Text = GBasicGBGlobal_definst.GB.GLocalPath & "\Transmission\Planning.ini"
        frm.ShowDialog()
    End Sub

    Private Sub frmPlanning_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Text = GGlobal.MMessage.FindMessage(GDeclaration.EUIDataDomain.EUIDDPlanning, ELabel.ELTitle) & " " & NewLine.strModel
        cmdAdd.Text = GGlobal.MMessage.FindMessage(GDeclaration.EUIDataDomain.EUIDDPlanning, ELabel.ELAdd)
        cmdDelete.Text = GGlobal.MMessage.FindMessage(GDeclaration.EUIDataDomain.EUIDDPlanning, ELabel.ELDelete)
        cmdClose.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDClose)
        ReadPlanning()
    End Sub

    Private Sub ReadPlanning()
        Dim Planning As New GTransmission.GPlanning
        ' Lines is cleared first, so when Read fails the list shows no lines.
        Lines.Clear()
        Planning.Init(txtFile.Text)
        If Planning.Read() Then Lines.AddRange(Planning.PlanningLines)
        ShowLines()
    End Sub

    Private Sub ShowLines()
        lstLines.Items.Clear()
        For Each Line As GTransmission.GPlanningLine In Lines
            ' Each entry shows the model, the direction's name and the cash desks joined by
            ' commas, separated by tabs.
            lstLines.Items.Add(Line.strModel & vbTab & Line.nDir.ToString() & vbTab & String.Join(",", Line.CashDesks))
        Next
    End Sub

    ''' <summary>
    ''' The file is rewritten from Lines. For example, three lines give Lines=3 and sections Line1
    ''' to Line3, with Direction stored as the enum's number. CShort throws OverflowException beyond
    ''' 32767 lines.
    ''' </summary>
    Private Sub SavePlanning()
        Dim File As New GConfig(txtFile.Text)
        File.WriteInteger("Planning", "Lines", CShort(Lines.Count))
        For i As Integer = 1 To Lines.Count
            File.WriteString("Line" & i, "Model", Lines(i - 1).strModel)
            File.WriteInteger("Line" & i, "Direction", CShort(Lines(i - 1).nDir))
            File.WriteString("Line" & i, "CashDesks", String.Join(",", Lines(i - 1).CashDesks))
        Next
        ShowLines()
    End Sub

    Private Sub txtFile_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFile.Leave
        ' Every change is saved at once, so rereading here loses nothing that was edited.
        ReadPlanning()
    End Sub

    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
        Lines.Add(NewLine)
        SavePlanning()
        ' Disabling Add lets NewLine go into the file only once for each time Init opens the
        ' window.
        cmdAdd.Enabled = False
    End Sub

    Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        ' Walking from the last item to the first keeps the indexes still to be checked valid
        ' while RemoveAt shifts the items after them. With items 1 and 3 selected, 3 is removed
        ' first, then 1.
        For i As Integer = lstLines.Items.Count - 1 To 0 Step -1
            If lstLines.GetSelected(i) Then Lines.RemoveAt(i)
        Next
        SavePlanning()
    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Close()
    End Sub
End Class
