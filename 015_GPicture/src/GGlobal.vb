''' <summary>
''' Module-wide shared state: message and config objects, the init flag, the camera, the shared
''' picture object and the last dialog result.
''' </summary>
Module GGlobal

   Public Const KEY As String = "<KEY>"

   Public MMessage As New GBasic.GMMessage
   Public Config As New GBasic.GConfig
   Public InitOK As Boolean

   Public MyCamera As New GDevice.GCamera
   Public GPI As GGPicture
   Public ShowResult As EGPShowResult
End Module
