''' <summary>
''' A tray or path of a printer or coder (GDeclaration.EPaperSource) that a support can be taken
''' from. One instance per known source.
''' </summary>
Public Class PrinterSource
    Private Shared ReadOnly _known As New Dictionary(Of GDeclaration.EPaperSource, PrinterSource)

    Private ReadOnly _value As GDeclaration.EPaperSource

    Private Sub New(ByVal value As GDeclaration.EPaperSource)
        _value = value
    End Sub

    Public ReadOnly Property Value() As GDeclaration.EPaperSource
        Get
            Return _value
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return _value.ToString()
    End Function

    ''' <summary>The source of that number, or Nothing for a number that names no source.</summary>
    Public Shared Function GetKnownPrinterSource(ByVal source As GDeclaration.EPaperSource) As PrinterSource
        If Not [Enum].IsDefined(GetType(GDeclaration.EPaperSource), source) Then Return Nothing
        SyncLock _known
            Dim known As PrinterSource = Nothing
            If Not _known.TryGetValue(source, known) Then
                known = New PrinterSource(source)
                _known.Add(source, known)
            End If
            Return known
        End SyncLock
    End Function

    ''' <summary>True for the continuous-paper (leporello) paths; the others hold cards or tickets cut to size.</summary>
    Public Shared Function IsPrinterSourcePaper(ByVal source As GDeclaration.EPaperSource) As Boolean
        Select Case source
            Case GDeclaration.EPaperSource.LEPORELLO1, GDeclaration.EPaperSource.LEPORELLO2,
                 GDeclaration.EPaperSource.LEPORELLO_MV, GDeclaration.EPaperSource.CO_LEPORELLO
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Whether a support of that media kind can be taken from this source: paper from a paper
    ''' path, any other kind from the others. An unknown kind (Nothing) fits every source.
    ''' </summary>
    Public Function IsMediaKindCompatible(ByVal kind As MediaKind) As Boolean
        If kind Is Nothing Then Return True
        Return kind.IsPaper = IsPrinterSourcePaper(_value)
    End Function
End Class
