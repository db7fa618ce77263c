' Pairs a ticket support record with the printer and printer source configured for it, and keeps
' two lazily filled shared caches: one of print supports and one of cancel supports. Each cache is
' built by LoadSupports from the device support entries of its type. It drops entries whose
' support record is unknown or whose printer source rejects the support's media kind, and attaches
' a device paper when the printer lists papers. GetSupports and the FindValidPrintSupport
' overloads read these caches, and a failed lookup records a critical error and returns Nothing.
' UpdateCancelSupports rebuilds both device lists from the tables that reference supports, saves
' them, and calls ResetCache so the next read reloads.
Imports GBasic.GDeclaration
Imports GBasic.GGlobalError
Imports GBasic.GGlobal
Imports GDevice

Public Class GPrintSupport


    ' External messages
    Private Shared Function FindMsg(ByVal num As ELabel) As String
        FindMsg = MMessage.FindMessage(MessageDomin.EMDGPrintSupport, num)
    End Function

    ' Reference Data
    Private _Support As GSupport
    Private _Printer As GDevice.GPrinter
    Private _PrinterSource As GDevice.PrinterSource


    Public Sub New(ByVal support As GSupport,
                   ByVal printer As GDevice.GPrinter,
                   ByVal printerSource As GDevice.PrinterSource)
        _Support = support
        _Printer = printer
        _PrinterSource = printerSource
    End Sub


    Public ReadOnly Property Support() As GSupport
        Get
            Return _Support
        End Get
    End Property

    Public ReadOnly Property Printer() As GDevice.GPrinter
        Get
            Return _Printer
        End Get
    End Property

    Public ReadOnly Property PrinterSource() As GDevice.PrinterSource
        Get
            Return _PrinterSource
        End Get
    End Property

    ''' <summary>
    ''' Device paper matched for this support by LoadSupports; it keeps its initial value when the
    ''' printer has no papers.
    ''' </summary>
    Private _DevPaper As GDevPaper
    Public Property DevPaper As GDevPaper
        Get
            Return _DevPaper
        End Get
        Set(value As GDevPaper)
            _DevPaper = value
        End Set
    End Property


    ''' <summary>
    ''' Depends only on the support, so the same support bound to two printers displays identically
    ''' in lists.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return _Support.Label.Value
    End Function


    ''' <summary>
    ''' UpdateCancelSupports calls this after saving; any other code that rewrites device supports
    ''' must call it too, or the cached arrays keep showing the old entries.
    ''' </summary>
    Public Shared Sub ResetCache()
        ' Simply reset the cache to force a reload of supports.
        _printSupports = Nothing
        _cancelSupports = Nothing
    End Sub


    ''' <summary>
    ''' Builds one GPrintSupport per usable device entry of the given type, in the order
    ''' GDSupport.GetAll returns them; unusable entries are skipped silently, so the result can be
    ''' shorter than the device list or empty.
    ''' </summary>
    Private Shared Function LoadSupports(ByVal type As GDevice.GDeclaration.SupportTypeEnum) As List(Of GPrintSupport)
        Dim ret As New List(Of GPrintSupport)

        For Each deviceSupport As GDSupport In GDSupport.GetAll(type)

            ' The device entry carries only codes, so the full support record is fetched here; an
            ' entry whose record cannot be found is dropped without an error.
            Dim support = GDataProxy.GetSupport(
               New GBasic.GCodeAndCompany(deviceSupport.SupportCode, deviceSupport.CompanyCode))
            If support Is Nothing Then
                Continue For
            End If

            If Not deviceSupport.PrinterSource.IsMediaKindCompatible(support.MediaKind) Then
                ' The printer source is not compatible with the kind of
                ' paper for the ticket support.
                Continue For
            End If

            Dim printSupport = New GPrintSupport(support, deviceSupport.Printer, deviceSupport.PrinterSource)

            ' The paper lookup key is the support's company code followed directly by the printer
            ' source value, with no separator; the lookup is skipped when the printer's paper list
            ' is null or empty.
            If Not deviceSupport.Printer.Papers Is Nothing AndAlso deviceSupport.Printer.Papers.Count > 0 Then
                UpgradeSupport.GDeviceGDevGlobal_definst.GDev.FindPapers(support.CompanyCode.Value & deviceSupport.PrinterSource.Value, deviceSupport.Printer.Papers, printSupport.DevPaper)
            End If

            ret.Add(printSupport)
        Next

        Return ret
    End Function

    ' Cache of all print support objects.
    Private Shared _printSupports As List(Of GPrintSupport)
    ''' <summary>
    ''' Nothing means not loaded yet; an empty list counts as loaded and is not reloaded until
    ''' ResetCache.
    ''' </summary>
    Private Shared _cancelSupports As List(Of GPrintSupport)
    ''' <summary>
    ''' Loads on first access and returns a new array each time, so callers can reorder or clear the
    ''' result without touching the cache.
    ''' </summary>
    Private Shared ReadOnly Property PrintSupports() As GPrintSupport()
        Get
            If _printSupports Is Nothing Then
                _printSupports = LoadSupports(GDevice.GDeclaration.SupportTypeEnum.EPrintSupport)
            End If
            Return _printSupports.ToArray()
        End Get
    End Property

    Private Shared ReadOnly Property CancelSupports() As GPrintSupport()
        Get
            If _cancelSupports Is Nothing Then
                _cancelSupports = LoadSupports(GDevice.GDeclaration.SupportTypeEnum.ECancelSupport)
            End If
            Return _cancelSupports.ToArray()
        End Get
    End Property


    ''' <summary>
    ''' Any type other than EPrintSupport and ECancelSupport yields Nothing rather than an empty
    ''' array.
    ''' </summary>
    Public Shared Function GetSupports(ByVal type As GDevice.GDeclaration.SupportTypeEnum) As GPrintSupport()
        Select Case type
            Case GDevice.GDeclaration.SupportTypeEnum.EPrintSupport
                Return PrintSupports
            Case GDevice.GDeclaration.SupportTypeEnum.ECancelSupport
                Return CancelSupports
        End Select
        Return Nothing
    End Function


    ''' <summary>
    ''' Resolves the code pair to a support record first; an unknown pair logs a critical error with
    ''' the pair as context and returns Nothing without searching the cache.
    ''' </summary>
    Public Shared Function FindValidPrintSupport(ByVal supportcc As GBasic.GCodeAndCompany, ByVal type As GDevice.GDeclaration.SupportTypeEnum) As GPrintSupport
        Dim support As GSupport = GDataProxy.GetSupport(supportcc)

        If support Is Nothing Then
            GGlobal.GDI.Error.InitWithString(BuildErrorMessageSupport(type), GBasic.GDeclaration.EErrorLevel.Critical, "GPrintSupport", System.Reflection.MethodBase.GetCurrentMethod.Name, supportcc.ToString, "", 0, "")
            Return Nothing
        Else
            Return FindValidPrintSupport(support, type)
        End If
    End Function
    ''' <summary>
    ''' Parameters come as company then code, while GCodeAndCompany takes code then company, hence
    ''' the swapped order in the call.
    ''' </summary>
    Public Shared Function FindValidPrintSupport(ByVal companyCode As String, ByVal code As String, ByVal type As GDevice.GDeclaration.SupportTypeEnum) As GPrintSupport
        Return FindValidPrintSupport(New GBasic.GCodeAndCompany(code, companyCode), type)
    End Function
    ''' <summary>
    ''' Matches on company code and code values and returns the first cached entry; when the support
    ''' exists but no entry of this type was loaded for it, a critical error naming its label and
    ''' code is logged.
    ''' </summary>
    Public Shared Function FindValidPrintSupport(ByVal support As GSupport, ByVal type As GDevice.GDeclaration.SupportTypeEnum) As GPrintSupport
        For Each PrintSupport As GPrintSupport In GetSupports(type)
            If PrintSupport.Support.CompanyCode.Value = support.CompanyCode.Value _
               AndAlso PrintSupport.Support.Code.Value = support.Code.Value Then
                Return PrintSupport
            End If
        Next
        GGlobal.GDI.Error.InitWithString(BuildErrorMessageSupport(type), GBasic.GDeclaration.EErrorLevel.Critical, "GPrintSupport", System.Reflection.MethodBase.GetCurrentMethod.Name, support.Label.Value & " (" & support.Code.Value & ")", "", 0, "")
        Return Nothing
    End Function


    ''' <summary>
    ''' Any type other than EPrintSupport gets the cancel-support text; the message is that text, a
    ''' space, then the device adapter hint.
    ''' </summary>
    Private Shared Function BuildErrorMessageSupport(supporttype As GDevice.GDeclaration.SupportTypeEnum) As String
        Dim label As ELabel
        If supporttype = GDevice.GDeclaration.SupportTypeEnum.EPrintSupport Then
            label = ELabel.errInvalidPrintSupport
        Else
            label = ELabel.errInvalidCancelSupport
        End If
        Return FindMsg(label) & " " & FindMsg(ELabel.errCheckDeviceAdapter)
    End Function


    ''' <summary>
    ''' Keeps cache order; matching uses GPrinter.Equals, so what counts as the same printer is
    ''' decided by that type.
    ''' </summary>
    Public Shared Function FindAllSupportsForPrinter(ByVal printer As GDevice.GPrinter, ByVal type As GDevice.GDeclaration.SupportTypeEnum) As GPrintSupport()
        Dim ret As New List(Of GPrintSupport)

        For Each support As GPrintSupport In GetSupports(type)
            If support.Printer.Equals(printer) Then
                ret.Add(support)
            End If
        Next

        Return ret.ToArray
    End Function


    ' Cleanup of the cancel supports.
    Public Shared Sub UpdateCancelSupports()
        ' Splits the registered print supports into the two device lists according to how the
        ' ticket tables use them, then persists both and clears the caches so later reads reflect
        ' the new split.
        Dim sql As String
        ' Collects every support code pair used for printing: ParamTicket's print support columns
        ' plus price-group entries whose TicketSupportType is the print type.
        sql = "SELECT DISTINCT Support_CompanyCode AS CompanyCode, Support_Code AS Code FROM ParamTicket WHERE Support_Code IS NOT NULL " & _
            "UNION " & _
            "SELECT DISTINCT Support_CompanyCode, Support_Code FROM PriceGroupTicketSupport WHERE Support_Code IS NOT NULL AND TicketSupportType=" & GDevice.GDeclaration.SupportTypeEnum.EPrintSupport
        Dim oPrintUsed As Dictionary(Of GBasic.GCodeAndCompany, GBasic.GCodeAndCompany) = MakeListSupportsInUse(sql)

        ' The same for cancellation: ParamTicket's cancel support columns plus price-group entries
        ' filtered on the type value shown.
        sql = "SELECT DISTINCT CSupport_CompanyCode AS CompanyCode, CSupport_Code AS Code FROM ParamTicket WHERE CSupport_Code IS NOT NULL " & _
            "UNION " & _
            "SELECT DISTINCT Support_CompanyCode, Support_Code FROM PriceGroupTicketSupport WHERE Support_Code IS NOT NULL AND TicketSupportType=" & 2
        Dim oCancelUsed As Dictionary(Of GBasic.GCodeAndCompany, GBasic.GCodeAndCompany) = MakeListSupportsInUse(sql)
        ' Both new lists come from the current print support list only; oCancelList starts empty
        ' and gains entries solely in the loop below.
        Dim oPrintList As New List(Of GDevice.GDSupport)(GDevice.GDSupport.GetAll(GDevice.GDeclaration.SupportTypeEnum.EPrintSupport))
        Dim oCancelList As New List(Of GDevice.GDSupport)

        ' Compute both lists.
        For Each supp As GDevice.GDSupport In oPrintList.ToArray()
            ' Looping over a copy lets entries be removed from oPrintList inside it. Example: a
            ' support referenced only by CSupport_Code ends up only in the cancel list, and one
            ' referenced by both Support_Code and CSupport_Code goes to both lists. One never used
            ' for cancellation stays only in the print list.
            Dim key As New GBasic.GCodeAndCompany(supp.SupportCode, supp.CompanyCode)
            If oCancelUsed.ContainsKey(key) Then
                ' Move the cancel support to the new list.
                oCancelList.Add(supp)
                ' A support also in use for printing must stay in the print list, otherwise
                ' printing with it would stop finding a print entry.
                If Not oPrintUsed.ContainsKey(key) Then
                    ' Remove cancel support from print list only if not in use for printing.
                    oPrintList.Remove(supp)
                End If
            End If
        Next
        ' Both lists are saved before the file write and ResetCache below; that order makes the
        ' file and the reloaded caches hold the new split.
        GDevice.GDSupport.SaveAll(oPrintList.ToArray(), GDevice.GDeclaration.SupportTypeEnum.EPrintSupport)
        GDevice.GDSupport.SaveAll(oCancelList.ToArray(), GDevice.GDeclaration.SupportTypeEnum.ECancelSupport)

        ' Force a write in file of the supports.
        UpgradeSupport.GDeviceGDevGlobal_definst.GDev.Save()

        ' Clear static references.
        ResetCache()
    End Sub
    ''' <summary>
    ''' Runs the query and returns its CompanyCode/Code pairs, trimmed and keyed by themselves for
    ''' ContainsKey checks; a failed query yields an empty dictionary. Add rejects a key already
    ''' present, so each pair must appear once in the result.
    ''' </summary>
    Private Shared Function MakeListSupportsInUse(ByVal query As String) As Dictionary(Of GBasic.GCodeAndCompany, GBasic.GCodeAndCompany)

        Dim SupportsUsed As New Dictionary(Of GBasic.GCodeAndCompany, GBasic.GCodeAndCompany)
        Dim rs As System.Data.IDataReader = Nothing
        If GGlobal.MDB.ExecuteQueryWithResultNoNbr(query, rs) Then

            While (rs.Read())
                Dim DBCode As String = Trim(CStr(rs("Code")))
                Dim DBCompanyCode As String = Trim(CStr(rs("CompanyCode")))
                Dim cc As New GBasic.GCodeAndCompany(DBCode, DBCompanyCode)
                SupportsUsed.Add(cc, cc)
            End While
            rs.Close()
            rs.Dispose()
        End If

        Return SupportsUsed
    End Function


    ''' <summary>
    ''' Values are passed to FindMsg as message numbers within this class's domain.
    ''' </summary>
    Private Enum ELabel
        errCheckDeviceAdapter
        errInvalidPrintSupport
        errInvalidCancelSupport
    End Enum

End Class
