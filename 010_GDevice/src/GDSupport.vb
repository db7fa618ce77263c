' Keeps two shared registries of supports, one for printing and one for cancellation, each support
' tying a company code and a support code to a local printer and a paper source. LoadSupports
' fills the registry chosen by the type from configuration sections, appending to whatever is
' already there, so Reset has to come first when a fresh load is wanted. SaveAll replaces a
' registry wholesale and PurgePrinter drops the entries of one printer. GetAll and Find read
' through the type, and GetCompanies merges the company codes of both lists. Because the
' registries are static, every caller shares the same state.
Imports System.Collections.Specialized

Public Class GDSupport
    Private Shared _printSupports As New List(Of GDSupport)
    Private Shared _cancelSupports As New List(Of GDSupport)
    ''' <summary>
    ''' Set to True by LoadSupports when a cancel company section cannot be read; this class never
    ''' sets it back, so resetting it is left to callers through the property.
    ''' </summary>
    Private Shared _cancelSupportsNeedToBeUpdated As Boolean

    Private _CompanyCode As String
    Private _SupportCode As String
    Private _Printer As GPrinter
    Private _PrinterSource As PrinterSource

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

    Public ReadOnly Property Printer() As GPrinter
        Get
            Return _Printer
        End Get
    End Property

    Public ReadOnly Property PrinterSource() As PrinterSource
        Get
            Return _PrinterSource
        End Get
    End Property

    Public ReadOnly Property PrinterCode() As Short
        Get
            Return Me.Printer.LocalPrinterCode
        End Get
    End Property

    Public ReadOnly Property PaperSource() As GDeclaration.EPaperSource
        Get
            ' A support without a paper source reports EPSNone instead of reading through a
            ' missing source.
            If Me.PrinterSource Is Nothing Then Return GDeclaration.EPaperSource.EPSNone
            Return Me.PrinterSource.Value
        End Get
    End Property

    Public Sub New(ByVal companyCode As String, ByVal supportCode As String,
                   ByVal printer As GPrinter, ByVal printerSource As PrinterSource)
        _CompanyCode = companyCode
        _SupportCode = supportCode
        _Printer = printer
        _PrinterSource = printerSource
    End Sub

    Public Overrides Function ToString() As String
        Return SupportCode
    End Function

    ''' <summary>
    ''' Linear scan over a snapshot of the chosen registry; both codes must be equal, and the first
    ''' match wins, so any later duplicate is never returned.
    ''' </summary>
    Public Shared Function Find(ByVal CompanyCode As String,
                                ByVal SupportCode As String,
                                ByVal type As GDeclaration.SupportTypeEnum) As GDSupport

        For Each support As GDSupport In GetAll(type)
            If support.CompanyCode = CompanyCode And support.SupportCode = SupportCode Then Return support
        Next
        Return Nothing
    End Function

    Public Shared Property CancelSupportsNeedToBeUpdated() As Boolean
        Get
            Return _cancelSupportsNeedToBeUpdated
        End Get
        Set(ByVal value As Boolean)
            _cancelSupportsNeedToBeUpdated = value
        End Set
    End Property

    Public Shared Sub Reset()
        _printSupports = New List(Of GDSupport)
        _cancelSupports = New List(Of GDSupport)
    End Sub

    ''' <summary>
    ''' Matches on LocalPrinterCode rather than on the object, so every support whose printer
    ''' carries the same code is removed; looping over a ToArray snapshot lets Remove run without
    ''' breaking the enumeration.
    ''' </summary>
    Public Shared Sub PurgePrinter(ByVal printer As GPrinter)
        Dim printerCode As Integer = printer.LocalPrinterCode
        For Each support As GDSupport In _printSupports.ToArray
            If support.Printer.LocalPrinterCode = printerCode Then
                _printSupports.Remove(support)
            End If
        Next
        For Each support As GDSupport In _cancelSupports.ToArray
            If support.Printer.LocalPrinterCode = printerCode Then
                _cancelSupports.Remove(support)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies the array into a new list, so later changes to the caller's array do not reach the
    ''' registry; any type other than ECancelSupport replaces the print list.
    ''' </summary>
    Public Shared Sub SaveAll(ByVal supports As GDSupport(), ByVal type As GDeclaration.SupportTypeEnum)
        If type = GDeclaration.SupportTypeEnum.ECancelSupport Then
            _cancelSupports = New List(Of GDSupport)(supports)
        Else
            _printSupports = New List(Of GDSupport)(supports)
        End If
    End Sub

    ''' <summary>
    ''' ToArray hands back a fresh array, so callers can change it without touching the registry.
    ''' </summary>
    Public Shared Function GetAll(ByVal type As GDeclaration.SupportTypeEnum) As GDSupport()
        If type = GDeclaration.SupportTypeEnum.ECancelSupport Then
            Return _cancelSupports.ToArray()
        End If
        Return _printSupports.ToArray()
    End Function

    ''' <summary>
    ''' Returns distinct company codes in first-seen order, print supports before cancel supports;
    ''' for example, print A,B and cancel B,C give A,B,C.
    ''' </summary>
    Friend Shared Function GetCompanies() As StringCollection
        Dim companies As New StringCollection
        For Each printSupport As GDSupport In _printSupports
            If Not companies.Contains(printSupport.CompanyCode) Then
                companies.Add(printSupport.CompanyCode)
            End If
        Next
        For Each cancelSupport As GDSupport In _cancelSupports
            If Not companies.Contains(cancelSupport.CompanyCode) Then
                companies.Add(cancelSupport.CompanyCode)
            End If
        Next
        Return companies
    End Function

    Friend Shared Sub LoadSupports(ByVal config As GBasic.GConfig, ByVal type As GDeclaration.SupportTypeEnum)
        Dim Ret As Boolean
        Dim NumberOfSupports As Short
        Dim Indice As Integer
        Dim NbCompany As Integer
        Dim strCompanyCode As String
        Dim strSupportCode As String
        Dim nPrinter As Integer
        Dim Support() As String = Nothing
        Dim Value() As String = Nothing
        Dim nPaperSource As GDeclaration.EPaperSource
        Dim localPrinter As GPrinter
        Dim nPrinterSource As PrinterSource
        Dim nLenght As Integer
        Dim newSupport As GDSupport

        ' A single NumberOfCompany count from [Device] decides how many numbered sections are
        ' read, Company1..N or CancelCompany1..N depending on the type.
        Ret = config.ReadInteger("Device", "NumberOfCompany", 0S, NbCompany)
        For Indice = 1 To NbCompany
            strCompanyCode = IIf(type = GDeclaration.SupportTypeEnum.ECancelSupport, "CancelCompany", "Company") & Indice
            Ret = config.ReadSection(strCompanyCode, NumberOfSupports, Support, Value)
            ' Only an unreadable cancel section raises the update flag; an unreadable print
            ' section is simply skipped.
            If Not Ret And type = GDeclaration.SupportTypeEnum.ECancelSupport Then
                CancelSupportsNeedToBeUpdated = True
            End If
            If Ret Then
                ' Entry 0 carries the company code in its value, so supports start at entry 1, and
                ' each value is expected as printer,paperSource; for example, "3,2" puts the comma
                ' at position 2, giving printer 3 and paper source 2.
                For j = 1 To NumberOfSupports - 1
                    strCompanyCode = Value(0)
                    strSupportCode = Support(j)
                    nLenght = InStr(1, Value(j), ",")
                    nPrinter = Mid$(Value(j), 1, nLenght - 1)
                    nPaperSource = Mid$(Value(j), nLenght + 1)
                    localPrinter = GPrinter.GetPrinter(nPrinter)
                    nPrinterSource = PrinterSource.GetKnownPrinterSource(nPaperSource)
                    ' Entries whose printer code or paper source cannot be resolved are dropped
                    ' rather than stored half-built.
                    If localPrinter IsNot Nothing AndAlso nPrinterSource IsNot Nothing Then
                        newSupport = New GDSupport(strCompanyCode, strSupportCode, localPrinter, nPrinterSource)
                        If type = GDeclaration.SupportTypeEnum.ECancelSupport Then
                            _cancelSupports.Add(newSupport)
                        Else
                            _printSupports.Add(newSupport)
                        End If
                    End If
                Next j
            End If
        Next Indice
    End Sub
End Class
