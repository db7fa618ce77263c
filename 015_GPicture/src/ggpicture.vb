''' <summary>
''' The entry object of the picture component. Init starts the basic, device and data libraries,
''' reads GPicture.ini and the message database it names, makes sure a local PHOTO folder exists and
''' locates the camera. Show and Show_frmPhotoClient run the two dialogs modally; frmPhotoClient
''' uses MMessage and MyCamera, which Init fills. PrepareToEdit copies a file into a printer's
''' PRINT\PHOTO folder. GPGlobal hands out the one shared instance kept in GGlobal.GPI.
''' </summary>
Public Class GGPicture

Public Function Init() As Boolean
Dim Path As String = ""

    Init = True
    ' After one successful call, later calls return True without repeating setup.
    If InitOK = True Then Exit Function
   
    ' Each step runs only if every earlier one succeeded, so the first failure leaves Init False.
    Init = GBasicGBGlobal_definst.GB.Init(True)
    If Init Then Init = GDeviceGDevGlobal_definst.GDev.Init()
    If Init Then Init = GDataGDGlobal_definst.GD.Init()
    If Init Then _
        Config.Init(GBasicGBGlobal_definst.GB.GPath & "\Ini\GPicture.ini")
      
    If Init Then
        ' The Database/Message entry gives a file name relative to G7Path. A missing entry fails
        ' Init and reports an error.
        Init = (Config.ReadString("Database", "Message", "", Path, False))
        If Not Init Then GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EIMCannotInitFromIniFile) & " GPicture.ini", Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        If Init Then
            Init = MMessage.Init(GBasicGBGlobal_definst.GB.G7Path & "\" & Path)
            If Not Init Then GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EIMCannotInitFromIniFile) & " GPicture.mdb", Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
      
        End If
    End If
    
    If Init Then
        Path = GBasicGBGlobal_definst.GB.GLocalPath & "\PHOTO"
        If Not System.IO.Directory.Exists(Path) Then
            System.IO.Directory.CreateDirectory(Path)
        End If
    End If
    
    ' The camera is looked up even after a failure. InitOK is set only on success, so the next
    ' call retries the whole setup.
    Call GDeviceGDevGlobal_definst.GDev.FindCamera(MyCamera)
    If Init Then InitOK = True
End Function

Public Function Show(ByRef frm As System.Windows.Forms.Form, Title As String, PPrinterCode As Short, PObligatory As Boolean, PFileName As String) As EGPShowResult
Dim frmPhoto1 As New frmPhoto

  With frmPhoto1
      .frmMain = frm
      ' A printer code of zero or less leaves the form's Printer unset.
      If PPrinterCode > 0 Then .Printer = _
         GDevice.GPrinter.GetPrinter(PPrinterCode)
      .Obligatory = PObligatory
      .FileName = PFileName
      .Text = Title
      .ShowDialog()
      ' Returns the shared ShowResult as it stands once the modal dialog has closed.
      Show = ShowResult
      .Dispose()
  End With
End Function

Public Sub Show_frmPhotoClient(ByRef frmMain As System.Windows.Forms.Form, ByRef PathFile As GBasic.GBString)
Dim frmPhotoClient1 As New frmPhotoClient

  With frmPhotoClient1
        .PathFile = PathFile
        .frmMain = frmMain
        .ShowDialog()
        .Dispose()
  End With

End Sub

Public Function PrepareToEdit(ByVal Printer As GDevice.GPrinter, _
               Source As String, Dest As String) As Boolean
Dim DestinationFile As String

    ' The printer's Connection serves as a base folder, e.g. Dest "A1" gives Connection &
    ' "\PRINT\PHOTO\A1.jpg".
    DestinationFile = Printer.Connection & "\PRINT\PHOTO\" & Dest & ".jpg"
    PrepareToEdit = _
         GBasicGBGlobal_definst.GB.CopyFile(Source, DestinationFile, True)
End Function
End Class

''' <summary>
''' Every GPGlobal shares one GGPicture. Only the first construction creates it and resets InitOK to
''' False.
''' </summary>
Public Class GPGlobal
    Public ReadOnly Property GP() As GGPicture
        Get
            GP = GPI
        End Get
    End Property

    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Initialize_Renamed()
        If GPI Is Nothing Then
            GPI = New GGPicture
            InitOK = False
        End If
    End Sub
End Class
