''' <summary>
''' Exports accounting entries for a date range. ExportPartialAccount asks the transmission layer to
''' build the accounting export base, then SendPartialExportBase ships the resulting zip over the
''' network or writes it to a removable drive, and the period is marked and saved only after a
''' successful send. Messages, titles and status-bar text all come from the message table through
''' the ELabel indexes.
''' </summary>
Friend Class GMSendPartAccount
	
    Public Function ExportPartialAccount(ByRef p_mode As GTransmission.GDeclaration.ETransMode,
                                         ByRef pd_startDate As GBasic.GBDate,
                                         ByRef pd_endDate As GBasic.GBDate,
                                         ByRef p_partialTransDate As GTransmission.GPartialTransDate) As Boolean

        Dim b_proceed As Boolean = True
        Dim s_msg As String = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMSendPA, _
                                                            CInt(GMSendPartAccount.ELabel.EMSPAmsgCopying))
        GGlobal.GTrans.DisplayInStatusBar(s_msg & "...")
        Dim result As GTransmission.GDeclaration.EFunctionReturn
        ' Builds the accounting base for the range; its return code picks the path below.
        result = GTransmissionGTGlobal_definst.GT.CreateAccountingPEBase(GGlobal.UI.Company.Code,
                                            pd_startDate,
                                            pd_endDate)
        Select Case result
            ' No result for the range: the warning names the range, joined by a tab in batch mode
            ' so it stays on one log line, or by a blank line for the message box.
            Case GTransmission.GDeclaration.EFunctionReturn.eExceptionReturn
                Dim sWarningMsg As String = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMSendPA, _
                                                     GMSendPartAccount.ELabel.EMSPAmsgNoResult)
                If GGlobal.bBatchMode Then
                    sWarningMsg = sWarningMsg & vbTab
                Else
                    sWarningMsg = sWarningMsg & vbCrLf & vbCrLf
                End If
                sWarningMsg = sWarningMsg & pd_startDate.DateFormatString() & " -> " & pd_endDate.DateFormatString()
                GGlobal.UI.DisplayMsgBoxAndLog(sWarningMsg, _
                               MsgBoxStyle.Exclamation, _
                               GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMSendPA, _
                                                    GMSendPartAccount.ELabel.EMSPALblTitle))
                Return False
            Case GTransmission.GDeclaration.EFunctionReturn.eOK
                b_proceed = (result = GTransmission.GDeclaration.EFunctionReturn.eOK)
                If b_proceed Then
                    b_proceed = SendPartialExportBase(p_mode, pd_startDate, pd_endDate)
                End If

                ' Marking runs only after the send succeeded, so a failed or cancelled send leaves
                ' the period unmarked.
                If b_proceed Then
                    b_proceed = GTransmissionGTGlobal_definst.GT.MarkAndSaveAccounting(GGlobal.UI.Company.Code,
                                                         p_partialTransDate,
                                                         pd_startDate, pd_endDate)
                    If b_proceed = False Then
                        GGlobal.UI.DisplayErrorAndLog()
                        Return False
                    End If
                End If

                Return b_proceed
            ' Any other return code is reported as a generic logged error.
            Case Else
                GGlobal.UI.DisplayErrorAndLog()
                Return False
        End Select
    End Function

	''' <summary>
	''' Sends a zip named after the cash desk and both ends of the range, and returns False on
	''' failure. Failures show an error through ErrorExit, but a declined drive choice or an unknown
	''' mode returns False silently.
	''' </summary>
	Public Function SendPartialExportBase(ByRef p_mode As GTransmission.GDeclaration.ETransMode,
                                          ByRef pd_startDate As GBasic.GBDate,
                                          ByRef pd_endDate As GBasic.GBDate) As Boolean

		Dim sFileName As String

        ' For cash desk code 12 and database-format range strings S and E, the name is GAExp, then
        ' 12, then S, then E, then .zip, giving GAExp12SE.zip.
        sFileName = "GAExp" & GGlobal.UI.CashDesk.Code.Value & pd_startDate.DateFormatStringDB & _
                                pd_endDate.DateFormatStringDB & ".zip"


		Select Case p_mode
            Case GTransmission.GDeclaration.ETransMode.ETransModeNetwork
                Dim b_success As Boolean
                ' Network mode passes only the selector 9 and the file name to the transmission
                ' layer; the invoice export passes 10 through the same call.
                b_success = GGlobal.GTrans.SendPartialAccountOrInvoice(9,
                                                                    sFileName)
                If Not b_success Then GoTo ErrorExit
            Case GTransmission.GDeclaration.ETransMode.ETransModeDisk
                Dim b_proceed As Boolean
                ' Disk mode first lets the user choose a removable drive; declining returns False
                ' with no message.
                b_proceed = GGlobal.GTrans.ShowAndSaveRemovableDiskDrive()
                If Not b_proceed Then Return False
                GGlobal.GTrans.DisplayInStatusBar(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMSendPA, _
                                                                               GMSendPartAccount.ELabel.EMSPAmsgCopy) & "...")
                ' Zips from the G7 path onto the chosen drive under the computed name.
                If Not (GTransmissionGTGlobal_definst.GT.BasicZipImportExport(GBasicGBGlobal_definst.GB.G7Path, GBasicGBGlobal_definst.GB.Drive & sFileName, True)) Then GoTo ErrorExit
                GGlobal.GTrans.DisplayInStatusBar("")
            Case Else
                Return False
        End Select
        GGlobal.GTrans.DisplayInStatusBar(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMSendPA, _
                                                                GMSendPartAccount.ELabel.EMSPAmsgAllOK))
        GGlobal.UI.DisplayMsgBoxAndLog(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMSendPA, _
                                                        GMSendPartAccount.ELabel.EMSPAmsgAllOK), _
                                       MsgBoxStyle.Information, _
                                       GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMSendPA, _
                                                        GMSendPartAccount.ELabel.EMSPALblTitle))
        Return True

ErrorExit:
		GGlobal.UI.DisplayErrorAndLog()
		GGlobal.GTrans.DisplayInStatusBar("")
		Return False
	End Function

    ''' <summary>
    ''' Values start at 0 and serve as message indexes, so reordering or inserting members changes
    ''' which text each label fetches; EMSPAmsgAllOK is 5.
    ''' </summary>
    Private Enum ELabel
        EMSPALblTitle
        EMSPAmsgNoResult
        EMSPAmsgCopy
        EMSPAmsgUserCancel
        EMSPAmsgCopying
        EMSPAmsgAllOK
    End Enum

End Class
