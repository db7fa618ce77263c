''' <summary>
''' Exports invoicing data for a date range in the same three steps as the accounting export: build
''' the invoicing export base, send it as a zip over the network or to a removable drive, then mark
''' and save the period. It adds a recovery path: when the build reports missing invoices, an
''' interactive user may confirm, and the build is retried with its last argument False, while batch
''' mode gives up. Marking happens only after the send succeeds.
''' </summary>
Friend Class GMSendPartInvoice
	
	'********************* code for GMSendPartInvoice **************************
    Public Function ExportPartialInvoice(ByRef p_mode As GTransmission.GDeclaration.ETransMode,
                                         ByRef pd_startDate As GBasic.GBDate,
                                         ByRef pd_endDate As GBasic.GBDate,
                                         ByRef p_partialTransDate As GTransmission.GPartialTransDate) As Boolean

        Dim b_proceed As Boolean = True
        Dim s_msg As String = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMSendPI, _
                                                            CInt(GMSendPartInvoice.ELabel.EMSPImsgCopying))
        GGlobal.GTrans.DisplayInStatusBar(s_msg & "...")
        Dim result As GTransmission.GDeclaration.EFunctionReturn
        ' The first build passes True; only the retry after user confirmation passes False.
        result = GTransmissionGTGlobal_definst.GT.CreateInvoicingPEBase(GGlobal.UI.Company.Code,
                                          pd_startDate,
                                          pd_endDate, True)
' Re-entered after the retry, so the retried result is judged by the same cases. If it reports
' missing invoices again, the user is asked again, until they decline or another code comes back.
checkResult:
        Select Case result
            Case GTransmission.GDeclaration.EFunctionReturn.eOK
                GoTo KeepOn
            ' Missing invoices: the warning is logged in both modes, but only an interactive run
            ' can go on.
            Case GTransmission.GDeclaration.EFunctionReturn.eExceptionInvoicingMissing
                GGlobal.UI.DisplayMsgBoxAndLog(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMSendPI,
                                                        CInt(GMSendPartInvoice.ELabel.EMSPImsgInvoicesLacks)),
                                               MsgBoxStyle.Exclamation,
                                               GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMSendPI,
                                                        CInt(GMSendPartInvoice.ELabel.EMSPILblTitle)))
                ' Batch mode cannot ask, so it stops with False after the logged warning.
                If GGlobal.bBatchMode = True Then
                    Return False
                Else
                    Dim user_choice As Short
                    user_choice = MsgBox(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMSendPI,
                                                    CInt(GMSendPartInvoice.ELabel.EMSPImsgClickToGoOn)),
                                     MsgBoxStyle.Question Or MsgBoxStyle.YesNo,
                                            GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMSendPI, _
                                                                CInt(GMSendPartInvoice.ELabel.EMSPILblTitle)))

                    ' Yes rebuilds with the last argument False; No shows the cancel text in the
                    ' status bar and returns False.
                    If user_choice = MsgBoxResult.Yes Then
                        result = GTransmissionGTGlobal_definst.GT.CreateInvoicingPEBase(GGlobal.UI.Company.Code,
                                                          pd_startDate,
                                                          pd_endDate, False)
                        GoTo checkResult
                    Else
                        GGlobal.GTrans.DisplayInStatusBar(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMSendPI, _
                                                            CInt(GMSendPartInvoice.ELabel.EMSPImsgUserCancel)))
                        Return False
                    End If
                End If
            ' A cancelled build is reported like an empty range: a tab separator in batch mode, a
            ' blank line otherwise, then the range.
            Case GTransmission.GDeclaration.EFunctionReturn.eUserCancel
                Dim sWarningMsg As String = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMSendPI, _
                                                CInt(GMSendPartInvoice.ELabel.EMSPImsgNoResult))
                If GGlobal.bBatchMode Then
                    sWarningMsg = sWarningMsg & vbTab
                Else
                    sWarningMsg = sWarningMsg & vbCrLf & vbCrLf
                End If
                sWarningMsg = sWarningMsg & pd_startDate.DateFormatString() & " -> " & pd_endDate.DateFormatString()
                GGlobal.UI.DisplayMsgBoxAndLog(sWarningMsg, _
                                               MsgBoxStyle.Exclamation, _
                                               GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMSendPI, _
                                                        GMSendPartInvoice.ELabel.EMSPILblTitle))
                Return False
            Case Else
                GGlobal.UI.DisplayErrorAndLog()
                Return False
        End Select
KeepOn:
        ' Reached only from the eOK case, so b_proceed is True here.
        b_proceed = (result = GTransmission.GDeclaration.EFunctionReturn.eOK)
        If b_proceed Then
            b_proceed = SendPartialExportBase(p_mode, pd_startDate, pd_endDate)
        End If

        ' Marking waits for a successful send. A failed mark reaches ErrorExit, while a failed
        ' send returns False without a second error message.
        If b_proceed Then
            b_proceed = GTransmissionGTGlobal_definst.GT.MarkAndSaveInvoicing(GGlobal.UI.Company.Code,
                                                p_partialTransDate,
                                                pd_startDate, pd_endDate)
            If b_proceed = False Then
                GoTo ErrorExit
            End If
        End If

        Return b_proceed

ErrorExit:
        GGlobal.UI.DisplayErrorAndLog()
        Return False

    End Function

	''' <summary>
	''' Works like the accounting send but uses the prefix GIExp and the selector 10. A declined
	''' drive choice or an unknown mode returns False without a message.
	''' </summary>
	Public Function SendPartialExportBase(ByRef p_mode As GTransmission.GDeclaration.ETransMode,
                                          ByRef pd_startDate As GBasic.GBDate,
                                          ByRef pd_endDate As GBasic.GBDate) As Boolean

        Dim sFileName As String
        Dim oMaster As New GData.GCashDesk
        Dim oConfig As New GTransmission.GTransmissionConfig

        ' For cash desk code 12 and database-format range strings S and E, the file is
        ' GIExp12SE.zip.
        sFileName = "GIExp" & GGlobal.UI.CashDesk.Code.Value & pd_startDate.DateFormatStringDB & _
                                pd_endDate.DateFormatStringDB & ".zip"

        Select Case p_mode
            Case GTransmission.GDeclaration.ETransMode.ETransModeNetwork
                Dim b_success As Boolean
                b_success = GGlobal.GTrans.SendPartialAccountOrInvoice(10,
                                                                       sFileName)
                If Not b_success Then GoTo ErrorExit

            Case GTransmission.GDeclaration.ETransMode.ETransModeDisk
                Dim b_proceed As Boolean
                ' Disk mode first lets the user choose a removable drive; declining returns False
                ' with no message.
                b_proceed = GGlobal.GTrans.ShowAndSaveRemovableDiskDrive()
                If Not b_proceed Then Return False
                GGlobal.GTrans.DisplayInStatusBar(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMSendPI, _
                                                                               GMSendPartInvoice.ELabel.EMSPImsgCopy) & "...")
                ' Zips from the G7 path onto the chosen drive under the computed name.
                If Not (GTransmissionGTGlobal_definst.GT.BasicZipImportExport(GBasicGBGlobal_definst.GB.G7Path, GBasicGBGlobal_definst.GB.Drive & sFileName, True)) Then GoTo ErrorExit
                GGlobal.GTrans.DisplayInStatusBar("")
            Case Else
                Return False

        End Select
        GGlobal.GTrans.DisplayInStatusBar(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMSendPI, _
                                                            GMSendPartInvoice.ELabel.EMSPImsgAllOK))
        GGlobal.UI.DisplayMsgBoxAndLog(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMSendPI, _
                                                GMSendPartInvoice.ELabel.EMSPImsgAllOK), _
                           MsgBoxStyle.Information, _
                           GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMSendPI, _
                                                GMSendPartInvoice.ELabel.EMSPILblTitle))
        Return True

ErrorExit:
        GGlobal.UI.DisplayErrorAndLog()
        GGlobal.GTrans.DisplayInStatusBar("")
        Return False
    End Function

    ''' <summary>
    ''' Values 0 to 7 index the message table, so member order decides which text each label
    ''' fetches; EMSPImsgAllOK is 7.
    ''' </summary>
    Private Enum ELabel
        EMSPILblTitle
        EMSPImsgNoResult
        EMSPImsgCopy
        EMSPImsgInvoicesLacks
        EMSPImsgUserCancel
        EMSPImsgCopying
        EMSPImsgClickToGoOn
        EMSPImsgAllOK
    End Enum

End Class
