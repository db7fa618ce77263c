Imports System.Runtime.InteropServices

''' <summary>
''' Sends raw bytes (printer commands, such as the cash drawer's ESC p pulse) to a printer of the
''' spooler by its name, bypassing the printer's driver.
''' </summary>
Public Class RawPrinterHelper

    ' The spooler's calls (winspool.drv), mended at their declaration: the spooler here is the
    ' stand-in of stubs/Winspool, which writes each document to a file.
    Private Shared Function OpenPrinter(ByVal szPrinter As String, ByRef hPrinter As IntPtr, ByVal pd As IntPtr) As Boolean
        Return Winspool.Spooler.OpenPrinter(szPrinter, hPrinter, pd)
    End Function
    Private Shared Function ClosePrinter(ByVal hPrinter As IntPtr) As Boolean
        Return Winspool.Spooler.ClosePrinter(hPrinter)
    End Function
    Private Shared Function StartDocPrinter(ByVal hPrinter As IntPtr, ByVal level As Integer, ByVal docName As String, ByVal dataType As String) As Boolean
        Return Winspool.Spooler.StartDocPrinter(hPrinter, level, docName, dataType)
    End Function
    Private Shared Function EndDocPrinter(ByVal hPrinter As IntPtr) As Boolean
        Return Winspool.Spooler.EndDocPrinter(hPrinter)
    End Function
    Private Shared Function StartPagePrinter(ByVal hPrinter As IntPtr) As Boolean
        Return Winspool.Spooler.StartPagePrinter(hPrinter)
    End Function
    Private Shared Function EndPagePrinter(ByVal hPrinter As IntPtr) As Boolean
        Return Winspool.Spooler.EndPagePrinter(hPrinter)
    End Function
    Private Shared Function WritePrinter(ByVal hPrinter As IntPtr, ByVal pBytes() As Byte, ByVal dwCount As Integer, ByRef dwWritten As Integer) As Boolean
        Return Winspool.Spooler.WritePrinter(hPrinter, pBytes, dwCount, dwWritten)
    End Function

    ''' <summary>One RAW document holding the bytes; True when all were written.</summary>
    Private Shared Function SendBytesToPrinter(ByVal szPrinterName As String, ByVal bytes() As Byte) As Boolean
        Dim hPrinter As IntPtr
        Dim dwWritten As Integer
        Dim bSuccess As Boolean = False
        If OpenPrinter(szPrinterName, hPrinter, IntPtr.Zero) Then
            If StartDocPrinter(hPrinter, 1, "RAW Document", "RAW") Then
                If StartPagePrinter(hPrinter) Then
                    bSuccess = WritePrinter(hPrinter, bytes, bytes.Length, dwWritten) AndAlso dwWritten = bytes.Length
                    EndPagePrinter(hPrinter)
                End If
                EndDocPrinter(hPrinter)
            End If
            ClosePrinter(hPrinter)
        End If
        Return bSuccess
    End Function

    ''' <summary>The string in the ANSI code page that built it with Chr(), as the printer commands are written.</summary>
    Public Shared Function SendStringToPrinter(ByVal szPrinterName As String, ByVal szString As String) As Boolean
        Return SendBytesToPrinter(szPrinterName, Text.Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetBytes(szString))
    End Function
End Class
