''' <summary>The questions and warnings that the programs show, their texts from GUI's message file (domain 3).</summary>
Public Class GMessageBox
    Private Const MessageBoxDomain As Integer = 3

    ''' <summary>Asks the question of Type (Text for eErrMsg) with Yes and No.</summary>
    Public Shared Function Display(Optional ByVal Type As GDeclaration.ETypeMessageBox = GDeclaration.ETypeMessageBox.ConfirmDelete, Optional ByVal Text As String = "") As MsgBoxResult
        If Type <> GDeclaration.ETypeMessageBox.eErrMsg OrElse Text = "" Then
            Text = New GUIGlobal().GU.Translator.Messages.FindMessage(MessageBoxDomain, Type)
        End If
        Dim style As MsgBoxStyle = MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2
        style = style Or If(Type = GDeclaration.ETypeMessageBox.ConfirmDelete, MsgBoxStyle.Exclamation, MsgBoxStyle.Question)
        Return MsgBox(Text, style, Application.ProductName)
    End Function

    Public Shared Sub Exclamation(ByVal Title As String, ByVal Text As String)
        MsgBox(Text, MsgBoxStyle.Exclamation, Title)
    End Sub
End Class

''' <summary>Shows an error that a library recorded (GBasic.GError).</summary>
Public Class GErrorMessage
    ''' <summary>The error's text, then with ShowDetails where it was raised; Info is added below.</summary>
    Public Shared Sub Display(ByVal [Error] As GBasic.GError, Optional ByVal ShowDetails As Boolean = True, Optional ByVal Info As String = "",
                              Optional ByVal Title As String = "", Optional ByVal Owner As IWin32Window = Nothing)
        Dim text As String = [Error].message.Message
        If ShowDetails Then
            text &= vbCrLf & vbCrLf & [Error].Class & "." & [Error].Method
            If [Error].Info <> "" Then text &= vbCrLf & [Error].Info
        End If
        If Info <> "" Then text &= vbCrLf & Info
        Dim icon As MessageBoxIcon = If([Error].Level = GBasic.GDeclaration.EErrorLevel.EInfo, MessageBoxIcon.Information, MessageBoxIcon.Error)
        MessageBox.Show(Owner, text, If(Title = "", Application.ProductName, Title), MessageBoxButtons.OK, icon)
    End Sub
End Class

''' <summary>A program window's title and place.</summary>
Public Class GForm
    Public Property Frm As Form

    Public Sub CenterScreen()
        Dim area As Rectangle = Screen.FromControl(Frm).WorkingArea
        Frm.Location = New Point(area.Left + (area.Width - Frm.Width) \ 2, area.Top + (area.Height - Frm.Height) \ 2)
    End Sub

    ''' <summary>"program - company - user", and Extra when given.</summary>
    Public Sub Title(ByVal Application As Object, ByVal Company As String, ByVal User As String, ByVal Extra As String)
        Dim parts As New List(Of String) From {System.Windows.Forms.Application.ProductName}
        For Each part As String In New String() {Company, User, Extra}
            If Not String.IsNullOrEmpty(part) Then parts.Add(part)
        Next
        Frm.Text = String.Join(" - ", parts)
    End Sub
End Class

''' <summary>The state shown in a program's status bar: the text given, else the state's text (domain 4).</summary>
Public Class GStatusBar
    Private Const StateDomain As Integer = 4
    Private ReadOnly _bar As StatusBar

    ''' <summary>The states (message numbers of domain 4): 1 ready, as the callers' State(1, "").</summary>
    Public Enum EState
        EIReady = 1
    End Enum

    Public Sub New(ByVal Bar As StatusBar)
        _bar = Bar
    End Sub

    Public Sub State(ByVal State As Integer, ByVal Text As String)
        _bar.Text = If(Text <> "", Text, New GUIGlobal().GU.Translator.Messages.FindMessage(StateDomain, State))
        _bar.Refresh()
    End Sub
End Class

''' <summary>
''' The list of what a deletion will also remove (one line each, Tabul spaces in), with a check
''' box the caller names; Show gives OK or Cancel and Checked the box.
''' </summary>
Public Class GDeleteList
    Public Property ObjectCode As String = ""
    Public Property Tabul As Integer
    Public Property CheckBoxlabel As String = ""
    Public Property ShowCheckBox As Boolean
    Public Property Checked As Boolean
    Private _items As List(Of String)

    Public Sub Init()
        _items = New List(Of String)
        Checked = False
    End Sub

    Public Sub AddItem(ByVal Item As String)
        _items.Add(Space(Tabul) & Item)
    End Sub

    Public Function Show() As DialogResult
        Dim translator As GGUI.GTranslator = New GUIGlobal().GU.Translator
        Using window As New Form With {.FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent, .MinimizeBox = False, .MaximizeBox = False,
                                       .Size = New Size(420, 320), .Text = translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGGUIDMDelete) & " " & ObjectCode}
            Dim lines As New ListBox With {.Dock = DockStyle.Fill}
            lines.Items.AddRange(_items.ToArray())
            Dim check As New CheckBox With {.Dock = DockStyle.Bottom, .Text = CheckBoxlabel, .Visible = ShowCheckBox, .Checked = Checked}
            Dim bottom As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft}
            Dim cancel As New Button With {.Text = translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.GCancel), .DialogResult = DialogResult.Cancel}
            Dim ok As New Button With {.Text = translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGGUIDMOK), .DialogResult = DialogResult.OK}
            bottom.Controls.AddRange(New Control() {cancel, ok})
            window.Controls.AddRange(New Control() {lines, check, bottom})
            window.CancelButton = cancel
            Show = window.ShowDialog()
            Checked = check.Checked
        End Using
    End Function
End Class
