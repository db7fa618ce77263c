Option Strict Off
Option Explicit On

<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("GUITransmission.Tests")>

Partial Module GGlobal
    ''' <summary>
    ''' Batch mode (AUTO, BATCH, FILE) opens no login window: the company is COMPANY:code, else
    ''' GData's default company, and the models are loaded as the main window loads them. Then
    ''' GBatchTrans runs the planning (BATCH:file) or the one model (AUTO:model,dir,mode[,cashstate]),
    ''' and FILE:file takes a .g7data file in (ReceiveFileFromCommandLine).
    ''' </summary>
    Private Sub ConnectBatch()
        Dim BatchTrans As New GBatchTrans
        Dim CashStates As GSale.GCollectionGSCashState = Nothing

        UI.Company.Code.Value = If(strBatchCompany <> "", strBatchCompany, GDataGDGlobal_definst.GD.CompanyCode.Value)
        If Not GDataGDGlobal_definst.GD.FindCompany(UI.Company.Code, UI.Company) Then
            MyGTransmission.LogMessage(GDataGDGlobal_definst.GD.Error.message.Message & " <" & UI.Company.Code.Value & ">", True, True)
            Exit Sub
        End If
        If IsPartialAccountInvoiceEnabled() Then
            If Not (MyGTransmission.InitGI(UI.Company.Code) AndAlso MyGTransmission.InitGA(UI.Company.Code)) Then
                UI.DisplayErrorAndLog()
                Exit Sub
            End If
        End If
        MyGTransmission.ConfigMail.Load(UI.Company.Code.Value)
        GTrans.LoadTransmissionModels()

        If strBatchPlanningFile <> "" Then
            BatchTrans.InitPlanning(strBatchPlanningFile)
        ElseIf strBatchParamFile <> "" Then
            GTrans.ReceiveFileFromCommandLine(strBatchParamFile)
        ElseIf BatchTransModel <> "" Then
            ' The cash state given on the command line is the only one sent.
            If BatchTransCashState <> "" Then
                If Not GetBatchSCashState(BatchTransCashState) Then
                    MyGTransmission.LogMessage(BatchTransCashState & " ?", True, True)
                    Exit Sub
                End If
                CashStates = New GSale.GCollectionGSCashState
                CashStates.Add(GSaleGSLGlobal_definst.GSL.SCashState)
            End If
            BatchTrans.InitModel(BatchTransModel, BatchTransDir, BatchTransMode, CashStates)
        End If
    End Sub
End Module
