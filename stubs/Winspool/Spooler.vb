' Stand-in for the Windows print spooler (winspool.drv: OpenPrinter, StartDocPrinter, WritePrinter...).
' There is no spooler here: each document a printer gets is written to a file,
' <spool folder>/<printer name>/<nnnn>-<document name>.prn. The spool folder is GDEVICE_SPOOL, or
' GDeviceSpool in the temporary folder. A printer's folder also holds the card the stand-in reader
' answers with (card.txt).

''' <summary>The stand-in spooler: any printer name opens; a document is a file once it ends.</summary>
Public Class Spooler
    Private Class Job
        Public PrinterName As String
        Public DocName As String = "Document"
        Public Data As New MemoryStream
    End Class

    Private Shared ReadOnly _jobs As New Dictionary(Of Integer, Job)
    Private Shared _lastHandle As Integer

    Public Shared ReadOnly Property Folder() As String
        Get
            Dim f As String = Environment.GetEnvironmentVariable("GDEVICE_SPOOL")
            If String.IsNullOrEmpty(f) Then f = Path.Combine(Path.GetTempPath(), "GDeviceSpool")
            Return f
        End Get
    End Property

    ''' <summary>The folder of one printer (made when missing).</summary>
    Public Shared Function PrinterFolder(ByVal printerName As String) As String
        Dim name As String = printerName
        For Each c As Char In Path.GetInvalidFileNameChars()
            name = name.Replace(c, "_"c)
        Next
        Dim f As String = Path.Combine(Folder, name)
        Directory.CreateDirectory(f)
        Return f
    End Function

    Public Shared Function OpenPrinter(ByVal printerName As String, ByRef hPrinter As IntPtr, ByVal pDefault As IntPtr) As Boolean
        If String.IsNullOrEmpty(printerName) Then Return False
        SyncLock _jobs
            _lastHandle += 1
            _jobs.Add(_lastHandle, New Job With {.PrinterName = printerName})
            hPrinter = New IntPtr(_lastHandle)
        End SyncLock
        Return True
    End Function

    Public Shared Function StartDocPrinter(ByVal hPrinter As IntPtr, ByVal level As Integer, ByVal docName As String, ByVal dataType As String) As Boolean
        Dim j As Job = GetJob(hPrinter)
        If j Is Nothing Then Return False
        j.DocName = If(docName, "Document")
        j.Data.SetLength(0)
        Return True
    End Function

    Public Shared Function StartPagePrinter(ByVal hPrinter As IntPtr) As Boolean
        Return GetJob(hPrinter) IsNot Nothing
    End Function

    Public Shared Function WritePrinter(ByVal hPrinter As IntPtr, ByVal bytes() As Byte, ByVal count As Integer, ByRef written As Integer) As Boolean
        Dim j As Job = GetJob(hPrinter)
        written = 0
        If j Is Nothing Then Return False
        j.Data.Write(bytes, 0, count)
        written = count
        Return True
    End Function

    Public Shared Function EndPagePrinter(ByVal hPrinter As IntPtr) As Boolean
        Return GetJob(hPrinter) IsNot Nothing
    End Function

    ''' <summary>Writes the document to the printer's folder.</summary>
    Public Shared Function EndDocPrinter(ByVal hPrinter As IntPtr) As Boolean
        Dim j As Job = GetJob(hPrinter)
        If j Is Nothing Then Return False
        SyncLock _jobs
            Dim f As String = PrinterFolder(j.PrinterName)
            Dim n As Integer = Directory.GetFiles(f, "*.prn").Length + 1
            Dim docName As String = j.DocName
            For Each c As Char In Path.GetInvalidFileNameChars()
                docName = docName.Replace(c, "_"c)
            Next
            File.WriteAllBytes(Path.Combine(f, n.ToString("0000") & "-" & docName & ".prn"), j.Data.ToArray())
        End SyncLock
        Return True
    End Function

    Public Shared Function ClosePrinter(ByVal hPrinter As IntPtr) As Boolean
        SyncLock _jobs
            Return _jobs.Remove(hPrinter.ToInt32())
        End SyncLock
    End Function

    Private Shared Function GetJob(ByVal hPrinter As IntPtr) As Job
        SyncLock _jobs
            Dim j As Job = Nothing
            _jobs.TryGetValue(hPrinter.ToInt32(), j)
            Return j
        End SyncLock
    End Function
End Class
