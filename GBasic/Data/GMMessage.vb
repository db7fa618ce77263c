''' <summary>
''' The texts of a message database (GM&lt;program&gt;.mdb, table Message: Domain, Code, Message),
''' read once by Init. A missing file is created from the schema named like it, where its program
''' ships one with rows (GMSydeLor.sql), else from GMessage.sql; a message that the store lacks
''' reads as its domain and number, e.g. "27.3".
''' </summary>
Public Class GMMessage
    ''' <summary>
    ''' Message numbers of domain 0 that GuiKDReader reads through Texts; they are the places of
    ''' the matching entries of its own list EMsgMain.
    ''' </summary>
    Public Enum Texts
        NoPermission = 1
        TransferingGuestData = 20
        YouCanUnplugKeyholder = 21
        OtherPermissions = 22
        ErrorOnKeycard = 25
        Issuer = 29
        ReconnectingToServer = 30
    End Enum

    Private ReadOnly _messages As New Dictionary(Of Long, GMessage)
    Private ReadOnly _domains As New Dictionary(Of Integer, List(Of GMessage))
    Private _source As String = ""
    Private _nextList As List(Of GMessage)
    Private _nextIndex As Integer

    Public Function Init(ByVal DataBaseName As String) As Boolean
        _messages.Clear()
        _domains.Clear()
        _source = DataBaseName
        Try
            Using connection As Mono.Data.Sqlite.SqliteConnection = GMDB.OpenAccessFile(DataBaseName, "GMessage")
                Dim table As New DataTable
                Using command As Common.DbCommand = connection.CreateCommand()
                    command.CommandText = "SELECT Domain, Code, Message FROM Message ORDER BY Domain, Code"
                    GMDB.FillTable(command, table)
                End Using
                For Each row As DataRow In table.Rows
                    Dim message As New GMessage(CInt(row("Code")), If(IsDBNull(row("Message")), "", CStr(row("Message"))))
                    Dim domain As Integer = CInt(row("Domain"))
                    _messages(Key(domain, message.Code)) = message
                    If Not _domains.ContainsKey(domain) Then _domains.Add(domain, New List(Of GMessage))
                    _domains(domain).Add(message)
                Next
            End Using
            Return True
        Catch ex As Exception
            GMDB.SetError(ex.Message, "GMMessage", "Init", DataBaseName, GMDB.ErrConnection)
            Return False
        End Try
    End Function

    ''' <summary>The file the messages come from.</summary>
    Public ReadOnly Property Source() As String
        Get
            Return _source
        End Get
    End Property

    Public Function FindMessage(ByVal Domain As Integer, ByVal Number As Integer) As String
        Dim message As GMessage = Nothing
        If _messages.TryGetValue(Key(Domain, Number), message) Then Return message.Message
        Return Domain & "." & Number
    End Function

    ''' <summary>Fills List with the messages of Domain, in the order of their numbers.</summary>
    Public Sub GetList(ByVal Domain As Integer, ByRef List As GCollectionGMessage)
        If List Is Nothing Then List = New GCollectionGMessage
        List.Domain = Domain
        If Not _domains.ContainsKey(Domain) Then Return
        For Each message As GMessage In _domains(Domain)
            List.Add(message)
        Next
    End Sub

    ''' <summary>Gives the first message of Domain; FindNextMessage gives the ones after it.</summary>
    Public Function FindFirstMessage(ByVal Domain As Integer, ByRef Message As GMessage) As Boolean
        _nextList = Nothing
        If Not _domains.TryGetValue(Domain, _nextList) Then Return False
        _nextIndex = 0
        Return FindNextMessage(Message)
    End Function

    Public Function FindNextMessage(ByRef Message As GMessage) As Boolean
        If _nextList Is Nothing OrElse _nextIndex >= _nextList.Count Then Return False
        Message = _nextList(_nextIndex)
        _nextIndex += 1
        Return True
    End Function

    Private Shared Function Key(ByVal domain As Integer, ByVal number As Integer) As Long
        Return CLng(domain) * &H100000000L + (number And &HFFFFFFFFL)
    End Function
End Class

''' <summary>One message of a message database: its number in its domain and its text.</summary>
Public Class GMessage
    Private _code As Integer
    Private _message As String = ""

    Public Sub New()
    End Sub

    Friend Sub New(ByVal code As Integer, ByVal message As String)
        _code = code
        _message = message
    End Sub

    Public ReadOnly Property Code() As Integer
        Get
            Return _code
        End Get
    End Property

    Public ReadOnly Property Message() As String
        Get
            Return _message
        End Get
    End Property
End Class

''' <summary>
''' The messages of a domain as GMMessage.GetList gives them; items are numbered from 1. An item
''' that the store lacks reads as its domain and place, as a missing message does.
''' </summary>
Public Class GCollectionGMessage
    Private ReadOnly _items As New List(Of GMessage)
    Friend Domain As Integer

    Default Public ReadOnly Property Item(ByVal Index As Integer) As GMessage
        Get
            If Index > _items.Count Then Return New GMessage(Index, Domain & "." & Index)
            Return _items(Index - 1)
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return _items.Count
        End Get
    End Property

    Public Sub Remove(ByVal Index As Integer)
        _items.RemoveAt(Index - 1)
    End Sub

    Friend Sub Add(ByVal Message As GMessage)
        _items.Add(Message)
    End Sub
End Class
