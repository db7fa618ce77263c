''' <summary>
''' Pairs a firmware file name with a name, both set only in a constructor and exposed read-only
''' afterwards.
''' </summary>
Public Class GFirmwareUpdate
    Private _filename As String
    Public ReadOnly Property Filename() As String
        Get
            Return _filename
        End Get
    End Property

    Private _name As String
    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

    Public Sub New(ByVal filename As String, ByVal name As String)
        ' Neither argument is checked, so Nothing or empty values are stored as given.
        _filename = filename
        _name = name
    End Sub
    ''' <summary>
    ''' The name is left empty rather than Nothing.
    ''' </summary>
    Public Sub New(ByVal filename As String)
        _filename = filename
        _name = String.Empty
    End Sub
End Class
