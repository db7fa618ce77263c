Imports System.Reflection
Imports System.Windows.Forms
Imports GBasic
Imports GUITransmission
Imports GUITransmission.UpgradeSupport
Imports TD = GTransmission.GDeclaration

''' <summary>
''' Cash desk 02 as WorkstationFixture sets it up and chosen, with two of ANNA's shifts closed on the
''' first two days of this month; cash desk 01, its master for the accounting data, is reached through
''' the master's folder.
''' </summary>
Public Class ClosedShiftsFixture
    Inherits WorkstationFixture

    Public ReadOnly First As New Date(Today.Year, Today.Month, 1)

    Public Sub New()
        Try
            CloseTwoShiftsForTheMaster(First)
        Catch
            Dispose()
            Throw
        End Try
    End Sub
End Class

''' <summary>
''' Sending, accounting data, network: the cash-state window with its calendar. Each test runs in an
''' application domain of its own, with a ClosedShiftsFixture there: the program's libraries start
''' once in a domain, as once in the program's process, and WorkstationTests has its own workstation.
''' </summary>
Public Class AccountingDataCalendarTests
    Private Shared Sub InItsOwnDomain(ByVal test As Action)
        Dim domain As AppDomain = AppDomain.CreateDomain("AccountingDataCalendarTests", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            domain.SetData("test", test)
            domain.DoCallBack(AddressOf RunTest)
            If domain.GetData("failure") IsNot Nothing Then Assert.Fail(CStr(domain.GetData("failure")))
        Finally
            AppDomain.Unload(domain)
        End Try
    End Sub

    ''' <summary>In the test's domain: runs it, and keeps its failure as text (assertion exceptions don't cross domains).</summary>
    Private Shared Sub RunTest()
        Try
            DirectCast(AppDomain.CurrentDomain.GetData("test"), Action)()
        Catch ex As Exception
            AppDomain.CurrentDomain.SetData("failure", ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Opens the window from the main window's menu and runs act on it once shown, and onList on each
    ''' day's list that it opens (a window whose step fails is closed, and the failure thrown); message
    ''' boxes are answered OK.
    ''' </summary>
    Private Shared Sub Sending(ByVal act As Action(Of frmSendingAD), Optional ByVal onList As Action(Of frmDateTransmission) = Nothing)
        GGlobal.GTrans = New GTransGlobal
        Dim seen As New HashSet(Of Form), failure As Exception = Nothing
        Dim run As Action(Of Form, Action) = Sub(f, stepOn) f.BeginInvoke(New Action(Sub()
                                                                                          Try
                                                                                              stepOn()
                                                                                          Catch ex As Exception
                                                                                              failure = If(failure, ex)
                                                                                              f.Close()
                                                                                          End Try
                                                                                      End Sub))
        Using main As New frmTransmission, timer As New Timer With {.Interval = 200}
            GGlobal.MDIMainWindow = main
            AddHandler timer.Tick, Sub()
                                       For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible AndAlso Not seen.Contains(x)).ToArray()
                                           Dim window As frmSendingAD = TryCast(f, frmSendingAD), list As frmDateTransmission = TryCast(f, frmDateTransmission)
                                           If window IsNot Nothing Then seen.Add(f) : run(f, Sub() act(window))
                                           If list IsNot Nothing Then seen.Add(f) : run(f, Sub() onList(list))
                                       Next
                                   End Sub
            timer.Start()
            main.Show()
            WorkstationFixture.Answering(Sub() main.mnuADToNetwork_Click(Nothing, Nothing))
        End Using
        If failure IsNot Nothing Then Throw New InvalidOperationException("A step in the window failed", failure)
    End Sub

    ''' <summary>A click (or with clicks 2 a double click) on a day of the calendar, where it draws the day: under two bars of the font's height and 8, a row a week, Sunday first.</summary>
    Private Shared Sub ClickDay(ByVal calendar As Control, ByVal day As Date, ByVal clicks As Integer)
        Dim bar As Integer = calendar.Font.Height + 8, place As Integer = CInt(New Date(day.Year, day.Month, 1).DayOfWeek) + day.Day - 1
        Dim x As Integer = (place Mod 7) * (calendar.ClientSize.Width \ 7) + 4, y As Integer = 2 * bar + (place \ 7) * ((calendar.ClientSize.Height - 2 * bar) \ 6) + 4
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(calendar, {New MouseEventArgs(MouseButtons.Left, clicks, x, y, 0)})
    End Sub

    <Fact>
    Public Sub AChosenDaysShiftIsSentFromTheCalendar()
        InItsOwnDomain(AddressOf SendTheFirstDay)
    End Sub

    Private Shared Sub SendTheFirstDay()
        ' Select all is unticked; the first day is clicked, then double-clicked: its list opens, where
        ' its shift is ticked; Transmit sends that shift alone.
        Using site As New ClosedShiftsFixture
            Dim listed As Date
            Sending(Sub(window)
                        window.chkAllSelect.CheckState = CheckState.Unchecked
                        ClickDay(window.fpCalendar1, site.First, 1)
                        ClickDay(window.fpCalendar1, site.First, 2)
                        window.cmdTransmit.PerformClick()
                        window.Close()
                    End Sub,
                    Sub(list)
                        listed = list.AccountingDate.Value
                        list.List.CurrentCell = list.List.Rows(0).Cells(0)
                        list.List.Rows(0).Cells(0).Value = True
                        list.cmdClose.PerformClick()
                    End Sub)
            Assert.Equal(site.First, listed)
            Dim workTrans As String = Path.Combine(site.Root, "master", "WorkTrans")
            Assert.Equal({"1-CashState-01-2026-" & site.First.ToString("yyyyMMdd") & "-1-ANNA-M1-02-1.g7data"}, Directory.GetFiles(workTrans).Select(Function(f) Path.GetFileName(f)))
        End Using
    End Sub

    <Fact>
    Public Sub TheWindowOpensWithEveryCashStateToSendSelectedAndTransmitEnabled()
        InItsOwnDomain(AddressOf OpenTheWindow)
    End Sub

    Private Shared Sub OpenTheWindow()
        Using site As New ClosedShiftsFixture
            Dim transmit As Boolean
            Sending(Sub(window)
                        transmit = window.cmdTransmit.Enabled
                        window.Close()
                    End Sub)
            Assert.True(transmit)
            Assert.Equal(2, GGlobal.MSendAD.SCSs.Count)
            Assert.All(GGlobal.MSendAD.SCSs.Cast(Of GSale.GSCashState)(), Sub(cs) Assert.True(cs.Nick.Value))
        End Using
    End Sub
End Class
