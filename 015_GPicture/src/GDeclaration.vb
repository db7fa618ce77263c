''' <summary>
''' Holds the shared enumerations: the message domain of each form, and the result codes a photo
''' dialog returns.
''' </summary>
Public Module GDeclaration

   Public Enum EGDDomain
      EGDPGGPicture = 0
      EGDPfrmPhoto = 1
      EGDPfrmPhotoClient = 2
   End Enum

   Public Enum EGPShowResult
      EGPCancelOperation = 0
      EGPOK = 1
      EGPCancel = 2
      EGPCancelAll = 3
   End Enum

End Module
