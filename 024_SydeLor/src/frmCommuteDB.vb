' Switches a company's data between the local database and the normal one, and shows which mode is
' active. Call Init with the company code before OK is clicked. OK calls CommuteFromLocal when the
' database is already local, and CommuteToLocal otherwise. On success it reloads the captions and
' the picture; both re-read IsLocalDB, so they match the new mode.
Imports GUI.GDeclaration
Imports GBasic.GBasicCS


Friend Class frmCommuteDB
    Inherits System.Windows.Forms.Form

    Private CompanyCode As GBasic.GBString

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "Message"

    ''' <summary>
    ''' The values are implicit, running from 0 to 4, and are used directly as message indices.
    ''' </summary>
    Private Enum EfrmCommuteDB As Integer
        ETitle
        EcmdOKLocal
        EcmdOKNormal
        ECommentLocal
        ECommentNormal
    End Enum

    ''' <summary>
    ''' Looks up the text in message group 32, using the enum value as the index.
    ''' </summary>
    Private Function GetMessage(ByRef Code As EfrmCommuteDB) As String
        GetMessage = GGlobal.MMessage.FindMessage(32, CInt(Code))
    End Function
#End Region

    Public Sub Init(ByRef pCompanyCode As GBasic.GBString)

        CompanyCode = pCompanyCode

    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim Response As Boolean

        ' The wait cursor covers only the commute call, and the cursor is restored before the
        ' result is handled.
        Me.Cursor = Cursors.WaitCursor

        If UpgradeSupport.DallaBexGGCGlobal_definst.GGC.IsLocalDB() Then
            Response = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CommuteFromLocal(CompanyCode, Me)
        Else
            Response = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CommuteToLocal(CompanyCode, Me)
        End If

        Me.Cursor = Cursors.Default

        If Response = True Then
            LoadMessage()
            LoadPicture()
        Else
            ' On failure, the captions and picture are left as they were, and the GGC error is
            ' displayed instead.
            GUI.GErrorMessage.Display(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.Error, True, "", "", Nothing)
        End If
    End Sub

    Private Sub LoadMessage()
        Me.Text = GetMessage(EfrmCommuteDB.ETitle)
        cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.GCancel)
        ' IIf returns an Object, so CType converts it back to the enum. For example, a local
        ' database gives EcmdOKLocal, which is value 1.
        cmdOK.Text = GetMessage(CType(IIf(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.IsLocalDB(), EfrmCommuteDB.EcmdOKLocal, EfrmCommuteDB.EcmdOKNormal), EfrmCommuteDB))
        lblComment.Text = GetMessage(CType(IIf(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.IsLocalDB(), EfrmCommuteDB.ECommentLocal, EfrmCommuteDB.ECommentNormal), EfrmCommuteDB))
    End Sub

    Private Sub LoadPicture()
        ' Image 1 stands for the local database and image 0 for the normal one.
        picDB.Image = ImageList1.Images.Item(CType(IIf(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.IsLocalDB(), 1, 0), Integer))
    End Sub

    Private Sub frmCommuteDB_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        LoadMessage()
        LoadPicture()
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

   ''' <summary>
   ''' Writes the text into the first panel of the status bar.
   ''' </summary>
   Public Sub DisplayStatus(ByVal Status As String)
       StatusBar1.Panels.Item(0).Text = Status
    End Sub
End Class
