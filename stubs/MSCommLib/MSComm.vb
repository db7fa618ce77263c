' Stand-in for the MSComm ActiveX control (MSCOMM32.OCX, MSCommLib.MSComm) with a stand-in IER 512
' ticket printer on its serial port. There is no port and no printer here: the printer's folder
' is <GDEVICE_SPOOL or tmp/GDeviceSpool>/COM<n> (stubs/Winspool's folders). Each frame it receives
' (STX ... ETX, a byte after DLE 0x10 taken as data) is written there as <nnnn>-frame.prn, one
' byte a character (Latin-1, as the port sends them). A status enquiry (ENQ 0x05) is answered
' with the status byte of a ready printer (0); while the folder holds a file status.txt, with the
' bytes it lists instead (decimal, one a line, in turn, the last one kept): 6 says out of paper
' (bits 1 and 2), 18 printing (bits 1 and 4).

''' <summary>The serial port of the stand-in IER 512 printer.</summary>
Public Class MSComm
    Private Const STX As Char = ChrW(2), ETX As Char = ChrW(3), ENQ As Char = ChrW(5), DLE As Char = ChrW(&H10)

    Private _portOpen As Boolean
    Private ReadOnly _input As New Queue(Of Char)
    Private ReadOnly _frame As New Text.StringBuilder
    Private _inFrame As Boolean
    Private _escaped As Boolean

    Public CommPort As Short
    Public Settings As String = "9600,N,8,1"
    Public OutBufferSize As Short = 512
    ''' <summary>How many characters Input returns (0: all).</summary>
    Public InputLen As Short

    ''' <summary>The printer's folder: where its frames go and where paperout.txt is looked for.</summary>
    Public ReadOnly Property Folder As String
        Get
            Return Winspool.Spooler.PrinterFolder("COM" & CommPort)
        End Get
    End Property

    ''' <summary>Opens the port COM&lt;CommPort&gt;; a port number below 1 does not exist (error 8002).</summary>
    Public Property PortOpen As Boolean
        Get
            Return _portOpen
        End Get
        Set(ByVal value As Boolean)
            If value AndAlso CommPort < 1 Then Err.Raise(8002, "MSComm", "Invalid port number")
            _portOpen = value
            _input.Clear()
        End Set
    End Property

    ''' <summary>The printer takes every byte at once.</summary>
    Public ReadOnly Property OutBufferCount As Short
        Get
            Return 0
        End Get
    End Property

    ''' <summary>What the printer answered and is not read yet; 0 empties it.</summary>
    Public Property InBufferCount As Short
        Get
            Return CShort(_input.Count)
        End Get
        Set(ByVal value As Short)
            If value = 0 Then _input.Clear()
        End Set
    End Property

    Public ReadOnly Property Input As String
        Get
            Dim n As Integer = If(InputLen = 0, _input.Count, Math.Min(CInt(InputLen), _input.Count))
            Dim s As New Text.StringBuilder
            For i As Integer = 1 To n
                s.Append(_input.Dequeue())
            Next
            Return s.ToString()
        End Get
    End Property

    ''' <summary>Sends the text to the printer; the port must be open (error 8018).</summary>
    Public WriteOnly Property Output As Object
        Set(ByVal value As Object)
            If Not _portOpen Then Err.Raise(8018, "MSComm", "Operation valid only when the port is open")
            For Each c As Char In CStr(value)
                Receive(c)
            Next
        End Set
    End Property

    Private Sub Receive(ByVal c As Char)
        If _inFrame Then
            If _escaped Then
                _frame.Append(c) : _escaped = False
            ElseIf c = DLE Then
                _frame.Append(c) : _escaped = True
            ElseIf c = ETX Then
                _frame.Append(c) : _inFrame = False
                Spool(_frame.ToString())
            Else
                _frame.Append(c)
            End If
        ElseIf c = STX Then
            _frame.Clear().Append(c) : _inFrame = True
        ElseIf c = ENQ Then
            _input.Enqueue(ChrW(NextStatus()))
        End If
    End Sub

    Private Function NextStatus() As Integer
        Dim file As String = Path.Combine(Folder, "status.txt")
        If Not IO.File.Exists(file) Then Return 0
        Dim lines As New List(Of String)(IO.File.ReadAllLines(file).Where(Function(l) l.Trim() <> ""))
        If lines.Count = 0 Then Return 0
        If lines.Count > 1 Then IO.File.WriteAllLines(file, lines.Skip(1))
        Return CInt(lines(0))
    End Function

    Private Sub Spool(ByVal frame As String)
        Dim number As Integer = Directory.GetFiles(Folder, "*-frame.prn").Length + 1
        File.WriteAllBytes(Path.Combine(Folder, number.ToString("0000") & "-frame.prn"), Text.Encoding.GetEncoding(28591).GetBytes(frame))
    End Sub
End Class
