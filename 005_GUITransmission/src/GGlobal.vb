' Holds the application-wide objects and entry point of the transmission program. Main keeps a
' second instance from starting, parses the command line into batch flags and settings,
' initialises the UI, and then either connects in batch mode or shows the connect dialog and main
' window. The command-line helpers fill the private batch fields that later batch steps read.
' Other helpers handle cash-state file names, the CurRows table keyed by number, script lines with
' comments and <<...>> macros, date period checks and export codes taken from file names.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Torvozo.Internationalization
Imports GBasic
Imports GData
Imports GSale
Imports GTransmission

Partial Module GGlobal
    Public GTrans As New GTransGlobal
    Public MSendAD As New GMSendAD
    Public MSendPA As New GMSendPartAccount
    Public MSendPI As New GMSendPartInvoice
    Public MRecvPA As New GMRecvPartAccount
    Public MRecvPI As New GMRecvPartInvoice
    Public UI As GGUITransmission
    Public MMessage As New GMMessage
    Public Config As New GBasic.GConfig
    ''' <summary>
    ''' Keys are the trimmed text of a Short, so key 3 is stored as "3", not " 3".
    ''' </summary>
    Public CurRows As Collection
    Public MHelp As New GMHelp

    ' Batch mode
    Public bBatchMode As Boolean
    Public bBatchAlwaysDisplayResult As Boolean
    Public bBatchAlwaysDisplayError As Boolean
    Public bRecoverDataBases As Boolean

    ''' <summary>
    ''' Set from the COMPANY, BATCH and FILE command-line keywords.
    ''' </summary>
    Private strBatchCompany As String
    Private strBatchPlanningFile As String
    Private strBatchParamFile As String
    ''' <summary>
    ''' Mode, direction, model and cash state are filled only by a successful AUTO parameter.
    ''' </summary>
    Private BatchTransMode As GTransmission.GDeclaration.ETransMode
    Private BatchTransDir As GTransmission.GDeclaration.ETransDir
    Private BatchTransModel As String
    Private BatchTransCashState As String
    Public BatchCheckOnly As Boolean

    ' Sender Company Code
    Public gs_senderCompanycode As String
    Public SelectedExportComment As String

    Public MDIMainWindow As frmTransmission
    Public bConnectAdmin As Boolean

    Sub Main()
        GBasicCS.HandleException.ActivateExceptionHandler()
        'setting the theme colors.
        System.Windows.Forms.Application.EnableVisualStyles()
        System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(False)

        Try
            ' The array holds every process with this name, the current one included; two
            ' processes give an upper bound of 1, so a second instance exits at once.
            If UBound(Diagnostics.Process.GetProcessesByName(Diagnostics.Process.GetCurrentProcess.ProcessName)) > 0 Then Exit Sub

            ' Parsing must come before UI.Init so that batch mode can switch off error message
            ' boxes first.
            Call ProcessCommandLine()

            If bBatchMode Then
                GBasicGBGlobal_definst.GB.SetNoMsgBoxForError()
            End If

            UI = New GGUITransmission
            ' On a failed init, only batch mode shows and logs the error before the program ends.
            If Not UI.Init() Then
                If bBatchMode Then
                    UI.DisplayErrorAndLog()
                End If

                Exit Sub
            End If


            ' With at least one company, a connection is needed: batch mode connects without a
            ' dialog, and the interactive path opens the main window only if the connect dialog
            ' returns OK.
            If GDataGDGlobal_definst.GD.NumberOfCompany <> 0 Then
                If bBatchMode Then
                    Call ConnectBatch()
                Else
                    Dim frm As New frmConnect

                    If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        MDIMainWindow = New frmTransmission()
                        Application.Run(MDIMainWindow)
                    End If
                End If
            Else
                MDIMainWindow = New frmTransmission()
                Application.Run(MDIMainWindow)
            End If
        Finally
            ' Runs on every way out of Main, including the early exit for a second instance.
            ResourceFileManager.MyInstance.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Reads space-separated tokens of the form KEY, KEY:value or KEY:"value with spaces",
    ''' case-insensitive in the keyword. For "BATCH:plan.txt COMPANY:01", the space is at 15 and the
    ''' colon at 6, so the keyword is BATCH, the value is the 8 characters "plan.txt", and
    ''' "COMPANY:01" is parsed next.
    ''' </summary>
    Private Sub ProcessCommandLine()
        Dim strCommand As String
        Dim nSpace As Integer
        Dim nDoubleQ As Integer
        Dim nSemiColon As Integer
        Dim strKeyword As String
        Dim strValue As String
        Dim nLenValue As Integer

        strCommand = Trim(Command())
        Do
            strCommand = Trim(strCommand)
            If strCommand = "" Then Exit Sub

            nSpace = InStr(strCommand, " ")
            nSemiColon = InStr(strCommand, ":")

            ' Extract keyword and parameter value
            If nSpace = 0 Then nSpace = Len(strCommand) + 1

            ' A colon that is missing or comes after the first space means the token is a bare
            ' keyword with an empty value.
            If nSemiColon > nSpace Or nSemiColon = 0 Then
                strKeyword = Left(strCommand, nSpace - 1)
                strValue = ""
                strCommand = Mid(strCommand, nSpace + 1)
            Else
                strKeyword = Left(strCommand, nSemiColon - 1)
                ' For FILE:"a b.txt" the colon is at 5 and the closing quote at 14; the value
                ' start moves to 6 and its end to 14, giving 14-6-1 = 7 characters, "a b.txt", and
                ' the scan resumes after the quote.
                If Mid(strCommand, nSemiColon + 1, 1) = """" Then
                    nDoubleQ = InStr(nSemiColon + 2, strCommand, """")
                    If nDoubleQ = 0 Then nDoubleQ = Len(strCommand) + 1
                    nSemiColon = nSemiColon + 1
                    nSpace = nDoubleQ
                End If

                nLenValue = nSpace - nSemiColon - 1

                If nLenValue > 0 Then
                    strValue = Mid(strCommand, nSemiColon + 1, nLenValue)
                Else
                    strValue = ""
                End If
                strCommand = Mid(strCommand, nSpace + 1)
            End If

            ' Treat the keyword
            Select Case UCase(strKeyword)
                Case "SHOWERROR"
                    bBatchAlwaysDisplayError = True

                Case "AUTO"
                    If Not ProcessCommandLineAuto(strValue) Then
                        MsgBox("Invalid parameter in command line <" & strValue & ">" & vbCrLf & VB.Command())
                    Else
                        bBatchMode = True
                    End If

                Case "RECOVER"
                    bRecoverDataBases = True

                Case "COMPANY"
                    strBatchCompany = strValue

                Case "BATCH"
                    bBatchMode = True
                    strBatchPlanningFile = strValue

                Case "FILE"
                    bBatchMode = True
                    bBatchAlwaysDisplayError = True
                    bBatchAlwaysDisplayResult = True
                    strBatchParamFile = strValue

                ' Unknown keywords are reported but do not stop parsing of the remaining tokens.
                Case Else
                    MsgBox("Invalid keyword in command line <" & strKeyword & ">" & vbCrLf & Command())
            End Select
        Loop
    End Sub

    ''' <summary>
    ''' Returns the text before the first comma and removes it and the comma from the caller's
    ''' string; with no comma, the whole rest is returned and the string is emptied.
    ''' </summary>
    Private Function ExtractKeyword(ByRef strCommand As String) As String
        Dim nComma As Integer

        nComma = InStr(strCommand, ",")

        If nComma > 0 Then
            ExtractKeyword = Left(strCommand, nComma - 1)
            strCommand = Mid(strCommand, nComma + 1)
        Else
            ExtractKeyword = strCommand
            strCommand = ""
        End If
    End Function

    ''' <summary>
    ''' Parses "model,direction,mode,cashstate", for example "ART,SEND,DISK,x", into the batch
    ''' fields. Returns False, the default value, when the model is empty or the direction or mode
    ''' is not recognised.
    ''' </summary>
    Private Function ProcessCommandLineAuto(ByVal strParam As String) As Boolean
        Dim strDir As String

        BatchTransModel = UCase(ExtractKeyword(strParam))
        If BatchTransModel = "" Then Exit Function

        strDir = UCase(ExtractKeyword(strParam))
        Select Case strDir
            Case "SEND"
                BatchTransDir = GTransmission.GDeclaration.ETransDir.ETransDirSend
            Case "RECV"
                BatchTransDir = GTransmission.GDeclaration.ETransDir.ETransDirReception
            Case "VALID"
                BatchTransDir = GTransmission.GDeclaration.ETransDir.ETDirValidate
            ' CHECK is accepted only for model #GD; it fixes reception over the network in
            ' check-only mode and ignores any further fields.
            Case "CHECK"
                If BatchTransModel = "#GD" Then
                    BatchTransDir = GTransmission.GDeclaration.ETransDir.ETransDirReception
                    BatchTransMode = GTransmission.GDeclaration.ETransMode.ETransModeNetwork
                    BatchCheckOnly = True

                    ProcessCommandLineAuto = True
                    Exit Function
                Else
                    Exit Function
                End If

            Case Else
                Exit Function
        End Select

        strDir = UCase(ExtractKeyword(strParam))
        Select Case UCase(strDir)
            Case "DISK"
                BatchTransMode = GTransmission.GDeclaration.ETransMode.ETransModeDisk
            Case "NETWORK"
                BatchTransMode = GTransmission.GDeclaration.ETransMode.ETransModeNetwork
            Case "LOCAL"
                BatchTransMode = GTransmission.GDeclaration.ETransMode.ETModeLocImport
            Case Else
                Exit Function
        End Select

        ' The cash state is kept in its original case, unlike the other fields.
        BatchTransCashState = ExtractKeyword(strParam)
        ProcessCommandLineAuto = True
    End Function

    ''' <summary>
    ''' True only when the current cash desk has type code 5 and the data layer reports through its
    ''' ByRef flag that at least one inter-central exists; otherwise the default False is returned.
    ''' </summary>
    Public Function IsPartialAccountInvoiceEnabled() As Boolean
        Dim bIsPartial As Boolean

        With UI.CashDesk
            If .TypeCodeIs(5) Then
                GDataGDGlobal_definst.GD.WithAtLeastOneInterCentral(bIsPartial)

                If bIsPartial Then
                    IsPartialAccountInvoiceEnabled = True
                End If
            End If
        End With
    End Function

    ''' <summary>
    ''' Expects a date in the first 8 characters, one separator character, and then a cash file name
    ''' without its extension; ".mdb" is added before the name is split into codes.
    ''' </summary>
    Public Function GetBatchSCashState(ByVal strCashState As String) As Boolean
        Dim strCompanyCode As New GBString
        Dim strCashCode As New GBString
        Dim strReceiptCode As New GBString
        Dim strOtherCode As New GBString
        Dim nCashNbr As Short
        Dim SCashState As New GSCashState
        Dim UpdateDate As GBDate
        Dim bReturn As Boolean

        UpdateDate = New GBDate
        UpdateDate.Value = GBDate.ParseStringRevDB(Left(strCashState, 8))

        GSaleGSLGlobal_definst.GSL.UnCodeFileName(VB.Mid(strCashState, 10) & ".mdb", strCompanyCode, strCashCode, strReceiptCode, strOtherCode, nCashNbr)
        bReturn = GSaleGSLGlobal_definst.GSL.GetSCashState(strCompanyCode, UpdateDate, strCashCode, strReceiptCode, strOtherCode, nCashNbr)
        ' The connection is released right after the lookup, whatever its result.
        GSaleGSLGlobal_definst.GSL.DisconnectSCashState()

        Return bReturn
    End Function

    ''' <summary>
    ''' The key must already exist, because Remove throws for an unknown key; removing and re-adding
    ''' is how the value is replaced.
    ''' </summary>
    Public Sub ChangeCurRows(ByRef Key As Short, ByRef v As String)
        CurRows.Remove((Trim(Str(Key))))
        CurRows.Add(v, (Trim(Str(Key))))
    End Sub

    Public Function GetCurRows(ByRef Key As Short) As String
        ' An unknown key makes the collection throw.
        GetCurRows = CStr(CurRows.Item(Trim(Str(Key))))
    End Function

    ''' <summary>
    ''' A count of zero or less stores an empty string instead of the given value.
    ''' </summary>
    Public Sub SaveCurRows(ByRef Key As Short, ByRef Nbr As Short, ByRef v As String)
        If Nbr > 0 Then
            ChangeCurRows(Key, v)
        Else
            ChangeCurRows(Key, "")
        End If
    End Sub

    ''' <summary>
    ''' Leading spaces are ignored, so "  # note" is also blanked.
    ''' </summary>
    Public Sub TreatComment(ByRef ps_inputLine As String)
        '-------------------------------------------------------------------------------
        ' if the instruction begins with # then clear the string to pass to next
        '-------------------------------------------------------------------------------

        If Mid(Trim(ps_inputLine), 1, 1) = "#" Then
            ps_inputLine = ""
        End If
    End Sub

    ''' <summary>
    ''' Replaces the first &lt;&lt;NAME&gt;&gt; with the quoted sender or receiver company code,
    ''' then calls itself on the new line to handle the next macro. For
    ''' "c=&lt;&lt;SENDERCOMPANYCODE&gt;&gt;" with sender code X, the line becomes "c='X'". Returns
    ''' False at the first unknown name and leaves that macro in place; a "&lt;&lt;" without a
    ''' closing "&gt;&gt;" is left unchanged and returns True.
    ''' </summary>
    Public Function TreatMacros(ByRef ps_inputLine As String) As Boolean
        Dim li_startAttributePos As Short       ' start position of the attribute name
        Dim li_finishAttributePos As Short      ' finish position of the attribute name
        Dim ls_attributeName As String      ' attribute name

        TreatMacros = True

        li_startAttributePos = InStr(1, ps_inputLine, "<<")
        If li_startAttributePos Then

            ' The search starts at "<<", so a ">>" that comes before it is not matched.
            li_finishAttributePos = InStr(li_startAttributePos, ps_inputLine, ">>")
            If li_finishAttributePos Then

                ls_attributeName = Mid(ps_inputLine, li_startAttributePos + 2, li_finishAttributePos - li_startAttributePos - 2)
                Select Case ls_attributeName
                    Case "SENDERCOMPANYCODE"
                        ps_inputLine = Mid(ps_inputLine, 1, li_startAttributePos - 1) & _
                                        "'" & gs_senderCompanycode & "'" & _
                                        Mid(ps_inputLine, li_finishAttributePos + 2)
                        TreatMacros = TreatMacros(ps_inputLine)

                    Case "RECEIVERCOMPANYCODE"
                        ps_inputLine = Mid(ps_inputLine, 1, li_startAttributePos - 1) & _
                                        "'" & UI.Company.Code.Value & "'" & _
                                        Mid(ps_inputLine, li_finishAttributePos + 2)
                        TreatMacros = TreatMacros(ps_inputLine)

                    Case Else
                        TreatMacros = False
                End Select
            End If
        End If

    End Function

    Public Function IsPeriodvalid(ByRef StartDate As String, ByRef EndDate As String, ByRef lblStartDate As Object, ByRef lblEndDate As Object) As Boolean
        Dim nPeriodDeb As GBDate
        Dim nPeriodFin As GBDate

        nPeriodDeb = New GBDate
        nPeriodFin = New GBDate

        IsPeriodvalid = True

        ' Each label is marked according to its own field, and both dates are checked so that both
        ' labels get updated.
        IsPeriodvalid = IsPeriodvalid And GUIGUIGlobal_definst.GU.IsFieldValid(GUIGUIGlobal_definst.GU.IsDateFieldValid(StartDate), lblStartDate)
        IsPeriodvalid = IsPeriodvalid And GUIGUIGlobal_definst.GU.IsFieldValid(GUIGUIGlobal_definst.GU.IsDateFieldValid(EndDate), lblEndDate)

        If IsPeriodvalid = True Then
            nPeriodDeb.Value = CDate(StartDate)
            nPeriodFin.Value = CDate(EndDate)
            ' The period is valid only if the start is on or before the end; both labels then
            ' reflect that result.
            IsPeriodvalid = nPeriodDeb.IsInfOrEgalTo(nPeriodFin)
            GUIGUIGlobal_definst.GU.IsFieldValid(IsPeriodvalid, lblStartDate)
            GUIGUIGlobal_definst.GU.IsFieldValid(IsPeriodvalid, lblEndDate)
        End If
    End Function

    ''' <summary>
    ''' Drops the first 3 and last 4 characters and uppercases the rest: "EXPabc.txt" has length 10,
    ''' so Mid(4, 3) gives "abc", returned as "ABC". Names shorter than 7 characters give a negative
    ''' length, which Mid rejects with an exception.
    ''' </summary>
    Public Function GetExportCodeFromFilename(ByVal strFilename As String) As String
        Return UCase(Mid(strFilename, 4, Len(strFilename) - 3 - 4))
    End Function
End Module
