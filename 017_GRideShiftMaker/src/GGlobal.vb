' Entry point for a batch run that builds shifts. It allows a single running instance, reads
' optional accdate and startdate arguments, initializes the shift maker and checks its
' prerequisites, then calls MakeShifts with the derived dates. Module-level fields hold the shared
' config, log and shift maker, plus one global object per referenced library, created with the
' module. Once the shift maker exists, the Finally block logs an end banner, disposes the log and
' may send a result mail, on success, early exit or exception alike.
Option Explicit On

Imports System.Collections.ObjectModel
Imports Microsoft.VisualBasic.ApplicationServices
Imports GBasicCS
Imports GBasic
Imports GSale
Imports GData
Imports GAccount
Imports GInvoicing
Imports GSafe
Imports GICRide
Imports GSDControl

Imports GUI

Module GGlobal

    Public Config As GBasic.GConfig
    Public Log As GLogFile

    Public RSM As GGRideShiftMaker

    ''' <summary>
    ''' Each referenced library gets one global instance, created with the module and shared by all
    ''' code here.
    ''' </summary>
    Friend MyGBasic As New GBasic.GBGlobal()
    Friend MyGSale As New GSale.GSLGlobal()
    Friend MyGData As New GData.GDGlobal()
    Friend MyGAccount As New GAccount.GAGlobal()
    Friend MyGInvoicing As New GInvoicing.GIGlobal()
    Friend MyGSafe As New GSafe.GSGlobal()
    Friend MyGICRide As New GICRide.GGICRide()
    Friend MyGSDControl As New GSDControl.GSDGlobal()

    <STAThread()>
    Public Sub main()
        HandleException.ActivateExceptionHandler()

        Dim Success As Boolean
        Dim Opt_AccountingDate As String = String.Empty
        Dim Opt_StartDate As String = String.Empty

        Dim AccountingDate As GBDate
        Dim StartDate As GBDate

        Try
            ' The count includes this process, so more than one means another copy is already
            ' running; RSM is still Nothing here, so Finally neither logs nor mails.
            If Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName).Length > 1 Then
                Exit Sub
            End If

            Dim Args As ReadOnlyCollection(Of String)
            Args = My.Application.CommandLineArgs
            If Args.Count > 0 Then
                For i As Integer = 0 To Args.Count - 1
                    Dim lArg As String
                    ' Matching uses a trimmed, lowercased copy, but the original argument is
                    ' stored and parsed later, so "AccDate=-1" is accepted.
                    lArg = Trim(Args(i).ToLower)
                    If lArg.StartsWith("accdate") Then
                        Opt_AccountingDate = Args(i)
                    End If
                    If lArg.StartsWith("startdate") Then
                        Opt_StartDate = Args(i)
                    End If
                Next
            End If

            RSM = New GGRideShiftMaker()

            If Not RSM.Init() Then
                'On quitte
                Exit Sub
            End If

            Log.Log("=============================================", True, True)
            Log.Log(RSM.GetMessage(GGRideShiftMaker.ELabel.EStart), True, True)
            Log.Log("=============================================", True, True)

            'récupère toutes les infos nécessaires dans globals puis check
            Success = RSM.CheckIfAllIsOK()
            'S'il n'y a aucune erreur
            If Not Success Then
                'On quitte
                Exit Sub
            End If

            'Sinon on charge les shifts
            Success = False

            Dim Split() As String
            Dim Qty As Integer
            Dim Newdate As Date

            ' Accounting date is today shifted by the integer after '=', so accdate=-1 gives
            ' yesterday; a non-integer value leaves today.
            AccountingDate = New GBDate(Today)
            If Not String.IsNullOrEmpty(Opt_AccountingDate) Then
                ' IndexOf > 0 requires the '=' to appear after at least one character.
                If Opt_AccountingDate.IndexOf("="c) > 0 Then
                    Opt_AccountingDate = Opt_AccountingDate.Substring(Opt_AccountingDate.IndexOf("="c) + 1)
                    If Integer.TryParse(Opt_AccountingDate, Qty) Then
                        AccountingDate.Value = AccountingDate.Value.AddDays(Qty)
                    End If
                End If
            End If
            ' StartDate stays null unless a well-formed startdate argument is given.
            StartDate = New GBDate()
            StartDate.SetDateNull()

            If Not String.IsNullOrEmpty(Opt_StartDate) Then
                If Opt_StartDate.IndexOf("="c) > 0 Then
                    Opt_StartDate = Opt_StartDate.Substring(Opt_StartDate.IndexOf("="c) + 1)
                    ' Parts are read as day/month/year; non-numeric parts or an invalid day throw,
                    ' which skips MakeShifts but still runs Finally.
                    Split = Opt_StartDate.Split("/"c)
                    If Not Split Is Nothing AndAlso Split.Length = 3 Then
                        Newdate = New Date(CInt(Split(2)), CInt(Split(1)), CInt(Split(0)))
                        StartDate = New GBDate(Newdate)
                    End If
                End If
            End If

            ' Success stays False on every earlier exit, so the mail reports failure in those
            ' cases.
            Success = RSM.MakeShifts(AccountingDate, StartDate)

        Finally
            If Not RSM Is Nothing Then
                Log.Log("=============================================", True, True)
                Log.Log(RSM.GetMessage(GGRideShiftMaker.ELabel.EEnd), True, True)
                Log.Log("=============================================", True, True)
                Dim MailParam As GUI.MSMailParam
                ' The mail parameters are built before the log is disposed; a Nothing result means
                ' no mail is sent.
                MailParam = RSM.InitMailParam(Success)

                Log.Dispose()

                If Not MailParam Is Nothing Then
                    GGUI.SendToEMail(MailParam)
                End If
            End If

        End Try

    End Sub


End Module
