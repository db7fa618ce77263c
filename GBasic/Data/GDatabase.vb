''' <summary>Named by Imports lines of G7Version (Convert_05_00_00, Convert_05_01_00): the device kinds that its ini conversion reads and writes.</summary>
Public Module GDatabase
    ''' <summary>Type of a [ReaderN] section of GDevice.INI; no Type reads as eGClient (values in the order the callers list them).</summary>
    Public Enum eReaderType
        eGClient = 0
        eGPrinter = 1
    End Enum

    ''' <summary>Type of a [PrinterN] section of GDevice.INI; no Type reads as eLayaout.</summary>
    Public Enum ePrinterType
        eLayaout = 0
        ePrinterTC42 = 1
        ePrinterTC39 = 2
        ePrinterG36 = 3
        ePrinterG36N = 4
        ePrinterG38 = 5
    End Enum
End Module
