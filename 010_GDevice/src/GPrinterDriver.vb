''' <summary>
''' Base of the printer and coder drivers (plug-ins such as 014's GGIER512). GDevice makes the
''' driver named by the printer's type (GPrinterType.Driver, its full class name) with the printer
''' (GProcessDevice), initialises it and hands it the requests of that printer.
''' </summary>
Public MustInherit Class GPrinterDriver
    Implements IDisposable

    Public Printer As GPrinter

    Public Sub New(ByVal Printer As GPrinter)
        Me.Printer = Printer
    End Sub

    Public MustOverride Function Init(ByVal bBatchMode As Boolean, ByRef errorMsg As String) As Boolean
    Public MustOverride Function ConfigureAndTest(ByVal allowConfig As Boolean) As Boolean
    ''' <summary>Prints the request's remaining copies; StringToPrint gets what was sent.</summary>
    Public MustOverride Function Edit(ByVal Request As GRequest, ByRef StringToPrint As String) As GDeclaration.ERequestStatus
    Public MustOverride Function Cancel(ByVal Request As GRequest) As GDeclaration.ERequestStatus
    Public MustOverride Function GetStatus() As GDeclaration.ERequestStatus
    Public MustOverride Sub Dispose() Implements IDisposable.Dispose
End Class
