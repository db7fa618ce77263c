' Imports partial-invoice files with the same flow as the partial-account import, but calls
' ImportBaseInInvoicing and reads its messages under domain EUIDDMRecvPI. The call repeats until
' the transmission layer returns eOK or a status that ends the run. For a rejected file an
' interactive user may delete it, after which the import is called again. In batch mode outcomes
' are logged and no file is removed.
Option Strict Off
Option Explicit On

Imports GTransmission.GDeclaration

Friend Class GMRecvPartInvoice

  '******************************************************************************
  'Private enums
  '******************************************************************************
  Private Enum ELabel
    ''' <summary>
    ''' Values index messages in the EUIDDMRecvPI domain; changing a number changes which text
    ''' appears.
    ''' </summary>
    EMRPILblTitle = 0
    EMRPImsgImporting = 1

    EMRPImsgSuppressFile = 2
    EMRPImsgSuppressNow = 3

    EMRPImsgUserCancel = 4

    EMRPImsgNoFiles = 5
    EMRPImsgErrorCompanyCode = 6
    EMRPImsgErrorSeasonCode = 7
    EMRPImsgErrorG7Version = 8
    EMRPImsgAllImportOK = 9
  End Enum '***** ELabel *****

  '******************************************************************************
  'Public functions
  '******************************************************************************

  Public Function ImportPartialInvoice(ByRef p_mode As ETransMode) As Boolean
    ' Appel de la fonction principale du traitement du fichier d'importation des factures en cours
    Dim Drive As New GBasic.GDrive
    ' Empty until the invoicing call reports a file; that path is the one shown and deleted after
    ' a failure.
    Dim sFileName As String = String.Empty
    Dim XtdMBMsg As String

    ' This text remains visible when an unlisted status exits through Case Else.
    GGlobal.GTrans.DisplayInStatusBar(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPImsgImporting) & "...")
    ' Only Continue Do, reached after the user agrees to a deletion, repeats the loop.
    Do
      ' The company code passed here is the one held in the shared UI state.
      Select Case GTransmissionGTGlobal_definst.GT.ImportBaseInInvoicing(p_mode, _
                                    GGlobal.UI.Company.Code, _
                                    sFileName)
        ' Leaving the loop this way is the single route to the success message.
        Case EFunctionReturn.eOK
          Exit Do

        ' Break and internal errors clear the status text, log and display the layer's error, then
        ' warn with the file name.
        Case EFunctionReturn.EBreak, EFunctionReturn.EInternalError
          ' Clear main message
          GGlobal.GTrans.DisplayInStatusBar("")
          GGlobal.UI.DisplayErrorAndLog()

          XtdMBMsg = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPImsgSuppressFile) & vbNewLine & _
                     vbTab & "(" & sFileName & ")"
          GGlobal.UI.DisplayMsgBoxAndLog(XtdMBMsg, MsgBoxStyle.Exclamation, _
                                    GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPILblTitle))

          ' With no file name there is nothing to delete, so the function exits after the warning.
          If sFileName <> "" Then
            If Not bBatchMode Then
              If MsgBox(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPImsgSuppressNow), _
                     MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
                     GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPILblTitle)) = MsgBoxResult.Yes Then
                ' Resume Next hides a failed Kill; GoTo 0 restores normal handling before the
                ' retry.
                On Error Resume Next
                Kill(sFileName)
                On Error GoTo 0
                Continue Do
              Else
                GGlobal.GTrans.DisplayInStatusBar(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPImsgUserCancel))
              End If
            End If
          End If

          ' retour immediat après clic sur OK.
          Exit Function

        ' User cancel writes only to the status bar, so nothing reaches the log.
        Case EFunctionReturn.EUserCancel
          GGlobal.GTrans.DisplayInStatusBar(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPImsgUserCancel))

          ' retour immediat après clic sur OK.
          Exit Function

        ' In batch mode this message is logged and DisplayMsgBoxAndLog returns Cancel without
        ' showing a box.
        Case EFunctionReturn.ENoFile
          GGlobal.GTrans.DisplayInStatusBar(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPImsgNoFiles))
          GGlobal.UI.DisplayMsgBoxAndLog(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPImsgNoFiles), _
                                    MsgBoxStyle.Information + MsgBoxStyle.OkOnly, _
                                    GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPILblTitle))

          ' retour immediat après clic sur OK.
          Exit Function

        ' The message joins the company-code error and the suppress-file text, with the file on
        ' its own tab-indented line; deletion is then offered even if sFileName is empty.
        Case EFunctionReturn.EWrongCompagnyCode
          GGlobal.GTrans.DisplayInStatusBar(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPImsgErrorCompanyCode))
          XtdMBMsg = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPImsgErrorCompanyCode) & " " & _
                     GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPImsgSuppressFile) & vbNewLine & _
                     vbTab & "(" & sFileName & ")"
          GGlobal.UI.DisplayMsgBoxAndLog(XtdMBMsg, MsgBoxStyle.Exclamation, _
                                    GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPILblTitle))

          If Not bBatchMode Then
            If MsgBox(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPImsgSuppressNow), _
                   MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
                   GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPILblTitle)) = MsgBoxResult.Yes Then
              On Error Resume Next
              Kill(sFileName)
              On Error GoTo 0
              Continue Do
            Else
              GGlobal.GTrans.DisplayInStatusBar(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPImsgUserCancel))
            End If
          End If

          ' retour immediat : fichier avec erreur : on sort sans continuer
          Exit Function

        ' Season mismatch follows the company-code pattern with its own message.
        Case EFunctionReturn.EWrongSeasonCode
          GGlobal.GTrans.DisplayInStatusBar(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPImsgErrorSeasonCode))
          XtdMBMsg = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPImsgErrorSeasonCode) & " " & _
                     GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPImsgSuppressFile) & vbNewLine & _
                     vbTab & "(" & sFileName & ")"
          GGlobal.UI.DisplayMsgBoxAndLog(XtdMBMsg, MsgBoxStyle.Exclamation, _
                                    GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPILblTitle))

          If Not bBatchMode Then
            If MsgBox(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPImsgSuppressNow), _
                   MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
                   GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPILblTitle)) = MsgBoxResult.Yes Then
              On Error Resume Next
              Kill(sFileName)
              On Error GoTo 0
              Continue Do
            Else
              GGlobal.GTrans.DisplayInStatusBar(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPImsgUserCancel))
            End If
          End If

          ' retour immediat : fichier incompatible avec l'organisation de l'entreprise : on sort
          Exit Function

        ' Version mismatch follows the same pattern with the version message.
        Case EFunctionReturn.EWrongG7VersionNumber
          GGlobal.GTrans.DisplayInStatusBar(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPImsgErrorG7Version))
          XtdMBMsg = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPImsgErrorG7Version) & " " & _
                     GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPImsgSuppressFile) & vbNewLine & _
                     vbTab & "(" & sFileName & ")"
          GGlobal.UI.DisplayMsgBoxAndLog(XtdMBMsg, MsgBoxStyle.Exclamation, _
                                    GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPILblTitle))

          If Not bBatchMode Then
            If MsgBox(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPImsgSuppressNow), _
                   MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
                   GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPILblTitle)) = MsgBoxResult.Yes Then
              On Error Resume Next
              Kill(sFileName)
              On Error GoTo 0
              Continue Do
            Else
              GGlobal.GTrans.DisplayInStatusBar(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPImsgUserCancel))
            End If
          End If

          ' retour immediat : fichier incompatible avec l'organisation de l'entreprise : on sort
          Exit Function

        ' Statuses not listed end the import silently.
        Case Else
          Exit Function

      End Select

    Loop

    ' Reached only after eOK; the status bar and the logged box both report that all imports
    ' succeeded.
    GGlobal.GTrans.DisplayInStatusBar(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPImsgAllImportOK))
    GGlobal.UI.DisplayMsgBoxAndLog(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPImsgAllImportOK), _
                              MsgBoxStyle.Information + MsgBoxStyle.OkOnly, _
                              GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPI, ELabel.EMRPILblTitle))

  End Function

End Class
