' Declares the state of the client form: its constructor, disposal, control fields and
' per-instance data. Construction runs the base Form constructor, then the field initializers,
' then InitializeComponent. Disposal releases the components container before the base Form cleans
' up. All control fields are WithEvents, so Handles clauses follow whichever control a field
' holds.
Imports VB = Microsoft.VisualBasic
Imports GUI.cFrmLibelle
Imports GBasic.cString
Imports GBasic.cVBFormat
Imports GCl.GXClient
Imports CliExt = GData.cExtension.cExClient

Partial Friend Class mdiClient
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	Public Sub New()
		' MyBase.New must come first; Visual Basic runs the field initializers for CliCode,
		' BadgeRows and both grids right after it, so they exist before InitializeComponent runs.
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Disposing is True for an explicit Dispose call and False from the finalizer; the
		' component list is only released in the first case.
		If Disposing Then
			' The check is needed because components can be Nothing.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base call runs on both paths, so the Form always releases its own resources.
		MyBase.Dispose(Disposing)
	End Sub

	'Required by the Windows Form Designer
	''' <summary>
	''' WithEvents lets handlers bind with Handles; assigning a new control to one of these fields
	''' moves the handlers to it.
	''' </summary>
	Public WithEvents picICOClient As System.Windows.Forms.PictureBox
	Public WithEvents Picture1 As System.Windows.Forms.PictureBox
	Public WithEvents lblCRef As System.Windows.Forms.Label
	Public WithEvents lblCRefValue As System.Windows.Forms.Label
	Public WithEvents fraExternalRef As System.Windows.Forms.GroupBox
	Public WithEvents picContract As System.Windows.Forms.PictureBox
	Public WithEvents lblCode As System.Windows.Forms.Label
	Public WithEvents lblCodeValue As System.Windows.Forms.Label
	Public WithEvents fraCode As System.Windows.Forms.GroupBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	Public WithEvents chkNPAI As System.Windows.Forms.CheckBox
	Public WithEvents chkMailing As System.Windows.Forms.CheckBox
	Public WithEvents GComboCountry As GXCombo.GCombo
	Public WithEvents mskAd1 As GXMask.GMask
	Public WithEvents mskAd2 As GXMask.GMask
	Public WithEvents mskAd3 As GXMask.GMask
	Public WithEvents mskPost As GXMask.GMask
	Public WithEvents mskTown As GXMask.GMask
	Public WithEvents mskAd4 As GXMask.GMask
	Public WithEvents lblPost As System.Windows.Forms.Label
	Public WithEvents lblTown As System.Windows.Forms.Label
	Public WithEvents lblCountry As System.Windows.Forms.Label
	Public WithEvents fraAd As System.Windows.Forms.GroupBox
	Public WithEvents optMasculin As System.Windows.Forms.RadioButton
	Public WithEvents optFeminin As System.Windows.Forms.RadioButton
	Public WithEvents fraSexe As System.Windows.Forms.GroupBox
	Public WithEvents cmdCapture As System.Windows.Forms.Button
	Public WithEvents GComboNationality As GXCombo.GCombo
	Public WithEvents mskName As GXMask.GMask
	Public WithEvents mskSurname As GXMask.GMask
	Public WithEvents mskTel As GXMask.GMask
	Public WithEvents mskFax As GXMask.GMask
	Public WithEvents mskMail As GXMask.GMask
	Public WithEvents GComboCType As GXCombo.GCombo
	Public WithEvents GComboCC As GXCombo.GCombo
	Public WithEvents mskBirthDate As GXMask.GMask
	Public WithEvents GComboHeading As GXCombo.GCombo
	Public WithEvents mskMobil As GXMask.GMask
	Public WithEvents lblMobil As System.Windows.Forms.Label
	Public WithEvents lblHeading As System.Windows.Forms.Label
	Public WithEvents lblNationality As System.Windows.Forms.Label
	Public WithEvents lblMail As System.Windows.Forms.Label
	Public WithEvents lblFax As System.Windows.Forms.Label
	Public WithEvents lblTel As System.Windows.Forms.Label
	Public WithEvents lblSurname As System.Windows.Forms.Label
	Public WithEvents lblName As System.Windows.Forms.Label
	Public WithEvents lblCustomerType As System.Windows.Forms.Label
	Public WithEvents lblCC As System.Windows.Forms.Label
	Public WithEvents lblBirthDate As System.Windows.Forms.Label
	Public WithEvents picClient As System.Windows.Forms.PictureBox
	Public WithEvents fraCaracteristiques As System.Windows.Forms.Panel
	Public WithEvents _SSTab_TabPage0 As System.Windows.Forms.TabPage
	Public WithEvents GMaskIdentityNum As GXMask.GMask
#End Region 

	''' <summary>
	''' Created with New at construction, so it is not Nothing unless code assigns Nothing to it;
	''' being Public, code outside the form can read or replace it.
	''' </summary>
	Public CliCode As New GBasic.GBString 'Client sur lequel on travail

	''' <summary>
	''' These four hold the distinct values 2 to 5, but they are instance fields, not Const, so
	''' reassigning one changes it only for this form instance.
	''' </summary>
	Dim TABCARD As Short = 2
	Dim TABHISTO As Short = 3
	Dim TABCONSO As Short = 4
	Dim TABMILES As Short = 5

	''' <summary>
	''' These three are Private and built by field initializers, so each form instance owns separate
	''' objects.
	''' </summary>
	Private BadgeRows As New GUI.GXArray
	Private MyListSale As New GUI.GTDBGrid 'liste de vente en cours
	Private MyListMiles As New GUI.GTDBGrid 'liste des avoirs Miles
End Class
