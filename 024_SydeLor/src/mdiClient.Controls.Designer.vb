Partial Class mdiClient
	Inherits System.Windows.Forms.Form
	Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents Panel6 As System.Windows.Forms.Panel
	Friend WithEvents Panel7 As System.Windows.Forms.Panel
	Friend WithEvents Panel8 As System.Windows.Forms.Panel
	Friend WithEvents Panel9 As System.Windows.Forms.Panel
	Friend WithEvents Panel10 As System.Windows.Forms.Panel
	Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents Panel11 As System.Windows.Forms.Panel
	Friend WithEvents Panel12 As System.Windows.Forms.Panel
	Friend WithEvents Panel13 As System.Windows.Forms.Panel
	Friend WithEvents FlowLayoutPanelCards As System.Windows.Forms.FlowLayoutPanel
	Public WithEvents cmdDelete As System.Windows.Forms.Button
	Public WithEvents optMoreCard As System.Windows.Forms.RadioButton
	Public WithEvents optOneCard As System.Windows.Forms.RadioButton
	Friend WithEvents ImgListFavourite As System.Windows.Forms.ImageList
	Public WithEvents TDBGridHisto As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	Public WithEvents mskComment As System.Windows.Forms.TextBox
	Public WithEvents lblComment As System.Windows.Forms.Label
	Friend WithEvents Panel17 As System.Windows.Forms.Panel
	Friend WithEvents Panel16 As System.Windows.Forms.Panel
	Friend WithEvents Panel15 As System.Windows.Forms.Panel
	Public WithEvents _SSTab_TabPage5 As System.Windows.Forms.TabPage
	Public WithEvents lblMiles As System.Windows.Forms.Label
	Public WithEvents lblMilesValue As System.Windows.Forms.Label
	Public WithEvents mskMOpeDate As GXMask.GMask
	Public WithEvents GEcboMOpeCrit As GXECombo.GECombo
	Public WithEvents cmdMList As System.Windows.Forms.Button
	Public WithEvents cmdMClean As System.Windows.Forms.Button
	Public WithEvents TDBGridMiles As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	Public WithEvents lblMOpeDate As System.Windows.Forms.Label
	Friend WithEvents grpMailing As System.Windows.Forms.GroupBox
	Friend WithEvents chkThirdPartMailing As System.Windows.Forms.CheckBox
	Friend WithEvents chkCommercialMailing As System.Windows.Forms.CheckBox
	Public WithEvents cmdSendPhotoControl As System.Windows.Forms.Button
	Friend WithEvents ImgListBlocking As System.Windows.Forms.ImageList
End Class
