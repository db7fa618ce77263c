''' <summary>
''' A printer or coder of the workstation, section [Printer&lt;n&gt;] of GDevice.ini (n is its
''' local code): Type, Name, Param ("COM1,9600,N,8,1" or the spooler name), Connection (folder of
''' the workstation that drives it), Cut, Dx, Dy, DistantPrinterCode, Local, Paper&lt;k&gt; =
''' "company,source,paper".
''' </summary>
Public Class GPrinter
    Private Shared _printers As New List(Of GPrinter)

    Public LocalPrinterCode As Short
    Public DistantPrinterCode As Short
    Public PrinterName As String = ""
    Public PrinterTypeCode As GDeclaration.EPrinterType
    Public PrinterType As New GPrinterType
    Public Param As String = ""
    Public Connection As String = ""
    Public Cut As Short
    Public dx As Integer
    Public dy As Integer
    Public IsLocal As Boolean = True
    Public Papers As New GCollectionGDevPaper

    Private _driver As GPrinterDriver

    ''' <summary>The printer of that local code, or Nothing.</summary>
    Public Shared Function GetPrinter(ByVal LocalPrinterCode As Integer) As GPrinter
        For Each p As GPrinter In _printers
            If p.LocalPrinterCode = LocalPrinterCode Then Return p
        Next
        Return Nothing
    End Function

    Public Shared Function GetAllPrinters() As GPrinter()
        Return _printers.ToArray()
    End Function

    Public Overrides Function ToString() As String
        Return PrinterName
    End Function

    ''' <summary>The driver of the printer's type, made and initialised on first use (Nothing when it can't be).</summary>
    Friend Function GetDriver(ByRef errorMsg As String) As GPrinterDriver
        If _driver Is Nothing Then
            _driver = GProcessDevice.CreateDriver(Me, errorMsg)
        End If
        Return _driver
    End Function

    ''' <summary>Reads [Device] NumberOfPrinter and the [Printer&lt;n&gt;] sections.</summary>
    Friend Shared Sub LoadPrinters(ByVal config As GBasic.GConfig, ByVal types As GPrinterType())
        Dim printers As New List(Of GPrinter)
        Dim count As Short
        config.ReadInteger("Device", "NumberOfPrinter", 0S, count)
        For n As Integer = 1 To count
            Dim section As String = "Printer" & n
            Dim p As New GPrinter
            Dim type As Short
            Dim keys() As String = Nothing
            Dim values() As String = Nothing
            Dim nbKeys As Short
            p.LocalPrinterCode = n
            config.ReadInteger(section, "Type", 0S, type)
            p.PrinterTypeCode = type
            For Each t As GPrinterType In types
                If t.Code = p.PrinterTypeCode Then p.PrinterType = t
            Next
            config.ReadString(section, "Name", CStr(n), p.PrinterName)
            config.ReadString(section, "Param", "", p.Param)
            config.ReadString(section, "Connection", "", p.Connection)
            config.ReadInteger(section, "Cut", 0S, p.Cut)
            config.ReadLong(section, "Dx", 0, p.dx)
            config.ReadLong(section, "Dy", 0, p.dy)
            config.ReadInteger(section, "DistantPrinterCode", 0S, p.DistantPrinterCode)
            config.ReadBoolean(section, "Local", True, p.IsLocal)
            If config.ReadSection(section, nbKeys, keys, values) Then
                For i As Integer = 0 To nbKeys - 1
                    Dim parts() As String = values(i).Split(","c)
                    If keys(i).StartsWith("Paper", StringComparison.OrdinalIgnoreCase) AndAlso parts.Length = 3 Then
                        Dim paper As New GDevPaper
                        paper.CompanyCode.Value = parts(0)
                        paper.PaperSourceCode = CInt(parts(1))
                        paper.PaperCode.Value = parts(2)
                        p.Papers.Add(paper)
                    End If
                Next
            End If
            printers.Add(p)
        Next
        _printers = printers
    End Sub
End Class
