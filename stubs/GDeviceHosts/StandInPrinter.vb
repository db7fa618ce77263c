' Stand-in for a ticket/card printer and its card reader (a GDevice driver, named by the printer
' type's Driver "GDeviceHosts.StandInPrinter"). There is no printer here: each copy of a request
' is sent as a text job (backgrounds, then fields with their position) to the printer's spooler
' name, which the spooler stand-in (stubs/Winspool) writes to a file. The reader answers with the
' card put in the file card.txt of the printer's spool folder (its first line is the card's full
' serial number), and takes the card; with no such file there is no card.

''' <summary>The stand-in printer and reader; always ready.</summary>
Public Class StandInPrinter
    Inherits GPrinterDriver
    Implements IPrinterReadPermission

    Public Sub New(ByVal Printer As GPrinter)
        MyBase.New(Printer)
    End Sub

    Public Overrides Function Init(ByVal bBatchMode As Boolean, ByRef errorMsg As String) As Boolean
        Return True
    End Function

    Public Overrides Function ConfigureAndTest(ByVal allowConfig As Boolean) As Boolean
        Return True
    End Function

    Public Overrides Function GetStatus() As GDeclaration.ERequestStatus
        Return GDeclaration.ERequestStatus.Eready
    End Function

    ''' <summary>One job per copy still to print; the request's count and status follow.</summary>
    Public Overrides Function Edit(ByVal Request As GRequest, ByRef StringToPrint As String) As GDeclaration.ERequestStatus
        StringToPrint = ""
        For copy As Integer = Request.NumberOfPrinted + 1 To Request.Quantity
            Dim job As New Text.StringBuilder
            job.AppendLine("Request " & Request.BuildFileName() & " copy " & copy & "/" & Request.Quantity & " source " & Request.PaperSource.ToString())
            Dim background As New GRBackground
            Dim found As Boolean = Request.FindFirstBackground(background)
            While found
                job.AppendLine("Background " & background.BackgroundCode)
                found = Request.FindNextBackground(background)
            End While
            Dim field As New GRField
            found = Request.FindFirstField(field)
            While found
                job.AppendLine("Field " & field.FieldType.ToString() & " at " & field.XPos & "," & field.YPos & ": " & field.Info)
                found = Request.FindNextField(field)
            End While
            If Not RawPrinterHelper.SendStringToPrinter(Printer.PrinterName, job.ToString()) Then
                Request.Status = GDeclaration.ERequestStatus.EprintingError
                Request.UpdateInProcess()
                Return Request.Status
            End If
            StringToPrint &= job.ToString()
            Request.NumberOfPrinted = copy
            Request.Status = If(copy < Request.Quantity, GDeclaration.ERequestStatus.Eprinting, GDeclaration.ERequestStatus.Eok)
            Request.UpdateInProcess()
        Next
        Return Request.Status
    End Function

    Public Overrides Function Cancel(ByVal Request As GRequest) As GDeclaration.ERequestStatus
        If RawPrinterHelper.SendStringToPrinter(Printer.PrinterName, "Cancel " & Request.BuildFileName() & vbCrLf) Then Return GDeclaration.ERequestStatus.Eok
        Return GDeclaration.ERequestStatus.EprintingError
    End Function

    ''' <summary>The card of card.txt goes into Request.SerialNumber; False with no card.</summary>
    Public Function GetSerialNumber(ByVal Request As GRequest) As Boolean Implements IPrinterReadPermission.GetSerialNumber
        Dim card As String = Path.Combine(Winspool.Spooler.PrinterFolder(Printer.PrinterName), "card.txt")
        If Not File.Exists(card) Then Return False
        Dim lines() As String = File.ReadAllLines(card)
        File.Delete(card)
        If lines.Length = 0 OrElse lines(0).Trim() = "" Then Return False
        Request.SerialNumber.Value = lines(0).Trim()
        Return True
    End Function

    ''' <summary>The stand-in card holds no permissions.</summary>
    Public Function ReadPermission(ByVal Request As GRequest) As Boolean Implements IPrinterReadPermission.ReadPermission
        Return False
    End Function

    Public Function EjectCard(ByVal Request As GRequest) As Boolean Implements IPrinterReadPermission.EjectCard
        Return True
    End Function

    Public Overrides Sub Dispose()
    End Sub
End Class
