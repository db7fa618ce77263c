Imports CrystalDecisions.CrystalReports.Engine

''' <summary>
''' Runs a report that GReportDoc filled: in a window, on a printer, to a PDF file, or as a PDF
''' mailed with GGUI.SendToEMail. The window is modal: the document is disposed when Print returns.
''' </summary>
Public Class GReportViewer
    Public Enum DestinationEnum
        CRPEDestinationWindow = 0
        CRPEDestinationPrinter = 1
        CRPEDestinationFile = 2
        CRPEDestinationMail = 3
    End Enum

    Private ReadOnly _doc As ReportDocument
    Public Property WindowTitle As String = ""
    Public Property CopiesToPrinter As Integer = 1
    Public Property WindowState As FormWindowState
    ''' <summary>The PDF file of the file and mail destinations.</summary>
    Public Property FileName As String = ""
    Public Property Parameters As Dictionary(Of Short, String)
    Public Property Mail_Parameter As MSMailParam

    Public Sub New(ByVal Document As ReportDocument)
        _doc = Document
    End Sub

    Public Sub Print(ByVal Destination As DestinationEnum, ByVal PrinterName As String)
        If Parameters IsNot Nothing Then
            For Each parameter As KeyValuePair(Of Short, String) In Parameters
                _doc.SetParameterValue(parameter.Key, parameter.Value)
            Next
        End If
        Select Case Destination
            Case DestinationEnum.CRPEDestinationPrinter
                If Not String.IsNullOrEmpty(PrinterName) Then _doc.PrintOptions.PrinterName = PrinterName
                _doc.PrintToPrinter(CopiesToPrinter, True, 0, 0)
            Case DestinationEnum.CRPEDestinationFile
                _doc.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, FileName)
            Case DestinationEnum.CRPEDestinationMail
                Dim file As String = FileName
                If String.IsNullOrEmpty(file) Then file = IO.Path.Combine(IO.Path.GetTempPath(), _doc.Name & ".pdf")
                _doc.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, file)
                Mail_Parameter.MSMail_AttachmentName = file
                GGUI.SendToEMail(Mail_Parameter)
            Case Else
                Using window As New Form With {.Text = WindowTitle, .WindowState = WindowState, .Size = New Size(800, 600), .StartPosition = FormStartPosition.CenterScreen}
                    window.Controls.Add(New CrystalDecisions.Windows.Forms.CrystalReportViewer With {.Dock = DockStyle.Fill, .ReportSource = _doc})
                    window.ShowDialog()
                End Using
        End Select
    End Sub
End Class

''' <summary>How GReportDoc connects a report or subreport: a DSN (server), its database, login, kind.</summary>
Public Class ReportConnector
    Public Enum EConnectionType
        DSN = 0
        MDB = 1
    End Enum

    Public Property ServerOrDsn As String = ""
    Public Property Database As String = ""
    Public Property UserId As String = ""
    Public Property UserPwd As String = ""
    Public Property Type As EConnectionType

    Public Sub New()
    End Sub

    ''' <summary>Driver and Server are what GReportDoc.Connect reads after the DSN; the DSN alone connects.</summary>
    Public Sub New(ByVal Dsn As String, ByVal Database As String, ByVal Driver As String, ByVal Server As String)
        ServerOrDsn = Dsn
        Me.Database = Database
    End Sub
End Class

''' <summary>What a mail needs: server, port, SSL and login, sender, lists, subject, text, attachment.</summary>
Public Class MSMailParam
    Public Property MSMail_Server As String = ""
    Public Property MSMail_Port As Integer
    Public Property MSMail_SSL As Boolean
    Public Property MSMail_User As String = ""
    Public Property MSMail_Password As String = ""
    Public Property MSMail_From As String = ""
    Public Property MSMail_ToList As String = ""
    Public Property MSMail_ccList As String = ""
    Public Property MSMail_bccList As String = ""
    Public Property MSMail_Subject As String = ""
    Public Property MSMail_Message As String = ""
    Public Property MSMail_AttachmentName As String = ""
    Public Property MSMail_DeliveryNotification As Boolean
End Class

''' <summary>A formula of a report (Report: the main report's key or a subreport's name), by index or by name.</summary>
Public Class Formula
    Public ReadOnly Property Report As String
    Public ReadOnly Property index As Integer = -1
    Public ReadOnly Property name As String = ""
    Public ReadOnly Property value As String

    Public Sub New(ByVal Report As String, ByVal Index As Integer, ByVal Value As String)
        Me.Report = Report
        Me.index = Index
        Me.value = Value
    End Sub

    Public Sub New(ByVal Report As String, ByVal Name As String, ByVal Value As String)
        Me.Report = Report
        Me.name = Name
        Me.value = Value
    End Sub

    ''' <summary>report|name, or report|index for a formula without name.</summary>
    Public Function GetKey() As String
        Return Report & "|" & If(index = -1, name.ToLower(), CStr(index))
    End Function
End Class

''' <summary>A sort asked of a report: table and field, ascending or not.</summary>
Public Class SortField
    Public ReadOnly Property table As String
    Public ReadOnly Property field As String
    Public ReadOnly Property ascend As Boolean

    Public Sub New(ByVal Table As String, ByVal Field As String, ByVal Ascend As Boolean)
        Me.table = Table
        Me.field = Field
        Me.ascend = Ascend
    End Sub
End Class
