' Runs batch transmissions while a tray icon is shown: InitPlanning sends every line of a planning
' file as a network transmission, and InitModel runs a single transmission for one model.
Option Strict Off
Option Explicit On

Imports GTransmission.GDeclaration
Imports GBasic
Imports GSale
Imports GData

Public Class GBatchTrans
	Private NotifyIcon1 As System.Windows.Forms.NotifyIcon = New System.Windows.Forms.NotifyIcon
	
	Private Enum ELabel
		ELTitle = 0
	End Enum
	
	
	Public Sub InitPlanning(ByVal strPlanningFile As String)
		Dim Planning As GTransmission.GPlanning
		Dim Line As GTransmission.GPlanningLine
		
		Planning = New GTransmission.GPlanning
		
		GoSystemTray()
		
		Planning.Init(strPlanningFile)
		
		' If the planning cannot be read, nothing is transmitted and the pending error is shown
		' and logged instead.
		If Planning.Read() Then
			'Treat the files in the planning
			For	Each Line In Planning.PlanningLines
				GGlobal.GTrans.DoTransmission(Line.strModel, Line.nDir, ETransMode.ETransModeNetwork, Line.CashDesks, Nothing)
			Next Line
		Else
			GGlobal.UI.DisplayErrorAndLog()
		End If
	End Sub
	
	Public Sub InitModel(ByVal strModel As String, ByVal nDir As Short, ByVal Mode As ETransMode, Optional ByVal CashStates As GCollectionGSCashState = Nothing)
		GoSystemTray()
		' No cash desk list is passed here, unlike InitPlanning; only the optional cash states
		' reach DoTransmission.
		GGlobal.GTrans.DoTransmission(strModel, nDir, Mode, Nothing, CashStates)
	End Sub
	
	Private Sub GoSystemTray()
		With NotifyIcon1
			.Icon = GGPLApplication_definst.GetApplicationIcon(GPLApplication.ApplicationEnum.APPLICATION_EXECUTE)
			.Visible = True
			' The tooltip text is the ELTitle entry of the batch message domain.
			.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDBatch, ELabel.ELTitle)
		End With
	End Sub
End Class
