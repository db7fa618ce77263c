''' <summary>
''' The last error of a program part: its message (from the message database or given as text),
''' its level, where it happened (Class, Method), what it was about (Info), the system's own text
''' (System) and number (ErrNumber). ToString gives the whole as one line, which is also the line
''' that InitWithStringAndLog writes to the log.
''' </summary>
Public Class GError
    ''' <summary>The text part of the error; callers may replace it.</summary>
    Public Class GErrorText
        Public Property Message As String = ""
    End Class

    Private ReadOnly mvarMessage As New GErrorText

    Public Property Domain As Integer
    Public Property Number As Integer
    Public Property Level As GDeclaration.EErrorLevel
    Public Property [Class] As String = ""
    Public Property Method As String = ""
    Public Property Info As String = ""
    Public Property System As String = ""
    Public Property ErrNumber As Integer

    Public ReadOnly Property message() As GErrorText
        Get
            Return mvarMessage
        End Get
    End Property

    ''' <summary>Sets an error whose text is message Number of Domain in MMessage.</summary>
    Public Sub Init(ByVal MMessage As GMMessage, ByVal Domain As Integer, ByVal Number As Integer, Optional ByVal Level As GDeclaration.EErrorLevel = GDeclaration.EErrorLevel.ELError, Optional ByVal ClassName As String = "", Optional ByVal Method As String = "", Optional ByVal Info As String = "", Optional ByVal System As String = "", Optional ByVal ErrNumber As Integer = 0, Optional ByVal Source As String = "")
        Dim text As String = If(MMessage Is Nothing, Domain & "." & Number, MMessage.FindMessage(Domain, Number))
        InitWithString(text, Level, ClassName, Method, Info, System, ErrNumber, Source)
        Me.Domain = Domain
        Me.Number = Number
    End Sub

    ''' <summary>Sets an error with its text given. Source, when given, is kept in System.</summary>
    Public Sub InitWithString(ByVal Message As String, Optional ByVal Level As GDeclaration.EErrorLevel = GDeclaration.EErrorLevel.ELError, Optional ByVal ClassName As String = "", Optional ByVal Method As String = "", Optional ByVal Info As Object = "", Optional ByVal System As String = "", Optional ByVal ErrNumber As Integer = 0, Optional ByVal Source As String = "")
        mvarMessage.Message = If(Message, "")
        Me.Level = Level
        Me.Class = If(ClassName, "")
        Me.Method = If(Method, "")
        Me.Info = If(Info Is Nothing OrElse IsDBNull(Info), "", CStr(Info))
        Me.System = If(System, "")
        If Not String.IsNullOrEmpty(Source) Then Me.System = If(Me.System = "", Source, Me.System & " " & Source)
        Me.ErrNumber = ErrNumber
        Domain = 0
        Number = 0
    End Sub

    ''' <summary>Sets the error and writes its line to the log GBasic.log (see GLogFile).</summary>
    Public Sub InitWithStringAndLog(ByVal Level As GBasicCS.TraceLevel, ByVal Message As String, ByVal ClassName As String, ByVal Method As String, Optional ByVal Info As String = "", Optional ByVal System As String = "")
        Dim errorLevel As GDeclaration.EErrorLevel
        Select Case Level.ToString().ToUpperInvariant()
            Case "OFF", "INFO", "VERBOSE", "DEBUG", "NORMALTRACE", "EXHAUSTIVE"
                errorLevel = GDeclaration.EErrorLevel.EInfo
            Case "WARNING"
                errorLevel = GDeclaration.EErrorLevel.EErrorWarning
            Case Else
                errorLevel = GDeclaration.EErrorLevel.ELError
        End Select
        InitWithString(Message, errorLevel, ClassName, Method, Info, System)
        Dim log As New GLogFile
        log.Init(LogFileName)
        log.Log(Level.ToString() & " " & ToString(), True, True)
        log.CloseLog()
    End Sub

    ''' <summary>The log that InitWithStringAndLog writes to.</summary>
    Public Const LogFileName As String = "GBasic.log"

    ''' <summary>"Message &lt;Info&gt; System (ErrNumber) &lt;Class&gt; &lt;Method&gt;"; empty parts are left out.</summary>
    Public Overrides Function ToString() As String
        Dim s As String = mvarMessage.Message
        If Info <> "" Then s &= " <" & Info & ">"
        If System <> "" Then s &= " " & System
        If ErrNumber <> 0 Then s &= " (" & ErrNumber & ")"
        If [Class] <> "" Then s &= " <" & [Class] & ">"
        If Method <> "" Then s &= " <" & Method & ">"
        Return s
    End Function
End Class

''' <summary>Named by Imports lines of GData; no member of it is called.</summary>
Public Module GGlobalError
End Module
