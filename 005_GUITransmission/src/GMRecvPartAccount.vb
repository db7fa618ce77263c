' Imports partial-account files by calling the transmission layer's ImportBaseInAccounting
' repeatedly until it reports success or a stop condition. After each call the returned status
' selects the status-bar text and message boxes, all read from the message database under domain
' EUIDDMRecvPA with an ELabel index. When a file is rejected (internal error, break, wrong
' company, season or version), an interactive user may delete it, and the loop then calls the
' import again. Batch mode never deletes: the outcome is logged and the function exits.
Option Strict Off
Option Explicit On

Imports GTransmission.GDeclaration

Friend Class GMRecvPartAccount

  '******************************************************************************
  'Private enums
  '******************************************************************************
  Private Enum ELabel
    ''' <summary>
    ''' Each value is a message index in the EUIDDMRecvPA domain, so the numbers must match the rows
    ''' of the message database.
    ''' </summary>
    EMRPALblTitle = 0
    EMRPAmsgImporting = 1

    EMRPAmsgSuppressFile = 2
    EMRPAmsgSuppressNow = 3

    EMRPAmsgUserCancel = 4

    EMRPAmsgNoFiles = 5
    EMRPAmsgErrorCompanyCode = 6
    EMRPAmsgErrorSeasonCode = 7
    EMRPAmsgErrorG7Version = 8
    EMRPAmsgAllImportOK = 9
  End Enum '***** ELabel *****

  '******************************************************************************
  'Public functions
  '******************************************************************************

  Public Function ImportPartialAccount(ByRef p_mode As ETransMode) As Boolean
    ' Appel de la fonction principale du traitement du fichier d'importation des travaux en cours
    Dim Drive As New GBasic.GDrive
    ' Starts empty; after a failed call it holds the path named in the warning and offered for
    ' deletion.
    Dim sFileName As String = String.Empty
    Dim XtdMBMsg As String

    ' The "importing..." text stays in the status bar if the status falls into Case Else.
    GGlobal.GTrans.DisplayInStatusBar(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPAmsgImporting) & "...")
    ' The loop repeats only through Continue Do after a deletion; every other status leaves it.
    Do
      ' The company code comes from the shared UI state filled during startup.
      Select Case GTransmissionGTGlobal_definst.GT.ImportBaseInAccounting(p_mode, _
                                    GGlobal.UI.Company.Code, _
                                    sFileName)
        ' Only eOK reaches the success message after the loop.
        Case EFunctionReturn.eOK
          Exit Do

        ' Break and internal error share handling: the status text is cleared, the layer's error
        ' is logged and shown, then a warning names the file.
        Case EFunctionReturn.EBreak, EFunctionReturn.EInternalError
          ' Clear main message
          GGlobal.GTrans.DisplayInStatusBar("")
          GGlobal.UI.DisplayErrorAndLog()

          XtdMBMsg = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPAmsgSuppressFile) & vbNewLine & _
                     vbTab & "(" & sFileName & ")"
          GGlobal.UI.DisplayMsgBoxAndLog(XtdMBMsg, MsgBoxStyle.Exclamation, _
                                    GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPALblTitle))

          ' Deletion is offered only when a file was reported and the session is interactive;
          ' otherwise the file stays and the function exits.
          If sFileName <> "" Then
            If Not bBatchMode Then
              If MsgBox(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPAmsgSuppressNow), _
                     MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
                     GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPALblTitle)) = MsgBoxResult.Yes Then
                ' Kill errors are suppressed and normal error handling restored right after, so a
                ' failed delete is not reported and the import is still retried.
                On Error Resume Next
                Kill(sFileName)
                On Error GoTo 0
                Continue Do
              Else
                GGlobal.GTrans.DisplayInStatusBar(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPAmsgUserCancel))
              End If
            End If
          End If

          ' retour immediat après clic sur OK.
          Exit Function

        ' Cancel only updates the status bar; no box is shown or logged.
        Case EFunctionReturn.EUserCancel
          GGlobal.GTrans.DisplayInStatusBar(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPAmsgUserCancel))

          ' retour immediat après clic sur OK.
          Exit Function

        ' With no file to import the info box is shown interactively and only logged in batch
        ' mode.
        Case EFunctionReturn.ENoFile
          GGlobal.GTrans.DisplayInStatusBar(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPAmsgNoFiles))
          GGlobal.UI.DisplayMsgBoxAndLog(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPAmsgNoFiles), _
                                    MsgBoxStyle.Information + MsgBoxStyle.OkOnly, _
                                    GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPALblTitle))

          ' retour immediat après clic sur OK.
          Exit Function

        ' Company, season and version mismatches build one message: the specific error, the
        ' suppress-file text, then the file name on a tab-indented line. Unlike the error case,
        ' deletion is offered without checking that sFileName is set.
        Case EFunctionReturn.EWrongCompagnyCode
          GGlobal.GTrans.DisplayInStatusBar(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPAmsgErrorCompanyCode))
          XtdMBMsg = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPAmsgErrorCompanyCode) & " " & _
                     GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPAmsgSuppressFile) & vbNewLine & _
                     vbTab & "(" & sFileName & ")"
          GGlobal.UI.DisplayMsgBoxAndLog(XtdMBMsg, MsgBoxStyle.Exclamation, _
                                    GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPALblTitle))

          If Not bBatchMode Then
            If MsgBox(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPAmsgSuppressNow), _
                   MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
                   GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPALblTitle)) = MsgBoxResult.Yes Then
              On Error Resume Next
              Kill(sFileName)
              On Error GoTo 0
              Continue Do
            Else
              GGlobal.GTrans.DisplayInStatusBar(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPAmsgUserCancel))
            End If
          End If

          ' retour immediat : fichier avec erreur : on sort sans continuer
          Exit Function

        ' Same handling as the company-code case, with the season message.
        Case EFunctionReturn.EWrongSeasonCode
          GGlobal.GTrans.DisplayInStatusBar(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPAmsgErrorSeasonCode))
          XtdMBMsg = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPAmsgErrorSeasonCode) & " " & _
                     GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPAmsgSuppressFile) & vbNewLine & _
                     vbTab & "(" & sFileName & ")"
          GGlobal.UI.DisplayMsgBoxAndLog(XtdMBMsg, MsgBoxStyle.Exclamation, _
                                    GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPALblTitle))

          If Not bBatchMode Then
            If MsgBox(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPAmsgSuppressNow), _
                   MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
                   GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPALblTitle)) = MsgBoxResult.Yes Then
              On Error Resume Next
              Kill(sFileName)
              On Error GoTo 0
              Continue Do
            Else
              GGlobal.GTrans.DisplayInStatusBar(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPAmsgUserCancel))
            End If
          End If

          ' retour immediat : fichier incompatible avec l'organisation de l'entreprise : on sort
          Exit Function


        ' Same handling as the company-code case, with the version message.
        Case EFunctionReturn.EWrongG7VersionNumber
          GGlobal.GTrans.DisplayInStatusBar(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPAmsgErrorG7Version))
          XtdMBMsg = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPAmsgErrorG7Version) & " " & _
                     GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPAmsgSuppressFile) & vbNewLine & _
                     vbTab & "(" & sFileName & ")"
          GGlobal.UI.DisplayMsgBoxAndLog(XtdMBMsg, MsgBoxStyle.Exclamation, _
                                    GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPALblTitle))

          If Not bBatchMode Then
            If MsgBox(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPAmsgSuppressNow), _
                   MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
                   GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPALblTitle)) = MsgBoxResult.Yes Then
              On Error Resume Next
              Kill(sFileName)
              On Error GoTo 0
              Continue Do
            Else
              GGlobal.GTrans.DisplayInStatusBar(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPAmsgUserCancel))
            End If
          End If

          ' retour immediat : fichier incompatible avec l'organisation de l'entreprise : on sort
          Exit Function

        ' Any unlisted status exits with no message or log entry.
        Case Else
          Exit Function
      End Select
    Loop

    ' The success text is both shown in the status bar and passed through DisplayMsgBoxAndLog, so
    ' batch runs log it.
    GGlobal.GTrans.DisplayInStatusBar(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPAmsgAllImportOK))
    GGlobal.UI.DisplayMsgBoxAndLog(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPAmsgAllImportOK), _
                              MsgBoxStyle.Information + MsgBoxStyle.OkOnly, _
                              GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDMRecvPA, ELabel.EMRPALblTitle))

  End Function

End Class
