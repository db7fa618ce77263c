Imports Microsoft.Win32

''' <summary>
''' A workstation of its own for an example or a test: the suite's registry folders named point at
''' a folder, and the DSNs named are put aside. Dispose deletes those DSNs as they are then and puts
''' back the DSNs and folder values that were there before. Each example and test project compiles
''' this one file.
''' </summary>
Public Class PutAside
    Implements IDisposable

    Private Const General As String = ".Default\Software\IXNOREL\GENERAL"
    Private ReadOnly _dsns() As String
    Private ReadOnly _folders As New Dictionary(Of String, Object)
    Private ReadOnly _savedDsns As New List(Of GBasic.GDsn)

    Public Sub New(ByVal root As String, ByVal folders() As String, ByVal dsns() As String)
        _dsns = dsns
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In folders
                _folders(name) = key.GetValue(name)
                key.SetValue(name, root)
            Next
        End Using
        For Each name As String In dsns
            Dim dsn As GBasic.GDsn = GBasic.GDsn.GetDSN(name)
            If dsn IsNot Nothing Then _savedDsns.Add(dsn) : dsn.Delete()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each name As String In _dsns
            GBasic.GDsn.GetDSN(name)?.Delete()
        Next
        For Each dsn As GBasic.GDsn In _savedDsns
            dsn.Save(False)
        Next
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In _folders.Keys
                If _folders(name) Is Nothing Then key.DeleteValue(name, False) Else key.SetValue(name, _folders(name))
            Next
        End Using
    End Sub
End Class
