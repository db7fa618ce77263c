' Example of GUI's report runner and mail: fills a GReportDoc as 005's frmConfig does (title,
' parameter, formulas, report file, a subreport and the main report each on its DSN), adds a
' selection formula with an ODBC date and a sort field, runs it to a PDF file and to the window,
' then mails the file through SendToEMail. The report engine is the stand-in of
' stubs/CrystalDecisions, which writes what it was asked; the mail server is the local SMTP server
' of .ci/services (SMTP_SERVER, default localhost; SMTP_PORT, default 2525; MAIL_FOLDER, default
' /tmp/enterprise-mail, where it saves each message in new/).
Module Program
    Sub Main()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "gui-example")
        Directory.CreateDirectory(folder)
        ' The report file: any file of that name will do; this one tells the stand-in the report's tables.
        Dim report As String = Path.Combine(folder, "TransConfig.rpt")
        File.WriteAllLines(report, {"table CashDeskTrans: Code, Label, NetworkPath, LastSending", "sort CashDeskTrans.Code",
                                    "subreport CASHDESK", "table CashDesk: Code, Label"})
        ' Two Access DSNs, as the programs' data sources: the transmission data and the company data.
        GBasic.GDsn.MakeDsnAccess("GUIExampleGT", Path.Combine(folder, "GTransmission.mdb")).Save(False)
        GBasic.GDsn.MakeDsnAccess("GUIExampleGD", Path.Combine(folder, "GData.mdb")).Save(False)

        Dim pdf As String = Path.Combine(folder, "TransConfig.pdf")
        Using doc As New GReportDoc
            FillReport(doc, report)
            doc.Destination = GReportViewer.DestinationEnum.CRPEDestinationFile
            doc.PDFName = pdf
            doc.Action = 1
            Console.WriteLine("The report stand-in received (" & pdf & "):")
            Console.Write(File.ReadAllText(pdf))

            ' The window destination: the window closes by itself after WINDOW_SECONDS (default 5).
            FillReport(doc, report)
            doc.Destination = GReportViewer.DestinationEnum.CRPEDestinationWindow
            Dim seconds As Integer = CInt(If(Environment.GetEnvironmentVariable("WINDOW_SECONDS"), "5"))
            Dim timer As New Windows.Forms.Timer With {.Interval = seconds * 1000}
            AddHandler timer.Tick, Sub()
                                       timer.Stop()
                                       Windows.Forms.Application.OpenForms(0).Close()
                                   End Sub
            timer.Start()
            doc.Action = 1
            Console.WriteLine("The report window was shown and closed.")
        End Using

        Dim mail As New MSMailParam With {
            .MSMail_Server = If(Environment.GetEnvironmentVariable("SMTP_SERVER"), "localhost"),
            .MSMail_Port = CInt(If(Environment.GetEnvironmentVariable("SMTP_PORT"), "2525")),
            .MSMail_From = "transmission@ski.example", .MSMail_ToList = "accounting@ski.example", .MSMail_ccList = "desk@ski.example",
            .MSMail_Subject = "Transmission configuration", .MSMail_Message = "The configuration report is attached.",
            .MSMail_AttachmentName = pdf}
        Dim mailFolder As String = Path.Combine(If(Environment.GetEnvironmentVariable("MAIL_FOLDER"), "/tmp/enterprise-mail"), "new")
        Dim before As New HashSet(Of String)(If(Directory.Exists(mailFolder), Directory.GetFiles(mailFolder), New String() {}))
        If GGUI.SendToEMail(mail) Then
            Threading.Thread.Sleep(500)
            Console.WriteLine("Mail sent to " & mail.MSMail_Server & ":" & mail.MSMail_Port & "; the server saved:")
            If Directory.Exists(mailFolder) Then
                For Each file As String In Directory.GetFiles(mailFolder)
                    If Not before.Contains(file) Then Console.WriteLine("  " & file)
                Next
            End If
        Else
            Console.WriteLine("Mail not sent: " & GBasic.GBGlobal.GB.Error.message.Message)
        End If

        GBasic.GDsn.GetDSN("GUIExampleGT").Delete()
        GBasic.GDsn.GetDSN("GUIExampleGD").Delete()
    End Sub

    ''' <summary>The settings of 005 frmConfig.EditReport, then a selection formula and a sort field.</summary>
    Private Sub FillReport(ByVal doc As GReportDoc, ByVal report As String)
        doc.Reset()
        doc.ReportTitle = "Transmission configuration - Cash desk 1 (CD01)"
        doc.WindowTitle = doc.ReportTitle
        doc.ParameterFields(0) = "PCompanyCode;SKI;TRUE"
        doc.Formulas(0) = "FRHNow='Printed on " & New Date(2026, 12, 15, 9, 30, 0).ToString("dd/MM/yyyy HH:mm") & "'"
        doc.Formulas(1) = "FRHEditComp='Ski area (SKI)'"
        doc.ReportFileName = report
        doc.WindowState = Windows.Forms.FormWindowState.Normal
        doc.SubreportToChange = "CASHDESK"
        doc.Connect = "DSN=GUIExampleGD;UID=admin;PWD=;"
        doc.SubreportToChange = ""
        doc.Connect = "DSN=GUIExampleGT;UID=admin;PWD=;"
        doc.SelectionFormula = "{CashDeskTrans.LastSending} >= {d '2026-12-01'}"
        doc.SortFields(0) = "+{CashDeskTrans.Label}"
    End Sub
End Module
