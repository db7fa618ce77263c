' Builds the list of sales cash statements found on disk, lets a caller tick them, and copies the
' ticked ones to a destination over the network or to disk. LoadCashState walks one dated
' subdirectory per day under the company's DB folder, gathers each statement once into
' AllCashStates, and sorts them into SCSs and SCSTransmits by their status flags. SelectCashStates
' or SetSCashStatesToSend then set each statement's Nick tick, and SendAD reads those ticks to
' decide what to copy. AllCashStates is created only by LoadCashState or SetSCashStatesToSend, so
' one of them must run before SendAD or SelectCashStates walks it.
Option Strict Off
Option Explicit On

Imports GBasic
Imports GSale
Friend Class GMSendAD
	
	''' <summary>
	''' Every statement found by LoadCashState, keyed by InternalRef, or the caller's list after
	''' SetSCashStatesToSend; its Nick values are the ticks that SendAD reads.
	''' </summary>
	Public AllCashStates As GSale.GCollectionGSCashState
	
	''' <summary>
	''' Statements whose status has neither the unknown flag nor the transmitted flag; rebuilt by
	''' LoadCashState.
	''' </summary>
	Public SCSs As New GSale.GCollectionGSCashState
	
	''' <summary>
	''' Statements whose status carries the transmitted flag, whatever their other flags are.
	''' </summary>
	Public SCSTransmits As GSale.GCollectionGSCashState
	
	''' <summary>
	''' One entry per dated subdirectory, filled by LoadDates and walked by LoadCashState; it is not
	''' keyed, so equal dates from two subdirectories appear twice.
	''' </summary>
	Private Dates As GBasic.GCollectionGBDate
	
	Private Enum ELabel
		ELTransmitTitle = 1
		ELTransmit
		ELTransfering
	End Enum

    ''' <summary>
    ''' Copies the ticked statements and reports the result. Every failed step jumps to LabelError,
    ''' which tears down the session and modem and reports failure. Ticking nothing returns in
    ''' either mode without any result message.
    ''' </summary>
    Public Sub SendAD(ByVal nMode As GTransmission.GDeclaration.ETransMode)
        Dim empError As New GUI.GErrorMessage
        Dim sMessage As New GBasic.GBString
        Dim CashStatesToSend As New GSale.GCollectionGSCashState
        Dim CashStatesAlreadySent As New GSale.GCollectionGSCashState
        Dim CS2 As GSale.GSCashState
        Dim CS As New GSale.GSCashState
        Dim FICHIERS As String = vbNullString
        Dim mastercd As New GData.GCashDesk
        Dim destinationSites As New GTransmission.GTransmissionConfig

        GGlobal.GTrans.SetCurrentTransmission("#CASH", GTransmission.GDeclaration.ETransDir.ETransDirSend, nMode)

        ' Without an export master cash desk there is no destination to look up, so the send fails
        ' before any mode-specific work.
        If Not (GGlobal.UI.CashDesk.FindMaster(mastercd,
                                   GData.GDeclaration.ETransmissionDirection.ETDexport)) Then
            GoTo LabelError
        End If

        Select Case nMode
            Case GTransmission.GDeclaration.ETransMode.ETransModeNetwork

            If GTransmission.GTransmissionConfig.FindForDestination(GGlobal.UI.CashDesk, mastercd, destinationSites) Then
                ' A modem link is opened only for modem destinations, and the same test decides
                ' whether it is closed on the normal paths below.
                If destinationSites.Current = GTransmission.GDeclaration.ECurrentTransmission.CTModem Then
                    If Not GGlobal.GTrans.ConnectModem(mastercd.Code.Value, destinationSites) Then GoTo LabelError
                End If
                If Not GTransmissionGTGlobal_definst.GT.TransNet.SelectDestination(destinationSites,
                                                     GGlobal.UI.CashDesk) Then GoTo LabelError
                ' Each of these checks must pass before any file is copied; any failure ends in
                ' LabelError with the session closed.
                If Not GTransmissionGTGlobal_definst.GT.TransNet.TestSeason(False) Then GoTo LabelError
                If Not GTransmissionGTGlobal_definst.GT.TransNet.TestPathNotEqualGPath Then GoTo LabelError
                For Each CS In AllCashStates
                    If CS.Nick.Value Then
                        ' For this destination kind, every ticked statement is copied, including
                        ' ones already transmitted. Otherwise already transmitted ones go to CashStatesAlreadySent
                        ' and are only listed to the user.
                        If destinationSites.Current = GTransmission.GDeclaration.ECurrentTransmission.EMessageExchange Then
                            CashStatesToSend.Add(CS, Nothing, Nothing, Nothing)
                        Else
                            ' Status is a bit set, so the transmitted flag is masked out; a status
                            ' carrying that flag plus others still counts as transmitted.
                            If ((CS.Status And GSale.GDeclaration.EStatus.eStatusSCashStateTransmit)) = GSale.GDeclaration.EStatus.eStatusSCashStateTransmit Then
                                CashStatesAlreadySent.Add(CS, Nothing, Nothing, Nothing)
                            Else
                                CashStatesToSend.Add(CS, Nothing, Nothing, Nothing)
                            End If
                        End If
                    End If
                Next
                ' If only already transmitted statements are ticked, or none at all, this closes the
                ' session and returns here with no result message.
                If CashStatesToSend.Count = 0 Then
                    GTransmissionGTGlobal_definst.GT.TransNet.CloseSession()
                    If destinationSites.Current = GTransmission.GDeclaration.ECurrentTransmission.CTModem Then
                        GGlobal.GTrans.DisconnectModem()
                    End If
                    Exit Sub
                End If
                GGlobal.GTrans.DisplayInStatusBar(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDSendingAD, 3) & "...")
                ' Copies only the statements not yet transmitted, or every ticked one for message
                ' exchange, to the selected destination.
                If Not GTransmissionGTGlobal_definst.GT.CopyCashState(destinationSites, CashStatesToSend, GGlobal.UI.CashDesk.Code, GGlobal.bBatchMode) Then
                    GoTo LabelError
                End If
                GGlobal.GTrans.DisplayInStatusBar("")
                If Not CashStatesAlreadySent.Count = 0 Then

                    ' Each skipped statement appends a new line, a tab and its file name, so
                    ' skipped files A and B add CRLF TAB A CRLF TAB B to the message.
                    For Each CS2 In CashStatesAlreadySent
                        FICHIERS = FICHIERS & vbCrLf & vbTab & CS2.GetFileNameWithOutPath
                    Next

                    GGlobal.UI.DisplayMsgBoxAndLog(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDSendingAD, 2) &
                                FICHIERS, MsgBoxStyle.OkOnly, GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDSendingAD, 1))

                End If

                ' On success the session and any modem link are closed here, before the result is
                ' shown after the Select.
                GTransmissionGTGlobal_definst.GT.TransNet.CloseSession()
                If destinationSites.Current = GTransmission.GDeclaration.ECurrentTransmission.CTModem Then
                    GGlobal.GTrans.DisconnectModem()
                End If
            Else
                GoTo LabelError
            End If

            Case GTransmission.GDeclaration.ETransMode.ETransModeDisk
                ' Disk mode applies no transmitted-status filter: every ticked statement is
                ' copied, and no destination is passed.
                For Each CS In AllCashStates
                    If CS.Nick.Value Then CashStatesToSend.Add(CS, Nothing, Nothing, Nothing)
                Next
                If CashStatesToSend.Count = 0 Then
                    Exit Sub
                End If

                If Not GTransmissionGTGlobal_definst.GT.CopyCashState(Nothing, CashStatesToSend, GGlobal.UI.CashDesk.Code, GGlobal.bBatchMode) Then
                    GoTo LabelError
                End If

        End Select
        GGlobal.GTrans.DisplayResultAndLog(True)
        Exit Sub

' Reached from any failed step in either mode. It closes the session and disconnects the modem
' even when neither was opened, for example after a disk-mode copy failure, then clears the status
' bar and reports failure.
LabelError:
        GTransmissionGTGlobal_definst.GT.TransNet.CloseSession()
        GGlobal.GTrans.DisconnectModem()
        GGlobal.GTrans.DisplayInStatusBar("")
        GGlobal.GTrans.DisplayResultAndLog(False)
    End Sub


	''' <summary>
	''' Rebuilds all four collections from scratch, so earlier ticks and lists are dropped, then
	''' reads dates from the directory names and the statements for each date.
	''' </summary>
	Public Sub LoadCashState()
		
		Dim i As Short
		
		Dim Date_Renamed As GBasic.GBDate
		
		Dim Max_Count As Short
		
		Dim sSuccessor As String = ""
		
		Dim oDirectory As New GBasic.GDirectory
		
		Dim SubDirectoryDate As String = ""
		
		Dim result As Boolean
		
		AllCashStates = New GSale.GCollectionGSCashState
		SCSTransmits = New GSale.GCollectionGSCashState
		SCSs = New GSale.GCollectionGSCashState
		Dates = New GBasic.GCollectionGBDate

		' The root is GPath followed by \DB\ and the company code; each subdirectory under it
		' contributes one date.
		oDirectory.Root = GBasicGBGlobal_definst.GB.GPath & "\DB\" & GGlobal.UI.Company.Code.Value
		result = oDirectory.FindFirstSubDirectory(SubDirectoryDate)
		While result
			LoadDates(SubDirectoryDate)
            result = oDirectory.FindNextSubDirectory(SubDirectoryDate)
		End While

		Max_Count = Dates.Count

        ' Dates is indexed from 1 here, so the loop does nothing when no subdirectory was found.
        For i = 1 To Max_Count

			Date_Renamed = Dates.Item(i)
			Dim CS As New GSale.GSCashState
			Dim res As Boolean
			res = GSaleGSLGlobal_definst.GSL.FindFirstSCashStateWithDate(GGlobal.UI.Company.Code, _
				Date_Renamed, _
				True, _
				sSuccessor, _
				CS)

			While res
				
				' A statement already keyed under its InternalRef is skipped, so one found under
				' two equal dates is added once.
				If (AllCashStates.ExistItem(CS.InternalRef.Value) = False) Then
					
					AllCashStates.Add(CS, CS.InternalRef.Value, Nothing, Nothing)

                    ' A statement with the unknown flag and without the transmitted flag goes into
                    ' neither list; one with both flags goes only to SCSTransmits.
                    If (CS.Status And GSale.GDeclaration.EStatus.eStatusSCashStateUnknown) <> GSale.GDeclaration.EStatus.eStatusSCashStateUnknown And
                       (CS.Status And GSale.GDeclaration.EStatus.eStatusSCashStateTransmit) <> GSale.GDeclaration.EStatus.eStatusSCashStateTransmit Then
                        SCSs.Add(CS,
                                CS.InternalRef.Value,
                                Nothing, Nothing)
                    End If

                    If (CS.Status And GSale.GDeclaration.EStatus.eStatusSCashStateTransmit) = GSale.GDeclaration.EStatus.eStatusSCashStateTransmit Then
                        SCSTransmits.Add(CS,
                                CS.InternalRef.Value,
                                Nothing, Nothing)
                    End If

                End If

                ' The next lookup fills a fresh object, distinct from the one just added to the
                ' collections.
                CS = New GSale.GSCashState
	
				res = GSaleGSLGlobal_definst.GSL.FindNextSCashStateWithDate(GGlobal.UI.Company.Code, _
						Date_Renamed, _
						True, _
						sSuccessor, _
						CS)
			End While
		Next 
		' Ends the statement lookups once the last date has been walked.
		GSaleGSLGlobal_definst.GSL.DisconnectSCashState()
	End Sub
	
	''' <summary>
	''' True ticks every statement without the transmitted flag and returns how many it ticked,
	''' leaving transmitted ones as they were; False unticks all and returns 0. It works on the
	''' statements of GGlobal.MSendAD, not necessarily on this instance.
	''' </summary>
	Public Function SelectCashStates(ByVal bSelect As Boolean) As Short
		
		Dim N As Short
		
		Dim Scs As New GSale.GSCashState
		
		If bSelect Then
			
            For Each Scs In GGlobal.MSendAD.AllCashStates
                If ((Scs.Status And GSale.GDeclaration.EStatus.eStatusSCashStateTransmit)) = GSale.GDeclaration.EStatus.eStatusSCashStateTransmit Then
                Else
                    Scs.Nick.Value = True
                    N += 1
                End If
            Next
		Else
			
			For Each Scs In GGlobal.MSendAD.AllCashStates
                Scs.Nick.Value = False
            Next
		End If
		SelectCashStates = N

	End Function

    ''' <summary>
    ''' Replaces the statement list with the caller's and ticks each entry, so SendAD sends exactly
    ''' these; entries get no key, and SCSs and SCSTransmits are left as they were.
    ''' </summary>
    Public Sub SetSCashStatesToSend(ByVal collCS As GSale.GCollectionGSCashState)

        AllCashStates = New GSale.GCollectionGSCashState
        Dim oCashState As GSale.GSCashState

        For Each oCashState In collCS
            oCashState.Nick.Value = True
            AllCashStates.Add(oCashState, Nothing, Nothing, Nothing)
        Next
    End Sub
	
	Private Sub LoadDates(ByRef SubDirectoryDate As String)
		
		Dim sDate As String
		
		Dim sDay As String
		
		Dim Date_Renamed As New GBasic.GBDate
		
		Dim sMonth As String
		
		Dim sYear As String
		
		' The last eight characters of the name are read as characters 1-4 year, 5-6 month and 7-8
		' day; a tail that is not such a valid date makes CInt or the DateTime constructor throw.
		sDate = Right(SubDirectoryDate, 8)
		sDay = Right(sDate, 2)
		sMonth = Right(Left(sDate, 6), 2)
		sYear = Left(sDate, 4)
		Date_Renamed.Value = New DateTime(CInt(sYear), CInt(sMonth), CInt(sDay))
		
		Dates.Add(Date_Renamed, Nothing, Nothing, Nothing)
		
	End Sub
End Class
