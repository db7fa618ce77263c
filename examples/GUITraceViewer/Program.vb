' Example of the trace viewer's typed DataSet (023_GUITraceViewer): reads a trace file as GBasicCS's
' GTrace writes it (GMDB.log beside the program by default), one TraceLine a message and one
' TraceObject a node of the objects that GTrace.PrintObject wrote, writes the DataSet as XML, reads
' it back into a new TraceDataSet and prints its rows.
Module Program
    ' "yyyy-MM-dd HH:mm:ss.fff L ": a message starts at 26, its continuation lines are indented by 26 spaces.
    Private Const Indent As Integer = 26

    Sub Main(ByVal args As String())
        Dim log As String = If(args.Length > 0, args(0), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GMDB.log"))
        Dim traces As New TraceDataSet()
        Dim line As TraceDataSet.TraceLineRow = Nothing
        For Each text As String In File.ReadAllLines(log)
            Dim time As Date
            If text.Length >= Indent AndAlso Date.TryParseExact(text.Substring(0, 23), "yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture, DateTimeStyles.None, time) Then
                line = traces.TraceLine.AddTraceLineRow(time, text.Substring(24, 1), text.Substring(Indent), traces.TraceLine.Count + 1, text.Substring(Indent))
                If line.ShortText.StartsWith("<") Then AddObjects(traces, line.ShortText)
            ElseIf line IsNot Nothing Then
                line.FullText &= vbCrLf & If(text.StartsWith(New String(" "c, Indent)), text.Substring(Indent), text)
            End If
        Next

        Dim xml As String = Path.Combine(Path.GetTempPath(), "guitraceviewer-example.xml")
        traces.WriteXml(xml)
        Console.WriteLine("{0}: {1} lines, {2} objects written to {3}", log, traces.TraceLine.Count, traces.TraceObject.Count, xml)

        Dim back As New TraceDataSet()
        back.ReadXml(xml)
        For Each row As TraceDataSet.TraceLineRow In back.TraceLine
            Console.WriteLine("{0} {1:yyyy-MM-dd HH:mm:ss.fff} {2} {3}", row.Id, row.Time, row.Level, row.ShortText)
            If row.FullText <> row.ShortText Then Console.WriteLine("  " & row.FullText.Replace(vbCrLf, vbCrLf & "  "))
        Next
        Console.WriteLine("Objects:")
        For Each row As TraceDataSet.TraceObjectRow In back.TraceObject
            Console.WriteLine("  {0}{1}", New String(" "c, 2 * row.Level), row.Label)
        Next
    End Sub

    ' Each element and text of the XML that GTrace.PrintObject wrote, at its depth.
    Private Sub AddObjects(ByVal traces As TraceDataSet, ByVal xml As String)
        Using reader As XmlReader = XmlReader.Create(New StringReader(xml), New XmlReaderSettings With {.ConformanceLevel = ConformanceLevel.Fragment})
            Do While reader.Read()
                If reader.NodeType = XmlNodeType.Element Then traces.TraceObject.AddTraceObjectRow(reader.Name, reader.Depth)
                If reader.NodeType = XmlNodeType.Text Then traces.TraceObject.AddTraceObjectRow(reader.Value, reader.Depth)
            Loop
        End Using
    End Sub
End Module
