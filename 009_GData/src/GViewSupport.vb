' Pairs each configured support with the reader and printer source set up for it, and keeps all
' pairs in a shared cache built on first use. The cache comes from GDevice.GDSupportView.GetAll:
' each support is resolved through GDataProxy, and entries whose support is not found are dropped.
' The shared lookups all read through AllViewSupports, so they see new data only after ResetCache
' clears the cache.
Imports GDevice


Public Class GViewSupport
    ''' <summary>
    ''' Initializes a new instance of the <see cref="GViewSupport"/> class.
    ''' </summary>
    ''' <param name="support">The support associated to the printer</param>
    ''' <param name="printer">The printer.</param>
    ''' <param name="printerSource">The printer source.</param>
    Public Sub New(ByVal support As GSupport, ByVal printer As GDevice.GReader, ByVal printerSource As _
            GDevice.PrinterSource)
        _Support = support
        _Reader = printer
        _ReaderSource = printerSource
    End Sub

    Public ReadOnly Property Support() As GSupport
        Get
            Return Me._Support
        End Get
    End Property

    Public ReadOnly Property Reader() As GDevice.GReader
        Get
            Return _Reader
        End Get
    End Property

    Public ReadOnly Property ReaderSource() As GDevice.PrinterSource
        Get
            Return _ReaderSource
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return Me._Support.Label.Value
    End Function

    Private _Reader As GDevice.GReader
    Private _ReaderSource As GDevice.PrinterSource
    Private _Support As GSupport

    ''' <summary>
    ''' Nothing means the cache is not loaded yet; AllViewSupports fills it and ResetCache sets it
    ''' back to Nothing.
    ''' </summary>
    Private Shared _viewSupports As List(Of GViewSupport)
    Friend Shared Sub ResetCache()
        _viewSupports = Nothing
    End Sub
    Private Shared Function LoadViewSupports() As List(Of GViewSupport)
        Dim views As New List(Of GViewSupport)
        Dim support As GSupport
        For Each v As GDevice.GDSupportView In GDevice.GDSupportView.GetAll()
            support = GDataProxy.GetSupport(New GBasic.GCodeAndCompany(v.SupportCode, v.CompanyCode))
            ' A view whose support cannot be resolved is skipped, so the cache can hold fewer
            ' pairs than GetAll returns.
            If Not support Is Nothing Then
                views.Add(New GViewSupport(support, v.Reader, v.ReaderSource))
            End If
        Next
        Return views
    End Function

    ''' <summary>
    ''' All couples (Support, Printer) configured in the system.
    ''' </summary>
    Public Shared ReadOnly Property AllViewSupports() As GViewSupport()
        Get
            If _viewSupports Is Nothing Then
                _viewSupports = LoadViewSupports()
            End If

            ' Returns a new array on every call, so callers cannot change the cached list through
            ' it.
            Return _viewSupports.ToArray()
        End Get
    End Property

    ''' <summary>
    ''' Return a list of (Support, Printer) couples which supports permission printing
    ''' </summary>
    ''' <value>List of couples</value>
    Public Shared ReadOnly Property ViewPermissionSupports() As GViewSupport()
        Get
            Dim views As New List(Of GViewSupport)

            For Each s As GViewSupport In AllViewSupports
                ' Keeps only the pairs whose reader reports that it can read permissions.
                If s.Reader.CanReadPermission Then
                    views.Add(s)
                End If
            Next

            Return views.ToArray()
        End Get
    End Property

    Public Shared Function GetViewSupport(ByVal support As GBasic.GCodeAndCompany) As GViewSupport
        For Each s As GViewSupport In AllViewSupports
            ' Both the support code and its company must match; the first match is returned, or
            ' Nothing when none matches.
            If s.Support.Code.Value = support.Code And s.Support.CompanyCode.Value = support.CompanyCode Then
                Return s
            End If
        Next

        Return Nothing
    End Function


    Public Shared Function FindAllSupportsForReader(ByVal reader As GDevice.GReader) As GViewSupport()
        Dim views As New List(Of GViewSupport)
        For Each v As GViewSupport In AllViewSupports
            ' Matching uses GReader.Equals, so when a reader appears in several pairs, all of them
            ' are returned.
            If v.Reader.Equals(reader) Then
                views.Add(v)
            End If
        Next
        Return views.ToArray()
    End Function

End Class
