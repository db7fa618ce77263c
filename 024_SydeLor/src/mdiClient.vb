' Declares the state of a Windows Forms form: public fields that other code may read or set,
' private flags, and private constants that count from zero in three separate numbering sequences
' plus two tab values. Only declarations appear here; since the class is Partial, its other parts
' can use all of these members.
Imports VB = Microsoft.VisualBasic
Imports GWGCardSystem.GWGCardSystem
Imports GSDControl.GSDControl
Imports GWGCardSystem
Imports GCardSystem.GCardSystem
Imports GSale.GSale
Imports GGCardSystem.GGCardSystem
Imports GDevice.GProcessDevice
Imports GUI.GUI

Partial Friend Class mdiClient
    Inherits System.Windows.Forms.Form

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip

#Region "var"
	Public Create As Boolean
	Public CurrentNumBadge As String
	Public DefaultName As String
	Public DefaultSurname As String
	Public bCloseClientList As Boolean
	''' <summary>
	''' Private constants are fixed at compile time and are visible only inside mdiClient, including
	''' its other partial parts.
	''' </summary>
	Private Const TABGLOBAL As Short = 0
	Private Const TABGARANTY As Short = 1
	''' <summary>
	''' CREF through CCONTRACTLOYALTY run from 0 to 11 without gaps, so changing one value means
	''' checking the others for clashes.
	''' </summary>
	Private Const CREF As Short = 0
	Private Const CFAVOURITE As Short = 1
	Private Const CNUM As Short = 2
	Private Const CCDATE As Short = 3
	Private Const CDDATE As Short = 4
	Private Const CEDATE As Short = 5
	Private Const CVALID As Short = 6
	Private Const CBDATE As Short = 7
	Private Const CCAUSE As Short = 8
	Private Const CCARDSYSTEM As Short = 9
	Private Const CCARDTYPE As Short = 10
	Private Const CCONTRACTLOYALTY As Short = 11
	Public nbrBadge As Integer
	''' <summary>
	''' A second sequence restarts at 0 and runs to 9, so its values overlap the first sequence and
	''' the two sets must not be mixed.
	''' </summary>
	Private Const CADATE As Short = 0
	Private Const COPDATE As Short = 1
	Private Const CPRICEGRP As Short = 2
	Private Const CTICKET As Short = 3
	Private Const CQTE As Short = 4
	Private Const CPRICE As Short = 5
	Private Const CTAX As Short = 6
	Private Const CAMOUNT As Short = 7
    Private Const CCashState_InternalRef As Short = 8
	Private Const CInternalRef As Short = 9
	''' <summary>
	''' A Byte holds 0 to 255, which covers every constant value declared here.
	''' </summary>
	Private ColOrder As Byte
    Private DescOrder As Boolean
    ''' <summary>
    ''' A third sequence, CMOPDATE through CMCREDIT, runs from 0 to 4.
    ''' </summary>
    Private Const CMOPDATE As Short = 0
    Private Const CMLABEL As Short = 1
    Private Const CMUSER As Short = 2
    Private Const CMDEBIT As Short = 3
    Private Const CMCREDIT As Short = 4
    ''' <summary>
    ''' This field stays Nothing until it is assigned.
    ''' </summary>
    Private TLMiles As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Private ColMOrder As Byte
    Private DescMOrder As Boolean
    Private ULFinish As Boolean
    Private frmLoad As Boolean
    Private BlockMode As GDeclaration.EButtonMode
    Private Modify As Boolean
    Private ModifyPicture As Boolean
    Private CancelClicked As Boolean
    Private storePathFile As String
    Private AllowUpdate As Boolean
    Private AllowConfig As Boolean
#End Region

End Class
