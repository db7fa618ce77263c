Imports System.IO

''' <summary>
''' A log file that lines are appended to. Init takes a file name: a bare name goes to the Log
''' folder of GLocalPath (of the temporary folder when GLocalPath is not set), a path is used as
''' it is. Each line starts with the date and time unless Log is told otherwise.
''' </summary>
Public Class GLogFile
    Implements IDisposable

    Private mvarFilePath As String = ""

    Public Sub Init(ByVal FileName As String)
        If FileName.Contains("\") OrElse FileName.Contains("/") Then
            mvarFilePath = GGBasic.LocalPath(FileName)
        Else
            Dim root As String = GBasicCS.GG7.GetGLocalPath()
            Dim folder As String = If(String.IsNullOrEmpty(root), Path.Combine(Path.GetTempPath(), "Log"), Path.Combine(GGBasic.LocalPath(root), "Log"))
            mvarFilePath = Path.Combine(folder, FileName)
        End If
    End Sub

    ''' <summary>The full path of the log file.</summary>
    Public ReadOnly Property GetFilePath() As String
        Get
            Return mvarFilePath
        End Get
    End Property

    ''' <summary>Appends Message; WithDate puts the date and time in front, NewLine ends the line.</summary>
    Public Sub Log(ByVal Message As String, Optional ByVal WithDate As Boolean = True, Optional ByVal NewLine As Boolean = True)
        If mvarFilePath = "" Then Return
        Dim line As String = If(WithDate, Now.ToString("yyyy-MM-dd HH:mm:ss") & " ", "") & Message & If(NewLine, vbCrLf, "")
        Try
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(mvarFilePath)))
            File.AppendAllText(mvarFilePath, line)
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            ' A log that cannot be written must not stop the program.
        End Try
    End Sub

    ''' <summary>Each line is written when logged, so closing has nothing left to write.</summary>
    Public Sub CloseLog()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseLog()
    End Sub
End Class

''' <summary>The sub-folders of Root, walked with FindFirst*/FindNext* (in name order).</summary>
Public Class GDirectory
    Private mvarRoot As String = ""
    Private mvarSubDirectories As String()
    Private mvarNext As Integer

    Public Property Root() As String
        Get
            Return mvarRoot
        End Get
        Set(ByVal Value As String)
            mvarRoot = If(Value, "")
            mvarSubDirectories = Nothing
        End Set
    End Property

    Public ReadOnly Property IsAccessible() As Boolean
        Get
            If mvarRoot <> "" AndAlso Directory.Exists(GGBasic.LocalPath(mvarRoot)) Then Return True
            GBGlobal.GB.Error.InitWithString("Directory not found", GDeclaration.EErrorLevel.ELError, "GDirectory", "IsAccessible", mvarRoot)
            Return False
        End Get
    End Property

    ''' <summary>The first sub-folder, as Root\name; False when there is none.</summary>
    Public Function FindFirstSubDirectory(ByRef SubDirectory As String) As Boolean
        Dim name As String = Nothing
        If Not FindFirstSubDirectoryWithoutPath(name) Then Return False
        SubDirectory = mvarRoot.TrimEnd("\"c, "/"c) & "\" & name
        Return True
    End Function

    Public Function FindNextSubDirectory(ByRef SubDirectory As String) As Boolean
        If mvarSubDirectories Is Nothing OrElse mvarNext >= mvarSubDirectories.Length Then Return False
        SubDirectory = mvarRoot.TrimEnd("\"c, "/"c) & "\" & mvarSubDirectories(mvarNext)
        mvarNext += 1
        Return True
    End Function

    ''' <summary>The name alone of the first sub-folder.</summary>
    Public Function FindFirstSubDirectoryWithoutPath(ByRef SubDirectory As String) As Boolean
        Dim folder As String = GGBasic.LocalPath(mvarRoot)
        If mvarRoot = "" OrElse Not Directory.Exists(folder) Then Return False
        mvarSubDirectories = Directory.GetDirectories(folder).Select(Function(d) Path.GetFileName(d)).OrderBy(Function(d) d, StringComparer.OrdinalIgnoreCase).ToArray()
        mvarNext = 0
        If mvarSubDirectories.Length = 0 Then Return False
        SubDirectory = mvarSubDirectories(0)
        mvarNext = 1
        Return True
    End Function
End Class

''' <summary>A drive (its root, e.g. A:\) used for transfers.</summary>
Public Class GDrive
    Public Property Value As String = ""

    ''' <summary>
    ''' True when the drive can be read (and, with TestWrite, written). AskDisk and ShowMessage
    ''' are accepted as callers pass them; no prompt is shown.
    ''' </summary>
    Public Function IsAccessible(Optional ByVal TestWrite As Boolean = False, Optional ByVal AskDisk As Boolean = False, Optional ByVal ShowMessage As Boolean = False) As Boolean
        Dim root As String = GGBasic.LocalPath(Value)
        ' The drive of a path is its first three characters (D:\); on Unix, that of /data/... ("/da") is the root /.
        If root IsNot Nothing AndAlso root.Length <= 3 AndAlso root.StartsWith("/") AndAlso Not Directory.Exists(root) Then root = "/"
        If String.IsNullOrEmpty(root) OrElse Not Directory.Exists(root) Then
            GBGlobal.GB.Error.InitWithString("Drive not accessible", GDeclaration.EErrorLevel.ELError, "GDrive", "IsAccessible", Value)
            Return False
        End If
        If Not TestWrite Then Return True
        Dim probe As String = Path.Combine(root, "~gdrive" & Process.GetCurrentProcess().Id & ".tmp")
        Try
            File.WriteAllText(probe, "")
            File.Delete(probe)
            Return True
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            GBGlobal.GB.Error.InitWithString(ex.Message, GDeclaration.EErrorLevel.ELError, "GDrive", "IsAccessible", Value)
            Return False
        End Try
    End Function

    ''' <summary>True for a network drive.</summary>
    Public ReadOnly Property IsRemote() As Boolean
        Get
            Try
                Dim root As String = GGBasic.LocalPath(Value)
                Dim best As DriveInfo = Nothing
                For Each d As DriveInfo In DriveInfo.GetDrives()
                    If root.StartsWith(d.RootDirectory.FullName, StringComparison.OrdinalIgnoreCase) AndAlso (best Is Nothing OrElse d.RootDirectory.FullName.Length > best.RootDirectory.FullName.Length) Then best = d
                Next
                Return best IsNot Nothing AndAlso best.DriveType = DriveType.Network
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
                Return False
            End Try
        End Get
    End Property
End Class

''' <summary>A file (or, for Delete, the files that a pattern such as *.jpg names).</summary>
Public Class GBasicFile
    Public Property Path As String = ""

    Private ReadOnly Property LocalFile() As String
        Get
            Return GGBasic.LocalPath(Path)
        End Get
    End Property

    Public ReadOnly Property GetName() As String
        Get
            Return IO.Path.GetFileName(Path.Replace("\"c, "/"c))
        End Get
    End Property

    Public Function IsAccessible(Optional ByVal ForWrite As Boolean = False) As Boolean
        Return GBGlobal.GB.FileIsAccessible(Path, ForWrite)
    End Function

    ''' <summary>Deletes the file, or every file matching the name when it holds * or ?.</summary>
    Public Sub Delete()
        Dim f As String = Path.Replace("\"c, "/"c)
        Dim name As String = IO.Path.GetFileName(f)
        If name.Contains("*") OrElse name.Contains("?") Then
            For Each file As String In GGBasic.GetFiles(IO.Path.GetDirectoryName(f), name)
                TryDelete(file)
            Next
        ElseIf IO.File.Exists(LocalFile) Then
            TryDelete(LocalFile)
        End If
    End Sub

    Private Sub TryDelete(ByVal file As String)
        Try
            IO.File.Delete(file)
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            GBGlobal.GB.Error.InitWithString(ex.Message, GDeclaration.EErrorLevel.ELError, "GBasicFile", "Delete", file)
        End Try
    End Sub

    Public Function Copy(ByVal Destination As Object, ByVal Overwrite As Boolean) As Boolean
        Return GBGlobal.GB.CopyFile(Path, CStr(Destination), Overwrite)
    End Function

    ''' <summary>Renames the file in its folder; Path then names the new file.</summary>
    Public Function Rename(ByVal NewName As String) As Boolean
        Dim source As String = LocalFile
        If Not IO.File.Exists(source) Then Return False
        Try
            IO.File.Move(source, IO.Path.Combine(IO.Path.GetDirectoryName(source), NewName))
            Path = Path.Substring(0, Math.Max(Path.LastIndexOfAny({"\"c, "/"c}) + 1, 0)) & NewName
            Return True
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            GBGlobal.GB.Error.InitWithString(ex.Message, GDeclaration.EErrorLevel.ELError, "GBasicFile", "Rename", Path)
            Return False
        End Try
    End Function
End Class

''' <summary>Helpers on the system's temporary folder, processes and windows (GGBasic.FSystem).</summary>
Public Class GFileSystem
    ''' <summary>The temporary folder, without a trailing separator.</summary>
    Public ReadOnly Property GetTempDir() As String
        Get
            Return IO.Path.GetTempPath().TrimEnd(IO.Path.DirectorySeparatorChar)
        End Get
    End Property

    ''' <summary>Waits until the process of that id has ended.</summary>
    Public Sub WaitForEndOfProcess(ByVal ProcessId As Integer)
        Try
            Process.GetProcessById(ProcessId).WaitForExit()
        Catch ex As ArgumentException
            ' The process has already ended.
        End Try
    End Sub

    ''' <summary>
    ''' The id of the program whose window title or name is WindowName, 0 when none runs. It
    ''' stands for the window handle: CloseWindow takes it back.
    ''' </summary>
    Public Function FindWindowByName(ByVal WindowName As String, ByVal ClassName As String) As Integer
        For Each p As Process In Process.GetProcesses()
            Try
                If String.Equals(p.ProcessName, WindowName, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(p.MainWindowTitle, WindowName, StringComparison.OrdinalIgnoreCase) Then Return p.Id
            Catch ex As InvalidOperationException
            End Try
        Next
        Return 0
    End Function

    ''' <summary>Asks the program found by FindWindowByName to close its window.</summary>
    Public Sub CloseWindow(ByVal Window As Integer)
        Try
            Process.GetProcessById(Window).CloseMainWindow()
        Catch ex As ArgumentException
        Catch ex As InvalidOperationException
        End Try
    End Sub
End Class

''' <summary>The help file of a program, shown by topic.</summary>
Public Class GMHelp
    Public Property FileName As String = ""

    Public Sub Display(ByVal Window As Integer)
        Windows.Forms.Help.ShowHelp(Nothing, GGBasic.LocalPath(FileName))
    End Sub

    Public Sub DisplayTopic(ByVal Window As Integer, ByVal Topic As String)
        Windows.Forms.Help.ShowHelp(Nothing, GGBasic.LocalPath(FileName), Windows.Forms.HelpNavigator.Topic, Topic)
    End Sub
End Class

''' <summary>The progress bar of the suite's windows: GBasicCS's StylishProgressBar.</summary>
Public Class GBProgressBar
    Inherits GBasicCS.StylishProgressBar
End Class

''' <summary>Named by Imports lines of the parts; no member of them is called.</summary>
Public Module GImage
End Module

Public Module GBlob
End Module

Public Module GExcelFile
End Module

Public Module GErrorHandler
End Module

Public Module GXMLUtils
End Module
