' Declares the controls of a client list form and the form-level state that its code shares. The
' controls are filter inputs (check box, combos and masks with their labels), a results grid, open
' buttons and nested layout panels. Alongside them sit a grid wrapper, a sort column and
' direction, a block of column constants, message and title strings, and a report document. Two
' Shared fields keep their values across every instance of the form, while the other fields start
' fresh with each new form.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports VB = Microsoft.VisualBasic
Imports GSDControl.FileSystem
Imports System.ComponentModel
Imports DallaBex
Imports DallaBex.GStatusBar
Imports DallaBex.GDeclaration
Imports DallaBex.GDialog
Imports DallaBex.GFunctions

Partial Friend Class frmClientList
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	''' <summary>
	''' The designer initialization must run here, before any control field below is read, or those
	''' fields would still be Nothing.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Managed components are released only on an explicit dispose. On the finalizer path they
		' are left alone, but the base class is still disposed in both cases.
		If Disposing Then
			' Guards against a form whose designer created no components container.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	''' <summary>
	''' WithEvents lets this form's handlers attach to these controls through Handles clauses.
	''' </summary>
	Public WithEvents chkExternalRef As System.Windows.Forms.CheckBox
	Public WithEvents GComboCType As GXCombo.GCombo
	Public WithEvents GComboCCCode As GXCombo.GCombo
	Public WithEvents GComboListcountry As GXCombo.GCombo
	Public WithEvents GMaskTown As GXMask.GMask
	Public WithEvents GMaskSurname As GXMask.GMask
	Public WithEvents GMaskName As GXMask.GMask
	Public WithEvents GMaskCRef As GXMask.GMask
	Public WithEvents GMaskFRef As GXMask.GMask
	Public WithEvents GMaskNum As GXMask.GMask
	Public WithEvents GMaskPostCode As GXMask.GMask
	Public WithEvents lblTown As System.Windows.Forms.Label
	Public WithEvents lblSurname As System.Windows.Forms.Label
	Public WithEvents lblName As System.Windows.Forms.Label
	Public WithEvents lblCountry As System.Windows.Forms.Label
	Public WithEvents lblCCCode As System.Windows.Forms.Label
	Public WithEvents lblCType As System.Windows.Forms.Label
	Public WithEvents lblCRef As System.Windows.Forms.Label
	Public WithEvents lblFRef As System.Windows.Forms.Label
	Public WithEvents lblNumCard As System.Windows.Forms.Label
	Public WithEvents lblPostCode As System.Windows.Forms.Label
	Public WithEvents fraSel As System.Windows.Forms.Panel
	Public WithEvents cmdOpenBadge As System.Windows.Forms.Button
	Public WithEvents TDBGrid1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	Public WithEvents cmdOpen As System.Windows.Forms.Button
	Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents Panel3 As System.Windows.Forms.Panel
	Friend WithEvents Panel4 As System.Windows.Forms.Panel
	Friend WithEvents Panel5 As System.Windows.Forms.Panel
	Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents Panel6 As System.Windows.Forms.Panel
	Friend WithEvents Panel7 As System.Windows.Forms.Panel
	Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents Panel8 As System.Windows.Forms.Panel
	Friend WithEvents Panel9 As System.Windows.Forms.Panel
	Friend WithEvents Panel10 As System.Windows.Forms.Panel
	Friend WithEvents Panel11 As System.Windows.Forms.Panel
	Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents TableLayoutPanel6 As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents TableLayoutPanel7 As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents TableLayoutPanel8 As System.Windows.Forms.TableLayoutPanel
#End Region

	Private Click_X As Boolean

	''' <summary>
	''' Each form instance creates its own grid wrapper, so several open lists do not share grid
	''' state.
	''' </summary>
	Dim MyList As New GUI.GTDBGrid
	Private TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid

	''' <summary>
	''' These fields start as Nothing, False or zero until the form's code assigns them.
	''' </summary>
	Dim StatusMessage As String
	Dim EmptyCriteria As Boolean
	Dim reqFind As String
	Dim ItemCountry As Boolean
	Dim myLimit As GLimit

	Dim AdvancedCriteria As Boolean

	' VARIABLES FOR ORDERING
	Const CCODE As Short = 0
	Const CNAME As Short = 1
	Const CSURNAME As Short = 2
	Const CPOSTCODE As Short = 3
	Const CTOWN As Short = 4
	Const CCOUNTRY As Short = 5
	Const CCUST As Short = 6
	Const CCTYPE As Short = 7
	Const CCREF As Short = 8
	Const CFREF As Short = 9
	Const CFCODE As Short = 10

	''' <summary>
	''' Holds one of the Short column constants above. Values 0 to 10 fit in a Byte, so with Option
	''' Strict Off an assignment such as ColOrder = CFCODE stores 10 without loss.
	''' </summary>
	Dim ColOrder As Byte
	Dim DescOrder As Boolean

	Dim RColOrder As EReportColOrder

	''' <summary>
	''' Message and title strings for delete, mailing and miles operations. Each is Nothing until
	''' assigned, so text built from one before that is empty.
	''' </summary>
	Dim DelMess As String
	Dim DelTitle As String
    Dim SelectAtLeastOneCustomer As String

    Dim MailingMess As String
	Dim MailingTitle As String
	Dim NoMailingTitle As String

    'MODIF 20082009 (début)
    Dim milesCreditTitle As String
    Dim milesCreditTitleError As String
    Dim milesCreditSuccessText As String

    Dim milesDebitTitle As String
    Dim milesDebitTitleError As String
    Dim milesDebitSuccessText As String

    Dim milesResetTitle As String
    Dim milesResetTitleError As String
    Dim milesResetSuccessText As String
    Dim milesResetConfirm As String

    ''' <summary>
    ''' One report document per form instance, created along with the form.
    ''' </summary>
    Dim CR1 As New GUI.GReportDoc
    'MODIF 20082009 (fin)
    Friend Shared DefaultSupportIndex As Short
    Friend Shared bShowClientListWithCode As Boolean

    ''' <summary>
    ''' Public, so callers can set it from outside before or after showing the form.
    ''' </summary>
    Public DefaultValue As String

    Dim NbrClient As Integer

    ''' <summary>
    ''' The explicit Nothing matches the default for a String field.
    ''' </summary>
    Private _selectedMilesAccountOwnerCode As String = Nothing

End Class
