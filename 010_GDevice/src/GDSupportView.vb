''' <summary>
''' Keeps one shared registry of view supports, each tying a company code and a support code to a
''' reader and a source, built the same way as the print supports but for readers. LoadViewSupports
''' appends entries read from the ViewCompany1..N sections, and AddNew appends a single instance.
''' SaveAll replaces the list with a copy of an array, and Reset empties it. GetAll returns a
''' snapshot array, while Find searches the live list by both codes.
''' </summary>
Public Class GDSupportView
    Private Shared _viewSupports As New List(Of GDSupportView)

    Private _CompanyCode As String
    Private _SupportCode As String
    Private _Reader As GReader
    Private _ReaderSource As PrinterSource
    Public NumberOfViewCompany As Short

    Public ReadOnly Property CompanyCode() As String
        Get
            Return _CompanyCode
        End Get
    End Property

    Public ReadOnly Property SupportCode() As String
        Get
            Return _SupportCode
        End Get
    End Property

    Public ReadOnly Property Reader() As GReader
        Get
            Return _Reader
        End Get
    End Property

    Public ReadOnly Property ReaderSource() As PrinterSource
        Get
            Return _ReaderSource
        End Get
    End Property

    Public ReadOnly Property ReaderCode() As Short
        Get
            Return Me.Reader.ReaderCode
        End Get
    End Property

    Public ReadOnly Property PaperSource() As GDeclaration.EPaperSource
        Get
            ' Falls back to EPSNone when no source is set.
            If Me.ReaderSource Is Nothing Then Return GDeclaration.EPaperSource.EPSNone
            Return Me.ReaderSource.Value
        End Get
    End Property

    Public Sub New(ByVal companyCode As String, ByVal supportCode As String, ByVal reader As GReader, ByVal readerSource As PrinterSource)
        _CompanyCode = companyCode
        _SupportCode = supportCode
        _Reader = reader
        _ReaderSource = readerSource
    End Sub

    Public Overrides Function ToString() As String
        Return SupportCode
    End Function

    ''' <summary>
    ''' Registers this instance as it is, with no check for an existing entry with the same codes,
    ''' so Find keeps returning whichever entry was added first.
    ''' </summary>
    Public Sub AddNew()
        _viewSupports.Add(Me)
    End Sub

    Public Shared Sub SaveAll(ByVal supports As GDSupportView())
        _viewSupports = New List(Of GDSupportView)(supports)
    End Sub

    Public Shared Function GetAll() As GDSupportView()
        Return _viewSupports.ToArray()
    End Function

    Public Shared Sub Reset()
        _viewSupports = New List(Of GDSupportView)
    End Sub

    ''' <summary>
    ''' Unlike the printer purge, this matches by reference, so a different GReader object carrying
    ''' the same code is kept; the ToArray snapshot lets Remove run during the loop.
    ''' </summary>
    Public Shared Sub PurgeReader(ByVal reader As GReader)
        For Each support As GDSupportView In _viewSupports.ToArray
            If support.Reader Is reader Then _viewSupports.Remove(support)
        Next
    End Sub

    Public Shared Function Find(ByVal CompanyCode As String, ByVal SupportCode As String) As GDSupportView
        For Each support As GDSupportView In _viewSupports
            If support.CompanyCode = CompanyCode And support.SupportCode = SupportCode Then Return support
        Next
        Return Nothing
    End Function

    Friend Shared Sub LoadViewSupports(ByVal config As GBasic.GConfig)
        Dim Ret As Boolean
        Dim NumberOfSupports As Short
        Dim Indice As Integer
        Dim NbCompany As Integer
        Dim strCompanyCode As String
        Dim strSupportCode As String
        Dim nReader As Integer
        Dim Support() As String = Nothing
        Dim Value() As String = Nothing
        Dim nPaperSource As GDeclaration.EPaperSource
        Dim localReader As GReader
        Dim nReaderSource As PrinterSource
        Dim nLenght As Integer
        Dim newSupport As GDSupportView

        ' The section count comes from the same NumberOfCompany key that drives the print and
        ' cancel companies; an unreadable view section sets no flag here.
        Ret = config.ReadInteger("Device", "NumberOfCompany", 0S, NbCompany)
        For Indice = 1 To NbCompany
            strCompanyCode = "ViewCompany" & Indice
            Ret = config.ReadSection(strCompanyCode, NumberOfSupports, Support, Value)
            If Ret Then
                ' Entry 0 holds the company code, and each later value is read as
                ' reader,paperSource; for example, "2,1" yields reader 2 and source 1.
                For j = 1 To NumberOfSupports - 1
                    strCompanyCode = Value(0)
                    strSupportCode = Support(j)
                    nLenght = InStr(1, Value(j), ",")
                    nReader = Mid$(Value(j), 1, nLenght - 1)
                    nPaperSource = Mid$(Value(j), nLenght + 1)
                    localReader = GReader.GetReader(nReader)
                    nReaderSource = PrinterSource.GetKnownPrinterSource(nPaperSource)
                    ' Entries whose reader or source cannot be resolved are skipped.
                    If localReader IsNot Nothing AndAlso nReaderSource IsNot Nothing Then
                        newSupport = New GDSupportView(strCompanyCode, strSupportCode, localReader, nReaderSource)
                        _viewSupports.Add(newSupport)
                    End If
                Next j
            End If
        Next
    End Sub
End Class
