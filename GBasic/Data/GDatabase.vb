''' <summary>Named by Imports lines of G7Version (Convert_05_00_00, Convert_05_01_00); no member of it is called.</summary>
Public Module GDatabase
End Module
