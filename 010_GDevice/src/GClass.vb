''' <summary>
''' Imported by 013 (Imports GDevice.GClass); none of its members is called there.
''' </summary>
Public Class GClass
End Class
