Public Module GDeclaration

    ''' <summary>Message domains of GUIDevice's forms (frmPhotoDevice reads its texts in domain 15).</summary>
    Public Enum EUIDeviceDomain
        EUIPhotoDevice = 15
    End Enum

End Module
