''' <summary>
''' A card or ticket reader of the workstation, section [Reader&lt;n&gt;] of GDevice.ini (n is its
''' code): Type, Name, Param ("PRINTER,2" for the reader of printer 2).
''' </summary>
Public Class GReader
    Private Shared _readers As New List(Of GReader)

    Public ReaderCode As Short
    Public ReaderType As Short
    Public Name As String = ""
    Public Param As String = ""

    ''' <summary>The reader of that code, or Nothing.</summary>
    Public Shared Function GetReader(ByVal ReaderCode As Integer) As GReader
        For Each r As GReader In _readers
            If r.ReaderCode = ReaderCode Then Return r
        Next
        Return Nothing
    End Function

    ''' <summary>Two readers are the same when they have the same code.</summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim other As GReader = TryCast(obj, GReader)
        Return other IsNot Nothing AndAlso other.ReaderCode = ReaderCode
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return ReaderCode
    End Function

    Public Overrides Function ToString() As String
        Return Name
    End Function

    ''' <summary>
    ''' Whether the reader can read a card's permissions: it is the reader of a printer
    ''' (Param "PRINTER,n") whose driver reads them (IPrinterReadPermission).
    ''' </summary>
    Public ReadOnly Property CanReadPermission() As Boolean
        Get
            Dim parts() As String = Param.Split(","c)
            If parts.Length < 2 OrElse Not parts(0).Trim().Equals("PRINTER", StringComparison.OrdinalIgnoreCase) OrElse Not IsNumeric(parts(1)) Then Return False
            Dim printer As GPrinter = GPrinter.GetPrinter(CInt(parts(1)))
            Dim errorMsg As String = ""
            Return printer IsNot Nothing AndAlso TypeOf printer.GetDriver(errorMsg) Is IPrinterReadPermission
        End Get
    End Property

    ''' <summary>Reads [Device] NumberOfReader and the [Reader&lt;n&gt;] sections.</summary>
    Friend Shared Sub LoadReaders(ByVal config As GBasic.GConfig)
        Dim readers As New List(Of GReader)
        Dim count As Short
        config.ReadInteger("Device", "NumberOfReader", 0S, count)
        For n As Integer = 1 To count
            Dim r As New GReader
            r.ReaderCode = n
            config.ReadInteger("Reader" & n, "Type", 0S, r.ReaderType)
            config.ReadString("Reader" & n, "Name", CStr(n), r.Name)
            config.ReadString("Reader" & n, "Param", "", r.Param)
            readers.Add(r)
        Next
        _readers = readers
    End Sub
End Class
