' Initialises a chain of subsystems from a local ini file, then serves as the entry point that
' writes caller-supplied company codes, permissions and a window mode into the shared DallaBex
' global state before opening modal client, family, order, payment, limit and card forms. It also
' provides helpers for status labels, SQL turnover and client totals, keycard blocking status and
' per-screen remembered rows kept in CurRows. GWGCGlobal exposes one shared GSydeLor held in
' GWGCI, and Init on that instance must succeed before the forms or message lookups are used,
' since they rely on MMessage and the GGC connection.
#Region "Imports"

Imports GBasic.GGBasic

Imports GData.GDeclaration
Imports GData.GDGlobal
Imports GData.GCashier

Imports GCard.GCGlobal

Imports DallaBex.GGCGlobal
Imports DallaBex.GCollectionGClient
Imports DallaBex.DallaBex
Imports DallaBex.GDeclaration

Imports GUI.GUIGlobal

Imports GGCardSystem.GCSGlobal

Imports GSale.GDeclaration

Imports GWGCardSystem.GWGCSGlobal
Imports System.Runtime.InteropServices
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

#End Region
Public Class GSydeLor

#Region "Declarations"
    Public Config As GBasic.GConfig

    ''' <summary>
    ''' Holds one string per list or detail screen, keyed by the domain number as text. Init
    ''' rebuilds it, so ChangeCurRows and GetCurRows fail before the first Init.
    ''' </summary>
    Public CurRows As Collection ' Used for show list detail

    ''' <summary>
    ''' Overwritten from the AU argument by ShowClient (family branch), ShowOrderList,
    ''' ShowPayOrderList and ShowFamily.
    ''' </summary>
    Public AllowUpd As Boolean ' For list of client detail

    Public SCashier As GData.GCashier

    Public IsControlAllowed As Boolean

    ''' <summary>
    ''' Set by ConnectSD370 after its first connection and not reset in this class, so that
    ''' connection is attempted at most once per instance.
    ''' </summary>
    Public FirstConnect As Boolean

    ''' <summary>
    ''' Cached result of the company "SControlData" permission check in CardStatus; only meaningful
    ''' once bClassicalStatusAllowed is True.
    ''' </summary>
    Private bControlAllowed As Boolean

    ''' <summary>
    ''' Marks that CardStatus has already computed bControlAllowed, so the company lookup runs only
    ''' on the first call.
    ''' </summary>
    Private bClassicalStatusAllowed As Boolean

    ''' <summary>
    ''' Read back into ShowOrderList's ByRef argument of the same name after the order list returns.
    ''' </summary>
    Public WorderCode As String

    ''' <summary>
    ''' After Init or InitMMessage this holds the value read from the ini file joined onto G7Path,
    ''' and is what MMessage.Init opens.
    ''' </summary>
    Public MDataBaseName As String

    Delegate Sub DelegateDisplayStatus(ByVal msg As String)

    ''' <summary>
    ''' Replaced by every Show method that takes a delegate, so status text goes to whichever caller
    ''' opened a form most recently.
    ''' </summary>
    Friend FuncDisplayStatus As DelegateDisplayStatus
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Does nothing while no delegate has been supplied, so forms can report status even when
    ''' opened without a status bar.
    ''' </summary>
    Friend Sub DisplayStatusBar(ByVal msg As String)

        If Not FuncDisplayStatus Is Nothing Then

            Call FuncDisplayStatus(msg)
        End If
    End Sub

    ''' <summary>
    ''' Runs the whole set-up only while InitOk is False and returns True at once when it is already
    ''' set; each later step runs only if the previous one succeeded, so the first failure stops the
    ''' chain and becomes the result.
    ''' </summary>
    Function Init() As Boolean

        Dim SCurRow As String


        Init = True


        If Not InitOk Then
            Init = GBasicGBGlobal_definst.GB.Init(True)

            If Init Then

                ' The ini file is looked up under GLocalPath in its LocalIni folder, and Config
                ' must already exist, which the constructor ensures.
                Call Config.Init(GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.GLocalPath, "LocalIni\SydeLor.ini"))

            End If


            'Paramètrage
            If Init Then
                Init = Config.ReadString("Database", "Message", "", MDataBaseName, False)
                ' The path is joined even when the read failed; the failure is then reported just
                ' below and stops the chain.
                MDataBaseName = GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.G7Path, MDataBaseName)

                If Not Init Then
                    Call GBasicGBGlobal_definst.GB.ErrorInitMessage(MessageForInit(EInitMessages.EIMCannotInitFromIniFile) & " SydeLor.ini", Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
                End If


                If Init Then

                    Init = MMessage.Init(MDataBaseName)
                    If Not Init Then
                        Call GBasicGBGlobal_definst.GB.ErrorInitMessage(MessageForInit(EInitMessages.EIMessage) & " SydeLor", Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
                    End If
                End If

            End If

            ' Subsystems start in a fixed order: data, card, GUI, the two card systems, then the
            ' DallaBex client with its "GUIGClient" argument.
            If Init Then
                Init = GDataGDGlobal_definst.GD.Init
            End If

            If Init Then
                Init = GCardGCGlobal_definst.GC.Init
            End If

            If Init Then
                Init = GUIGUIGlobal_definst.GU.Init
            End If

            If Init Then
                Init = GGCardSystemGCSGlobal_definst.GGCS.Init
            End If

            If Init Then
                Init = GWGCardSystemGWGCSGlobal_definst.GWGCS.Init
            End If

            If Init Then
                Init = DallaBexGGCGlobal_definst.GGC.Init(False, "GUIGClient")
            End If

            ' And does not short-circuit, so IsConnected is read even after an earlier failure;
            ' success requires a live connection.
            Init = Init And DallaBexGGCGlobal_definst.GGC.IsConnected

            If Init Then
                ' Runs on the shared instance in GWGCI, not on Me, so IsControlAllowed is set
                ' there.
                GWGCI.ConnectControlDB()
            End If


            SCurRow = ""
            ' Every key is built as Trim(Str(value)); Str gives a positive number a leading space,
            ' so 3 becomes " 3" and then "3", the same form ChangeCurRows and GetCurRows build.
            CurRows = New Collection
            CurRows.Add(SCurRow, Trim(Str(ESydeLorDomain.EGWGCDfrmClientList)))
            CurRows.Add(SCurRow, Trim(Str(ESydeLorDomain.EGWGCDmdiClient)))
            CurRows.Add(SCurRow, Trim(Str(ESydeLorDomain.EGWGCDfrmOrderList)))
            CurRows.Add(SCurRow, Trim(Str(ESydeLorDomain.EGWGCDmdiOrder)))
            CurRows.Add(SCurRow, Trim(Str(ESydeLorDomain.EGWGCDfrmPaymentOrderList)))
            CurRows.Add(SCurRow, Trim(Str(ESydeLorDomain.EGWGCDmdiPaymentOrder)))
            CurRows.Add(SCurRow, Trim(Str(ESydeLorDomain.EGWGCDfrmFamilyList)))
            CurRows.Add(SCurRow, Trim(Str(ESydeLorDomain.EGWGCDmdiFamily)))

            ' This is set only when Init succeeded, so a failed call runs the whole block again
            ' on the next call.
            InitOk = Init

        End If

    End Function

    ''' <summary>
    ''' Closes the database connections of the card, control, card system and DallaBex client
    ''' subsystems.
    ''' </summary>
    Sub DisconnectAll()

        Call GCardGCGlobal_definst.GC.DisconnectDB()
        Call GSDControlGSDGlobal_definst.GGSDC.DisconnectDB()

        Call GGCardSystemGCSGlobal_definst.GGCS.DisconnectDB()
        Call DallaBexGGCGlobal_definst.GGC.DisconnectDB()

    End Sub

    ''' <summary>
    ''' Repeats only the message-database step of Init, without the InitOk guard, and returns False
    ''' if either the ini read or MMessage.Init fails.
    ''' </summary>
    Function InitMMessage() As Boolean

        Dim bInit As Boolean

        bInit = Config.ReadString("Database", "Message", "", MDataBaseName, False)
        MDataBaseName = GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.G7Path, MDataBaseName)

        If Not bInit Then
            Call GBasicGBGlobal_definst.GB.ErrorInitMessage(MessageForInit(EInitMessages.EIMCannotInitFromIniFile) & " SydeLor.ini", Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End If


        If bInit Then
            bInit = MMessage.Init(MDataBaseName)
            If Not bInit Then
                Call GBasicGBGlobal_definst.GB.ErrorInitMessage(MessageForInit(EInitMessages.EIMessage) & " SydeLor", Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
            End If
        End If
        InitMMessage = bInit

    End Function

    ''' <summary>
    ''' Hands both lists to the multi-badge form before showing it modally; the form is disposed
    ''' once it closes.
    ''' </summary>
    Sub ShowCreateMultiCards(ByRef InList As Collection, ByRef OutList As Collection)

        Dim f As New frmBadgeUpdateMulti

        Call f.Init(InList, OutList)

        Call f.ShowDialog()
        Call f.Dispose()

    End Sub

    ''' <summary>
    ''' Copies the caller's company, CDM code, permissions, mode and operation into global state
    ''' before any form opens, because the forms read those globals rather than arguments.
    ''' </summary>
    Sub ShowClient(ByVal DisplayStatus As DelegateDisplayStatus _
                  , ByRef CC As GBasic.GBString _
                  , ByRef AU As Boolean _
                  , ByRef AUL As Boolean _
                  , ByRef AUB As Boolean _
                  , ByRef AUD As Boolean _
                  , ByRef AUC As Boolean _
                  , ByRef AllowCreate As Boolean _
                  , ByRef CDM As GBasic.GBString _
                  , ByRef Mode As DallaBex.GDeclaration.ECallMode _
                  , Optional ByRef LastOpe As GSale.GSOperation = Nothing _
                  , Optional ByVal DefaultValue As String = "" _
                  , Optional ByVal Display As Boolean = True _
                  , Optional ByVal UseOfFamily As Int16 = 0 _
                  , Optional ByRef SelectedMilesAccountOwnerCode As String = Nothing)

        DallaBexGGCGlobal_definst.GGC.OpenOrder = True
        DallaBexGGCGlobal_definst.GGC.OpenPay = True

        DallaBexGGCGlobal_definst.GGC.CompanyCode.Value = CC.Value

        DallaBexGGCGlobal_definst.GGC.CDMCode.Value = CDM.Value

        DallaBexGGCGlobal_definst.GGC.AllowUpd = AU
        DallaBexGGCGlobal_definst.GGC.AllowUpdLoyalty = AUL
        DallaBexGGCGlobal_definst.GGC.AllowBlock = AUB
        DallaBexGGCGlobal_definst.GGC.AllowDelete = AUD
        DallaBexGGCGlobal_definst.GGC.AllowClone = AUC
        DallaBexGGCGlobal_definst.GGC.AllowCreate = AllowCreate

        ' WindowMode is module-level, so it stays in force after this call and is what the
        ' miles-owner check below and ClearGlobalObjects test.
        WindowMode = Mode

        Me.FuncDisplayStatus = DisplayStatus
        ' The operation applies only while the dialogs below are open; it is cleared at the end of
        ' this method on every path.
        DallaBexGGCGlobal_definst.GGC.LastOperation = LastOpe

        If Display Then
            If DallaBexGGCGlobal_definst.GGC.TestConnection(True) Then
                ' Zero selects the client list; any other value opens the family list instead.
                If UseOfFamily = 0 Then
                    Dim FClientList As New frmClientList
                    FClientList.DefaultValue = DefaultValue

                    Call FClientList.ShowDialog()

                    ' The miles owner's selection is the only mode that returns an owner code, and an
                    ' empty selection leaves the caller's value unchanged.
                    If WindowMode = DallaBex.GDeclaration.ECallMode.ECMMilesAccountOwnerSelection AndAlso Not String.IsNullOrEmpty(FClientList.SelectedMilesAccountOwnerCode) Then
                        SelectedMilesAccountOwnerCode = FClientList.SelectedMilesAccountOwnerCode
                    End If

                    Call FClientList.Dispose()
                    FClientList = Nothing
                Else
                    ' With no current family, or when the operation is a shop trade, the family
                    ' list opens on the caller's DefaultValue without the family detail window.
                    If DallaBexGGCGlobal_definst.GGC.Family Is Nothing OrElse (DallaBexGGCGlobal_definst.GGC.LastOperation IsNot Nothing AndAlso DallaBexGGCGlobal_definst.GGC.LastOperation.OperationType = GSale.GDeclaration.EOperation.ESDRECShopTrade) Then

                        Dim FFamilyList As New frmFamilyList
                        AllowUpd = AU
                        FFamilyList.DefaultValue = DefaultValue
                        FFamilyList.bShowMdiFamily = False
                        Call FFamilyList.ShowDialog()
                        Call FFamilyList.Dispose()
                    Else
                        ' Otherwise the list is positioned on the current family's code and
                        ' bShowMdiFamily asks it to show that family's detail.
                        Dim FFamilyList As New frmFamilyList
                        AllowUpd = AU
                        FFamilyList.DefaultValue = DallaBexGGCGlobal_definst.GGC.Family.Code.Value
                        FFamilyList.bShowMdiFamily = True
                        Call FFamilyList.ShowDialog()
                        Call FFamilyList.Dispose()
                    End If

                End If
            End If
        Else
            ' Without display, a new-client window opens only when creation is allowed and the
            ' connection test passes; otherwise nothing is shown.
            If AllowCreate Then

                If DallaBexGGCGlobal_definst.GGC.TestConnection(True) Then
                    Dim newFrm As New mdiClient
                    ' The code is only computed here; LastClientCode is not advanced by this
                    ' method.
                    newFrm.CliCode.Value = GetNewCodeClient
                    newFrm.Create = True
                    newFrm.ShowDialog()
                    newFrm.Dispose()
                End If
            End If
        End If

        DallaBexGGCGlobal_definst.GGC.LastOperation = Nothing

    End Sub

    ''' <summary>
    ''' Pads the cash desk code to at least two digits and LastClientCode plus one to at least
    ''' seven, without truncating wider values; desk 5 with last code 41 gives "05" and "0000042",
    ''' so "050000042".
    ''' </summary>
    Private Function GetNewCodeClient() As String
        GetNewCodeClient = VB6.Format(DallaBexGGCGlobal_definst.GGC.CashDeskCode.Value, "0#") & VB6.Format((DallaBexGGCGlobal_definst.GGC.LastClientCode + 1), "000000#")
    End Function

    ''' <summary>
    ''' Opens one client's detail window directly, with OpenClient True and OpenOrder False only
    ''' while the dialog is open; AllowCreate is left as it was.
    ''' </summary>
    Sub ShowFormClient(ByRef CC As GBasic.GBString _
                  , ByRef AU As Boolean _
                  , ByRef AUL As Boolean _
                  , ByRef AUB As Boolean _
                  , ByRef AUD As Boolean _
                  , ByRef AUC As Boolean _
                  , ByRef ClientCode As GBasic.GBString _
                  , Optional ByRef NumBadge As String = "")

        DallaBexGGCGlobal_definst.GGC.CompanyCode.Value = CC.Value

        DallaBexGGCGlobal_definst.GGC.OpenClient = True
        DallaBexGGCGlobal_definst.GGC.OpenOrder = False

        DallaBexGGCGlobal_definst.GGC.AllowUpd = AU
        DallaBexGGCGlobal_definst.GGC.AllowUpdLoyalty = AUL
        DallaBexGGCGlobal_definst.GGC.AllowBlock = AUB
        DallaBexGGCGlobal_definst.GGC.AllowDelete = AUD
        DallaBexGGCGlobal_definst.GGC.AllowClone = AUC

        WindowMode = DallaBex.GDeclaration.ECallMode.ECMClient

        Dim newFrm As New mdiClient
        newFrm.CliCode.Value = ClientCode.Value
        newFrm.CurrentNumBadge = NumBadge
        newFrm.ShowDialog()
        newFrm.Dispose()

        DallaBexGGCGlobal_definst.GGC.OpenClient = False

    End Sub

    ''' <summary>
    ''' Does nothing when the connection test fails, so neither the globals nor the caller's
    ''' WorderCode change in that case.
    ''' </summary>
    Sub ShowOrderList(ByVal DisplayStatus As DelegateDisplayStatus _
                      , ByRef Mode As DallaBex.GDeclaration.ECallMode _
                      , ByRef CC As GBasic.GBString _
                      , ByRef CDM As GBasic.GBString _
                      , ByRef Cashier As GData.GCashier _
                      , ByRef AU As Boolean _
                      , ByRef WorderCode As String _
                      , ByRef PrintEnabled As Boolean)

        If DallaBexGGCGlobal_definst.GGC.TestConnection(True) Then
            DallaBexGGCGlobal_definst.GGC.OpenOrder = False

            Me.FuncDisplayStatus = DisplayStatus

            DallaBexGGCGlobal_definst.GGC.CompanyCode.Value = CC.Value
            DallaBexGGCGlobal_definst.GGC.CDMCode.Value = CDM.Value
            SCashier = Cashier

            AllowUpd = AU


            WindowMode = Mode

            OrderPrintEnabled = PrintEnabled

            Call ShowFormOrderListWithCode(Nothing, "")
            ' The ByRef parameter shadows the field, so Me is needed: the caller receives whatever
            ' order code the field holds when the list returns.
            WorderCode = Me.WorderCode

        End If

    End Sub

    ''' <summary>
    ''' Same set-up as ShowOrderList, but OpenOrder and the print flag are left unchanged and no
    ''' order code is returned.
    ''' </summary>
    Sub ShowPayOrderList(ByVal DisplayStatus As DelegateDisplayStatus _
                         , ByRef Mode As DallaBex.GDeclaration.ECallMode _
                         , ByRef CC As GBasic.GBString _
                         , ByRef CDM As GBasic.GBString _
                         , ByRef Cashier As GData.GCashier _
                         , ByRef AU As Boolean)


        If DallaBexGGCGlobal_definst.GGC.TestConnection(True) Then

            Me.FuncDisplayStatus = DisplayStatus

            DallaBexGGCGlobal_definst.GGC.CompanyCode.Value = CC.Value
            DallaBexGGCGlobal_definst.GGC.CDMCode.Value = CDM.Value
            SCashier = Cashier

            AllowUpd = AU


            WindowMode = Mode

            Call ShowFormPaymentOrderListWithCode(Nothing, "")

        End If
    End Sub

    ''' <summary>
    ''' Passes the client collection to the archive form, which is shown modally and then disposed.
    ''' </summary>
    Sub ShowArchiveOrder(ByVal Clients As DallaBex.GCollectionGClient)

        Dim newFrm As New frmArchiveOrder
        newFrm.myClients = Clients
        Call newFrm.ShowDialog()
        Call newFrm.Dispose()

    End Sub

    ''' <summary>
    ''' Unlike ShowClient, this opens the family list with no connection test and no default value.
    ''' </summary>
    Sub ShowFamily(ByVal DisplayStatus As DelegateDisplayStatus _
                  , ByRef Mode As DallaBex.GDeclaration.ECallMode _
                  , ByRef CC As GBasic.GBString _
                  , ByRef Cashier As GData.GCashier _
                  , ByRef AU As Boolean)

        Me.FuncDisplayStatus = DisplayStatus

        DallaBexGGCGlobal_definst.GGC.CompanyCode.Value = CC.Value
        SCashier = Cashier

        AllowUpd = AU

        WindowMode = Mode


        Dim FFamilyList As New frmFamilyList

        Call FFamilyList.ShowDialog()
        Call FFamilyList.Dispose()

    End Sub

    ''' <summary>
    ''' Initialises the database commute form with the company code, then shows it modally.
    ''' </summary>
    Sub ShowCommuteDB(ByRef CompanyCode As GBasic.GBString)

        Dim FmultiCommut2 As New frmCommuteDB
        Call FmultiCommut2.Init(CompanyCode)
        Call FmultiCommut2.ShowDialog()
        Call FmultiCommut2.Dispose()

    End Sub

    ''' <summary>
    ''' CriteriaType is module-level and set before the list opens, so the list works on that
    ''' criteria type.
    ''' </summary>
    Sub ShowLimitList(ByRef CC As GBasic.GBString _
                      , ByRef AU As Boolean _
                      , ByRef CT As DallaBex.GDeclaration.ERefCriteriaType)
        DallaBexGGCGlobal_definst.GGC.CompanyCode.Value = CC.Value


        CriteriaType = CT
        Dim FLimitList As New frmLimitList
        frmLimitList.AllowUpd = AU

        Call FLimitList.ShowDialog()

        Call FLimitList.Dispose()

    End Sub

    ''' <summary>
    ''' The limit is passed to the form before it opens; any edits happen on that same object.
    ''' </summary>
    Sub ShowLimit(ByRef Limit As DallaBex.GLimit)
        Dim FLimit As New frmLimit
        FLimit.Limit = Limit
        Call FLimit.ShowDialog()
        Call FLimit.Dispose()

    End Sub

    ''' <summary>
    ''' Same pattern as ShowLimit, for a limit criteria object.
    ''' </summary>
    Sub ShowLimitCriteria(ByRef LimitCriteria As DallaBex.GLimitCriteria)
        Dim FLimitCriteria As New frmLimitCriteria
        FLimitCriteria.LimitCriteria = LimitCriteria
        Call FLimitCriteria.ShowDialog()
        Call FLimitCriteria.Dispose()

    End Sub

    ''' <summary>
    ''' The web login object is given to the form's constructor rather than set as a property.
    ''' </summary>
    Sub ShowWebLogin(ByRef webLog As DallaBex.GWebLogin)
        Dim FwebLogin As frmWebLogin = New frmWebLogin(webLog)
        Call FwebLogin.ShowDialog()
        Call FwebLogin.Dispose()

    End Sub

    ''' <summary>
    ''' A Collection item cannot be replaced in place, so the entry is removed and re-added under
    ''' the same key; a key missing from CurRows makes Remove throw.
    ''' </summary>
    Sub ChangeCurRows(ByRef Key As Short, ByRef v As String)

        CurRows.Remove(Trim(Str(Key)))
        CurRows.Add(v, Trim(Str(Key)))

    End Sub

    ''' <summary>
    ''' Throws when the key was never added, so only the eight domains registered in Init can be
    ''' read.
    ''' </summary>
    Function GetCurRows(ByRef Key As Short) As String
        GetCurRows = CurRows.Item(Trim(Str(Key)))
    End Function

    ''' <summary>
    ''' A row count of zero or less clears the saved value, so an empty list never keeps a stale
    ''' row.
    ''' </summary>
    Sub SaveCurRows(ByRef Key As Short, ByRef nbr As Integer, ByRef v As String)

        If nbr > 0 Then
            Call ChangeCurRows(Key, v)
        Else
            Call ChangeCurRows(Key, "")
        End If

    End Sub

    ''' <summary>
    ''' Maps a combo index to a SQL comparison: 0 "&lt;", 1 "&lt;=", 2 "&gt;", 3 "&gt;=", 4 "=", 5
    ''' "&lt;&gt;"; any other index falls back to "=", the same as 4.
    ''' </summary>
    Function CriteriaChoiced(ByRef boundtext As Short) As String

        Select Case boundtext
            Case 0
                CriteriaChoiced = "<"
            Case 1
                CriteriaChoiced = "<="
            Case 2
                CriteriaChoiced = ">"
            Case 3
                CriteriaChoiced = ">="
            Case 4
                CriteriaChoiced = "="
            Case 5
                CriteriaChoiced = "<>"
            Case Else
                CriteriaChoiced = "="
        End Select

    End Function

    ''' <summary>
    ''' Any exception from CDate, including a string it cannot parse under the current culture,
    ''' yields False.
    ''' </summary>
    Function StringIsDate(ByRef s As String) As Boolean
        Try
            Dim dtTest As Date = CDate(s)
        Catch ex As Exception
            StringIsDate = False
            Exit Function
        End Try

        StringIsDate = True

    End Function

    ''' <summary>
    ''' Reloads message list 2 on each call and takes items 1 to 4 for current, edit, archive and
    ''' cancel; any other status gives an empty label.
    ''' </summary>
    Function OrderStatusLabel(ByRef InternalStatus As DallaBex.GDeclaration.EOrderWorkTable) As String
        Dim MCOrderS As GBasic.GCollectionGMessage = New GBasic.GCollectionGMessage

        Call MMessage.GetList(2, MCOrderS)

        Select Case InternalStatus
            Case DallaBex.GDeclaration.EOrderWorkTable.EOWTCurrent
                OrderStatusLabel = MCOrderS(1).Message
            Case DallaBex.GDeclaration.EOrderWorkTable.EOWTEdit
                OrderStatusLabel = MCOrderS(2).Message
            Case DallaBex.GDeclaration.EOrderWorkTable.EOWTArchive
                OrderStatusLabel = MCOrderS(3).Message
            Case DallaBex.GDeclaration.EOrderWorkTable.EOWTCancel
                OrderStatusLabel = MCOrderS(4).Message
            Case Else
                OrderStatusLabel = String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Same scheme as OrderStatusLabel, using message list 7 for current, encashed, archived and
    ''' cancelled payment orders.
    ''' </summary>
    Function PayStatusLabel(ByRef InternalStatus As DallaBex.GDeclaration.EPaymentOrderWorkTable) As String
        Dim MCPayS As GBasic.GCollectionGMessage = New GBasic.GCollectionGMessage

        Call MMessage.GetList(7, MCPayS)

        Select Case InternalStatus
            Case DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTCurrent
                PayStatusLabel = MCPayS(1).Message
            Case DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTEncash
                PayStatusLabel = MCPayS(2).Message
            Case DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTArchive
                PayStatusLabel = MCPayS(3).Message
            Case DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTCancel
                PayStatusLabel = MCPayS(4).Message
            Case Else
                PayStatusLabel = String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Builds a SUM query over the table chosen by Table and Status, appends the caller's clause
    ''' and returns the total formatted in the main currency, or zero formatted when nothing is
    ''' summed.
    ''' </summary>
    Function UpdateTurnover(ByRef Table As GDeclaration.EWorkTable, ByRef Status As Integer, ByRef WhereClause As String,
                            Optional ByVal LimitOnOperation As Boolean = False) As String
        Dim Req As String = ""
        Dim rds As GBasic.GMDBResultSet = Nothing
        Dim NbCol As Integer
        Dim Turnover As GBasic.GBDouble = New GBasic.GBDouble

        Select Case Table
            Case GDeclaration.EWorkTable.EWTOrder
                Dim Os As DallaBex.GDeclaration.EOrderWorkTable = Status
                Req = "SELECT SUM(TotalAmount) AS Turnover"
                Req = Req & " FROM " & DallaBexGGCGlobal_definst.GGC.GetOrderTableName(Os) & " AS O,Client AS C"
                ' Adds the sale-order table as SO to the FROM list; any join condition must come
                ' from WhereClause.
                If LimitOnOperation Then
                    Req = Req & ", " & DallaBexGGCGlobal_definst.GGC.GetSaleOrderTableName(Os) & " AS SO"
                End If
            Case GDeclaration.EWorkTable.EWTPayment
                Dim Ps As DallaBex.GDeclaration.EPaymentOrderWorkTable = Status
                Req = "SELECT SUM(Amount) AS Turnover"
                Req = Req & " FROM " & DallaBexGGCGlobal_definst.GGC.GetPaymentTableName(Ps) & " AS P,Client AS C"
        End Select
        ' Appended verbatim, so it must start with its own leading space and WHERE keyword and
        ' supply the O-C or P-C join conditions.
        Req = Req & WhereClause
        ' Boolean And Integer is bitwise: success gives -1 and -1 And 1 is 1, so the test holds; a
        ' failed query gives 0, leaving Turnover at zero.
        If DallaBexGGCGlobal_definst.GGC.ExecuteQueryWithResult(Req, rds, NbCol) And NbCol Then
            If Not IsDBNull(rds.rdoColumns("Turnover").Value) Then
                If Not rds.rdoColumns("Turnover").Value = 0 Then
                    Turnover.Value = rds.rdoColumns("Turnover").Value
                End If
            End If
        End If
        ' A NULL sum, as when no rows match, leaves Turnover at zero, so zero is formatted.
        UpdateTurnover = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrency(Turnover.Value, True)
        If Not rds Is Nothing Then
            rds.Close()
        End If
    End Function

    ''' <summary>
    ''' Returns EBValid only for an empty number; when control is not allowed every number gives
    ''' EBBlock, and otherwise a non-empty one gives EBCtrlBlock if the keycard check reports it
    ''' blocked and EBBlock in all other cases.
    ''' </summary>
    Function CardStatus(ByRef NumCard As String) As GDeclaration.EBlocking
        Dim p As Integer
        Dim Blocker As Boolean

        ' Computed once per instance with the company code current at that first call; if the
        ' company is not found, control stays allowed.
        If Not bClassicalStatusAllowed Then
            bClassicalStatusAllowed = True
            bControlAllowed = True
            Dim Company As GData.GCompany = New GData.GCompany
            If GDataGDGlobal_definst.GD.FindCompany(DallaBexGGCGlobal_definst.GGC.CompanyCode, Company) Then
                bControlAllowed = Company.Allow("SControlData")
            End If

        End If
        If Not bControlAllowed Then
            CardStatus = GDeclaration.EBlocking.EBBlock
            Return CardStatus
        End If
        Blocker = False

        CardStatus = GDeclaration.EBlocking.EBValid
        If NumCard <> "" Then

            ' Connects at most once per instance, so a later company code does not reconnect.
            Call Me.ConnectSD370(DallaBexGGCGlobal_definst.GGC.CompanyCode.Value)

            If GSDControlGSDGlobal_definst.GGSD370.IsConnected Then

                ' The number is split at the first dash, each side trimmed: "12 - 3456" gives chid
                ' "12" and serial "3456"; without a dash no check is made.
                p = InStr(NumCard, "-")
                If p <> 0 Then

                    Dim CurCard As GSDControl.GACSkiBlockKeycard = New GSDControl.GACSkiBlockKeycard
                    With CurCard
                        .SDChid = Trim(Left(NumCard, p - 1))
                        .SDSerialNumber.Value = Trim(Mid(NumCard, p + 1, Len(NumCard)))
                    End With
                    Blocker = CurCard.IsKeycardBlocked
                End If
            End If

            If Blocker Then
                CardStatus = GDeclaration.EBlocking.EBCtrlBlock
            Else
                CardStatus = GDeclaration.EBlocking.EBBlock
            End If
        End If
        Return CardStatus
    End Function

    ''' <summary>
    ''' Records whether the control subsystem initialised; Init calls this on the shared instance
    ''' once the DallaBex connection is up.
    ''' </summary>
    Sub ConnectControlDB()
        IsControlAllowed = GSDControlGSDGlobal_definst.GGSDC.Init
    End Sub


    ''' <summary>
    ''' Connects only when control is enabled and this instance has not connected yet; later calls,
    ''' whatever the company code, do nothing.
    ''' </summary>
    Sub ConnectSD370(ByVal CompanyCode As String)
        If GSDControlGSDGlobal_definst.GGSDC.bSDControl AndAlso Not FirstConnect Then
            GSDControl.GAccessControl.CurrentAccessControl.Connect(CompanyCode)
            FirstConnect = True
        End If
    End Sub

    ''' <summary>
    ''' Counts the company's clients into the module-level nbTotalClient.
    ''' </summary>
    Sub CalculateTotalClient(ByRef CompanyCode As GBasic.GBString)
        Dim Req As String
        Dim rds As GBasic.GMDBResultSet = Nothing
        Dim NbCol As Integer

        Req = "SELECT COUNT(*) AS TotalClient FROM Client WHERE CompanyCode" & CompanyCode.VBtoSQLEgal

        ' On failure, NULL or zero, nbTotalClient stays at zero.
        nbTotalClient = 0
        ' The same Boolean-and-Integer test as UpdateTurnover: true only when the query succeeded
        ' and the column count is non-zero.
        If DallaBexGGCGlobal_definst.GGC.ExecuteQueryWithResult(Req, rds, NbCol) And NbCol Then
            If Not IsDBNull(rds.rdoColumns("TotalClient").Value) Then
                If Not rds.rdoColumns("TotalClient").Value = 0 Then
                    nbTotalClient = rds.rdoColumns("TotalClient").Value
                End If
            End If
        End If

        If Not rds Is Nothing Then
            rds.Close()
        End If

    End Sub

    ''' <summary>
    ''' Clears the global client, order and payment order only when WindowMode is zero; in any other
    ''' mode they are kept.
    ''' </summary>
    Sub ClearGlobalObjects()

        If WindowMode = 0 Then

            DallaBexGGCGlobal_definst.GGC.Client = Nothing
            DallaBexGGCGlobal_definst.GGC.Order = Nothing
            DallaBexGGCGlobal_definst.GGC.PayOrder = Nothing
        End If
    End Sub

#End Region

#Region "Class_Initialize, Class_Terminate"
    ''' <summary>
    ''' MMessage and Config must exist before Init reads the ini file and opens the message
    ''' database; MMessage, MHelp, dStart and dEnd are module-level, so each new instance replaces
    ''' the shared ones.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        MMessage = New GBasic.GMMessage
        Config = New GBasic.GConfig

        SCashier = New GData.GCashier
        MHelp = New GBasic.GMHelp

        dStart = New GBasic.GBDate
        dEnd = New GBasic.GBDate
    End Sub

    Public Sub New()
        Class_Initialize_Renamed()
    End Sub
#End Region

End Class

''' <summary>
''' Gives access to the one shared GSydeLor kept in GWGCI.
''' </summary>
Public Class GWGCGlobal

    Public ReadOnly Property GWGC() As GSydeLor
        Get
            Return GWGCI
        End Get
    End Property

#Region "Class_Initialize, Class_Terminate"
    Private Sub Class_Initialize_Renamed()
        ' Only the first construction creates the instance and clears InitOk, so Init on that new
        ' instance runs its full set-up; later constructions reuse it unchanged.
        If GWGCI Is Nothing Then
            GWGCI = New GSydeLor

            InitOk = False
        End If

    End Sub
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub
#End Region
End Class
