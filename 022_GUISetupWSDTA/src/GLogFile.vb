Imports System.IO

''' <summary>
''' Simple log file to register Error or Debug Info
''' </summary>
Public Class GLogFile

#Region " ----- Members ----- "

#Region " ----- Private ----- "

    ''' <summary>File complete path</summary>
    Private m_strFileName As String

#End Region


#End Region

#Region " ----- Methods ----- "

#Region " ----- Constructor ----- "
    ''' <summary>
    ''' Initialize access to file
    ''' </summary>
    Public Sub New(ByVal path As String, filename As String)
        ' Creates any missing parent folders and does nothing when the folder exists.
        Directory.CreateDirectory(path)
        Me.m_strFileName = System.IO.Path.Combine(path, filename)
    End Sub
#End Region

#Region " ----- Public ----- "

    ''' <summary>
    ''' Add message
    ''' </summary>
    Public Function Log(ByVal strMessage As String) As Boolean
        ' Opens, appends and closes on every call, so lines already written survive a crash.
        File.AppendAllText(m_strFileName, strMessage + vbCrLf)
        Return True
    End Function

    Public Sub Reset()
        ' File.Delete does not throw when the file is missing.
        File.Delete(m_strFileName)
    End Sub

#End Region

#End Region

End Class
