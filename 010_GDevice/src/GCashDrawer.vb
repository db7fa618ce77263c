''' <summary>
''' Holds the cash drawer settings in one shared instance: LoadCashDrawer fills it from the
''' [CashDrawer] config section, SaveCashDrawer writes the same keys back as INI text, and
''' OpenCashDrawer kicks the drawer through the named printer.
''' </summary>
Public Class GCashDrawer
    Private Shared _cashDrawer As GCashDrawer

    Public UseCashDrawer As Boolean
    Public PrinterName As String
    Public PulseLength As Short

    Public Shared Property CashDrawer() As GCashDrawer
        Get
            Return _cashDrawer
        End Get
        Set(ByVal value As GCashDrawer)
            _cashDrawer = value
        End Set
    End Property

    Friend Shared Sub LoadCashDrawer()
        ' Replaces the shared instance before reading, so unset keys fall back to disabled, no
        ' printer and a 100 ms pulse.
        _cashDrawer = New GCashDrawer

        ' Lecture de la section [CashDrawer]
        GGlobal.GDevI.Config.ReadBoolean("CashDrawer", "UseCashDrawer", False, _cashDrawer.UseCashDrawer)
        GGlobal.GDevI.Config.ReadString("CashDrawer", "PrinterName", "", _cashDrawer.PrinterName)
        GGlobal.GDevI.Config.ReadInteger("CashDrawer", "PulseLength", 100S, _cashDrawer.PulseLength)
    End Sub

    Friend Shared Function SaveCashDrawer() As String
        Dim strValues As New Text.StringBuilder

        strValues.AppendLine("[CashDrawer]")
        strValues.AppendLine("UseCashDrawer=" & IIf(_cashDrawer.UseCashDrawer, "1", "0"))
        strValues.AppendLine("PrinterName=" & _cashDrawer.PrinterName)
        strValues.AppendLine("PulseLength=" & _cashDrawer.PulseLength)

        Return strValues.ToString
    End Function

    Public Function OpenCashDrawer() As Boolean
        If Not UseCashDrawer Then Return True

        ' The ESC/POS ESC p command counts pulse time in 2 ms steps, so 100 ms becomes 50;
        ' anything over 510 ms is capped at the one-byte limit of 255.
        Dim PulseBeginMS As Integer = PulseLength \ 2 'En ms
        Dim strCommand As String

        If PulseBeginMS > 255 Then PulseBeginMS = 255
        strCommand = Chr(&H1B) & "p" & vbNullChar & Chr(PulseBeginMS) & vbNullChar

        Return RawPrinterHelper.SendStringToPrinter(PrinterName, strCommand)
    End Function
End Class
