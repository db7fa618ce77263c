''' <summary>
''' Edits one limit and its list of criteria, either creating a new one or changing an existing one.
''' The choice depends on whether Limit.Code is empty when the form loads. The criteria live in
''' Limit.CriteriaList, which is 1-based, and are mirrored row by row into XTab, which is 0-based
''' and bound to the List grid. nbList keeps the two sizes equal across add, delete and load. OK
''' saves everything in one transaction: it writes the limit, deletes all of its stored criteria,
''' then re-adds each criterion in the list. Modify records unsaved edits so closing can ask for
''' confirmation.
''' </summary>
Friend Class frmLimit
    Inherits System.Windows.Forms.Form
    '--------------------------------------------------------------------------------
    'Description : -Gestion des limites
    '--------------------------------------------------------------------------------
    'Ecran associé : YLM
    '--------------------------------------------------------------------------------

    Public Limit As DallaBex.GLimit
    ' Grille pour le Tableau : CriteriaList
    Private XTab As New GUI.GXArray
    ''' <summary>
    ''' Current number of criteria rows, kept equal to XTab.NumberOfRows and to
    ''' Limit.CriteriaList.Count; zero disables Delete and Open in UpdateContext.
    ''' </summary>
    Private nbList As Short

    ' Colonne
    Const CCRITERIA As Short = 0
    ''' <summary>
    ''' The comparison column holds the integer comparison code; InitGrid gives it value items so
    ''' the grid shows a text for each code.
    ''' </summary>
    Const CCOMPARISON As Short = 1
    Const CVAL As Short = 2
    ''' <summary>
    ''' Column count passed to XTab.AddColumn on load; must cover the highest column index used.
    ''' </summary>
    Const NBCOL As Short = 3

    ''' <summary>
    ''' Set on load when Limit.Code is empty; it selects AddNew rather than Update in cmdOK and
    ''' makes the code field mandatory in UpdateContext.
    ''' </summary>
    Dim GCreate As Boolean                    ' Creation ou Modification Profil
    ''' <summary>
    ''' Set by any edit, and reset at the end of load and after a successful save, so only unsaved
    ''' user changes trigger the close prompt.
    ''' </summary>
    Dim Modify As Boolean                     ' Données modifiées
    ''' <summary>
    ''' Copied from frmLimitList on load; when False, UpdateContext disables every editing control
    ''' and InitGrid greys the grid.
    ''' </summary>
    Public AllowUpd As Boolean                      ' Test Mise à jour

    ''' <summary>
    ''' Message numbers inside message group 35, used by LoadMessage for the captions; each value
    ''' must match an entry of that group.
    ''' </summary>
    Private Enum EfrmExport
        ETitleClient = 0

        EfraIdentification = 1
        ElblCode = 2
        ElblLabel = 3
        ENew = 4
        EcmdAdd = 5
        EcmdDelete = 6
        ECCriteria = 7
        ECVal = 8
        EcmdOK = 9
        EcmdCancel = 10
        EcmdOpen = 11
        EmsgComment = 12
        ETitleOrder = 13
        ETitlePaymentOrder = 14
    End Enum

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' A criteria type outside the three cases leaves S empty, so the title then begins with " - ".
    ''' </summary>
    Private Sub LoadMessage()
        Dim S As String = ""
        Select Case GGlobal.CriteriaType
            Case DallaBex.GDeclaration.ERefCriteriaType.ERCTClient
                S = GGlobal.MMessage.FindMessage(35, EfrmExport.ETitleClient)
            Case DallaBex.GDeclaration.ERefCriteriaType.ERCTOrder
                S = GGlobal.MMessage.FindMessage(35, EfrmExport.ETitleOrder)
            Case DallaBex.GDeclaration.ERefCriteriaType.ERCTPaymentOrder
                S = GGlobal.MMessage.FindMessage(35, EfrmExport.ETitlePaymentOrder)
        End Select
        ' For an existing limit with code X the title reads "<type title> - X"; in creation mode
        ' the "new" message replaces the code.
        Me.Text = S & " - " & _
            IIf(Limit.Code.Value = "", GGlobal.MMessage.FindMessage(35, EfrmExport.ENew), Limit.Code.Value)

        fraIdentification.Text = GGlobal.MMessage.FindMessage(35, EfrmExport.EfraIdentification)
        lblCode.Text = GGlobal.MMessage.FindMessage(35, EfrmExport.ElblCode)
        lblLabel.Text = GGlobal.MMessage.FindMessage(35, EfrmExport.ElblLabel)
        cmdAdd.Text = GGlobal.MMessage.FindMessage(35, EfrmExport.EcmdAdd)
        cmdDelete.Text = GGlobal.MMessage.FindMessage(35, EfrmExport.EcmdDelete)

        ' Only the criteria and value columns get captions here; the comparison column keeps its
        ' existing caption.
        List.Columns.Item(CCRITERIA).Caption = GGlobal.MMessage.FindMessage(35, EfrmExport.ECCriteria)
        List.Columns.Item(CVAL).Caption = GGlobal.MMessage.FindMessage(35, EfrmExport.ECVal)

        cmdOK.Text = GGlobal.MMessage.FindMessage(35, EfrmExport.EcmdOK)
        cmdCancel.Text = GGlobal.MMessage.FindMessage(35, EfrmExport.EcmdCancel)
        cmdOpen.Text = GGlobal.MMessage.FindMessage(35, EfrmExport.EcmdOpen)
        lblComment.Text = GGlobal.MMessage.FindMessage(35, EfrmExport.EmsgComment)
    End Sub

    ''' <summary>
    ''' The grid Bookmark is 0-based and CriteriaList is 1-based, hence the +1. The dialog edits the
    ''' criterion in place, and the row is redrawn only when the criterion reports Modified.
    ''' </summary>
    Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
        ' Modification d'un critere (choix des valeurs correspondantes)
        '--------------------------------------------------------------
        If nbList > 0 Then
            GGlobal.GWGCI.ShowLimitCriteria(Limit.CriteriaList(List.Bookmark + 1))
            If Limit.CriteriaList(List.Bookmark + 1).Modified Then
                FillGridLine(List.Bookmark)
                List.Refresh()
                Modify = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The prompt appears only when there are unsaved edits and updates are allowed; answering No
    ''' cancels the close. cmdOK clears Modify before closing, so a saved form closes without
    ''' asking.
    ''' </summary>
    Private Sub frmLimit_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim l As Short
        If Modify And AllowUpd Then
            l = GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.eErrMsg, GGlobal.MMessage.FindMessage(ESydeLorDomain.EGWGCDfrmLimit, 3))
            If l = MsgBoxResult.No Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Removes the selected criterion from both CriteriaList (index i+1) and XTab (row i). nbList
    ''' is decremented first so the later checks see the new count.
    ''' </summary>
    Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        ' Suppression d'un critere
        '-------------------------

        On Error GoTo L0

        Dim i As Short

        ' 0-based grid row of the current selection.
        i = List.Bookmark
        nbList = nbList - 1
        ' A pending grid edit is committed only if rows remain after the deletion.
        If nbList <> 0 Then
            List.Update()
        End If
        Limit.CriteriaList.Remove(i + 1)
        XTab.RemoveRowAt(i)
        ' Selection moves to the previous row: deleting row 2 of 3 selects row 1, while deleting
        ' row 0 keeps row 0.
        If nbList > 0 Then
            If i > 0 Then
                List.Bookmark = i - 1
            Else
                List.Bookmark = 0
            End If
        End If
        List.Refresh()

        Modify = True
        UpdateContext()
' The error handler jumps here, skipping any remaining steps of the deletion.
L0:
    End Sub

    ''' <summary>
    ''' Builds a new criterion whose default kind depends on the limit's criteria type, then lets
    ''' the user fill it in through the dialog. It is kept only if the dialog leaves a non-empty
    ''' CompanyCode on it.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
        ' Ajout d'un critere
        '--------------------

        Dim Criteria As DallaBex.GLimitCriteria

        Criteria = New DallaBex.GLimitCriteria()

        ' Uses Limit.CriteriaTypeCode, which load sets in creation mode; any other type leaves
        ' Criteria and RefCriteria at their defaults before the dialog.
        Select Case Limit.CriteriaTypeCode
            Case DallaBex.GDeclaration.ERefCriteriaType.ERCTClient
                Criteria.Criteria = DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAClientCode
                Criteria.RefCriteria = New DallaBex.GRefCriteria()
                Criteria.RefCriteria.Find(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAClientCode)
            Case DallaBex.GDeclaration.ERefCriteriaType.ERCTOrder
                Criteria.Criteria = DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAOrderAmount
                Criteria.RefCriteria = New DallaBex.GRefCriteria()
                Criteria.RefCriteria.Find(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAOrderAmount)
            Case DallaBex.GDeclaration.ERefCriteriaType.ERCTPaymentOrder
                Criteria.Criteria = DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAPayOrderCode
                Criteria.RefCriteria = New DallaBex.GRefCriteria()
                Criteria.RefCriteria.Find(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAPayOrderCode)
        End Select
        GGlobal.GWGCI.ShowLimitCriteria(Criteria)
        If Criteria.CompanyCode.Value <> "" Then
            Limit.CriteriaList.Add(Criteria)
            AddGridLine()
            UpdateContext()
            Modify = True
        End If
    End Sub

    ''' <summary>
    ''' Expects the new criterion to be already appended, because FillGridLine reads
    ''' CriteriaList(nbList) for the last row. List.Update is skipped for the first row since the
    ''' grid was empty.
    ''' </summary>
    Private Sub AddGridLine()
        nbList = nbList + 1
        If nbList <> 1 Then
            List.Update()
        End If
        XTab.NumberOfRows = nbList
        FillGridLine(nbList - 1)
        List.Bookmark = nbList - 1
        List.Refresh()
    End Sub

    ''' <summary>
    ''' Each step runs only if all earlier ones succeeded. R carries the outcome into EndTransaction
    ''' and decides between closing and showing the error.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim l As Short
        Dim R As Boolean

        ' Commits any cell still being edited before the values are read.
        List.Update()

        R = DallaBexGGCGlobal_definst.GGC.BeginTransaction()

        If R Then
            ' Chargement de Limit
            Limit.Label.Value = txtLabel.Text
            Limit.Comment.Value = txtComment.Text

            ' A new limit takes the current company, the typed code and the global criteria type
            ' before AddNew.
            If GCreate Then
                ' Creation
                Limit.CompanyCode.Value = DallaBexGGCGlobal_definst.GGC.CompanyCode.Value
                Limit.Code.Value = mskCode.Text
                Limit.CriteriaTypeCode = GGlobal.CriteriaType
                R = Limit.AddNew(False)
            Else
                ' Modification
                R = Limit.Update(False)
            End If
        End If
        ' Clearing the stored criteria first means re-adding the in-memory list leaves exactly
        ' that list, including any deletions made in the grid.
        If R Then
            ' Suppression de toutes les Limites fils
            R = DallaBexGGCGlobal_definst.GGC.DeleteAllCriteriaFromLimit(Limit, False)
        End If

        If R Then
            ' Mise à jour des criteres
            For l = 1 To Limit.CriteriaList.Count
                ' Each criterion is linked to the limit's code, which in creation mode has only
                ' just been set from mskCode.
                Limit.CriteriaList(l).Limit_Code.Value = Limit.Code.Value
                R = DallaBexGGCGlobal_definst.GGC.AddNewLimitCriteria(Limit.CriteriaList(l), False)
                If Not R Then Exit For
            Next
        End If

        ' The transaction is always ended, whether or not an earlier step failed, with R as its
        ' outcome flag.
        DallaBexGGCGlobal_definst.GGC.EndTransaction(R)

        ' On success the saved code is handed to frmLimitList.LimitCode before the form closes.
        If R Then
            ' Le Profil est modifié
            frmLimitList.LimitCode.Value = Limit.Code.Value
            ' Fin de controle
            Modify = False
            Me.Close()
        Else
            GUI.GErrorMessage.Display(DallaBexGGCGlobal_definst.GGC.Error, True)
        End If
    End Sub

    ''' <summary>
    ''' The order of steps matters. The XTab columns must exist before LoadGrid fills rows, and
    ''' LoadMessage runs after the code is known so the title can show it.
    ''' </summary>
    Private Sub frmLimit_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        XTab.AddColumn(GetType(Object), NBCOL)
        nbList = 0
        Dim R As Boolean = True
        AllowUpd = frmLimitList.AllowUpd
        ' Mode Creation ou Modification
        GCreate = Limit.Code.Value = ""
        If GCreate Then
            ' Creation
            lblCodeValue.Visible = False
            Limit.CriteriaTypeCode = GGlobal.CriteriaType
        Else
            ' Modification
            ' Chargement de Limit
            R = Limit.GetAllCriteria()

            ' visualisation
            mskCode.Visible = False
            LoadGrid()
            lblCodeValue.Text = Limit.Code.Value
            txtLabel.Text = Limit.Label.Value
            txtComment.Text = Limit.Comment.Value
        End If

        LoadMessage()

        ' Affichage de la grille
        InitGrid()

        UpdateContext()
        ' Filling txtLabel and txtComment above fires their change handlers, which set Modify, so
        ' it is reset here last.
        Modify = False

        If Not R Then
            GUI.GErrorMessage.Display(DallaBexGGCGlobal_definst.GGC.Error, True)
        End If
    End Sub

    ''' <summary>
    ''' Binds XTab to the grid and fills the comparison column's value items from message group 27.
    ''' Each item maps a message code, as a string, to its message text, matching the integer codes
    ''' FillGridLine stores.
    ''' </summary>
    Private Sub InitGrid()
        GUI.GTDBGrid.SetFlatStyle(List)
        Dim Value As C1.Win.C1TrueDBGrid.ValueItem
        Dim MN As New GBasic.GMessage()
        XTab.BindToGrid(List)
        ' The white background signals an editable grid, and the control colour a read-only one.
        List.BackColor = IIf(AllowUpd, Color.White, SystemColors.Control)
        With List.Columns.Item(CCOMPARISON)
            .ValueItems.Translate = True
            .ValueItems.Validate = False
            .ValueItems.CycleOnClick = False
            .ValueItems.Presentation = C1.Win.C1TrueDBGrid.PresentationEnum.Normal
            If DallaBexGGCGlobal_definst.GGC.MMessage.FindFirstMessage(27, MN) Then
                Do
                    Value = New C1.Win.C1TrueDBGrid.ValueItem()
                    Value.Value = CStr(MN.Code)
                    Value.DisplayValue = MN.Message
                    .ValueItems.Values.Add(Value)
                Loop While DallaBexGGCGlobal_definst.GGC.MMessage.FindNextMessage(MN)
            End If
        End With

    End Sub

    ''' <summary>
    ''' Sizes XTab to the criteria count, then fills row l-1 from criterion l.
    ''' </summary>
    Private Sub LoadGrid()
        Dim l As Short

        nbList = Limit.CriteriaList.Count
        XTab.NumberOfRows = nbList
        For l = 1 To nbList
            FillGridLine(l - 1)
        Next
    End Sub

    ''' <summary>
    ''' Writes grid row i from criterion i+1. The text of the value column depends on the referenced
    ''' criterion's DataType and on LCType.
    ''' </summary>
    Private Sub FillGridLine(ByRef i As Short)
        ' Criteres
        Dim S, Tmp1, Tmp2 As String
        Tmp1 = ""
        Tmp2 = ""
        XTab.Value(i, CCRITERIA) = DallaBexGGCGlobal_definst.GGC.MMessage.FindMessage(26, Limit.CriteriaList(i + 1).Criteria)
        XTab.Value(i, CCOMPARISON) = CInt(Limit.CriteriaList(i + 1).Comparison)
        ' Splits the stored value into two parts, used by the two-part kind cases below.
        DallaBexGGCGlobal_definst.GGC.separeVal(Limit.CriteriaList(i + 1).Val.Value, Tmp1, Tmp2)
        Select Case Limit.CriteriaList(i + 1).RefCriteria.DataType
            Case DallaBex.GDeclaration.EDataType.EDTKind
                ' For a kind, the coded parts are turned into message-39 texts. For a
                ' criteria-value pair split into "3" and "10", the cell shows message 39/3
                ' followed by ",10"; a value-criteria pair looks up the second part instead.
                Select Case Limit.CriteriaList(i + 1).LCType
                    Case DallaBex.GDeclaration.ELimitCriteriaType.ELCTFixedValue
                        S = GGlobal.MMessage.FindMessage(39, CInt(Limit.CriteriaList(i + 1).Val.Value))
                    Case DallaBex.GDeclaration.ELimitCriteriaType.ELCTCriteriaValue
                        S = GGlobal.MMessage.FindMessage(39, CShort(Tmp1)) & "," & Tmp2
                    Case DallaBex.GDeclaration.ELimitCriteriaType.ELCTValueCriteria
                        S = Tmp1 & "," & GGlobal.MMessage.FindMessage(39, CShort(Tmp2))
                    Case Else
                        S = Limit.CriteriaList(i + 1).Val.Value
                End Select
            Case DallaBex.GDeclaration.EDataType.EDTDate
                ' A date-typed criterion shows the literal value only for ELCTDate; otherwise the
                ' value is a code looked up in message group 30.
                S = If(Limit.CriteriaList(i + 1).LCType = DallaBex.GDeclaration.ELimitCriteriaType.ELCTDate, Limit.CriteriaList(i + 1).Val.Value, DallaBexGGCGlobal_definst.GGC.MMessage.FindMessage(30, CInt(Limit.CriteriaList(i + 1).Val.Value)))
            Case Else
                ' Traitement specifique
                Select Case (Limit.CriteriaList(i + 1).Criteria)
                    Case DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAOrderType
                        S = GDataGDGlobal_definst.GD.MMessage.FindMessage(65, CInt(Limit.CriteriaList(i + 1).Val.Value))
                    Case Else
                        ' The value is shown as stored, except that a payment-order amount gets "
                        ' ," plus message 66 for its LCType appended.
                        S = Limit.CriteriaList(i + 1).Val.Value & IIf((Limit.CriteriaList(i + 1).Criteria = DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAPayOrderAmount), " ," & GDataGDGlobal_definst.GD.MMessage.FindMessage(66, CInt(Limit.CriteriaList(i + 1).LCType)), "")
                End Select
        End Select
        XTab.Value(i, CVAL) = S

    End Sub

    ''' <summary>
    ''' A changed code can make the form valid or invalid, so the buttons are re-evaluated.
    ''' </summary>
    Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
        UpdateContext()
        Modify = True
    End Sub

    ''' <summary>
    ''' The comment is optional and does not affect validation, so only Modify is set.
    ''' </summary>
    Private Sub txtComment_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtComment.TextChanged
        Modify = True
    End Sub

    Private Sub txtLabel_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLabel.TextChanged
        UpdateContext()
        Modify = True
    End Sub

    ''' <summary>
    ''' OK requires a code in creation mode and a non-empty label. IsFieldValid receives each
    ''' condition together with its caption control, and its result is combined into OK. All editing
    ''' depends on AllowUpd.
    ''' </summary>
    Private Sub UpdateContext()
        Dim OK As Boolean

        OK = True

        OK = OK And GUIGUIGlobal_definst.GU.IsFieldValid(Not (GCreate And mskCode.Text = ""), lblCode)
        OK = OK And GUIGUIGlobal_definst.GU.IsFieldValid(txtLabel.Text <> "", lblLabel)

        cmdOK.Enabled = OK And AllowUpd
        cmdDelete.Enabled = nbList > 0 And AllowUpd
        cmdAdd.Enabled = AllowUpd
        cmdOpen.Enabled = nbList > 0 And AllowUpd
        txtLabel.Enabled = AllowUpd
        List.Enabled = AllowUpd
    End Sub
    ''' <summary>
    ''' Reuses the Open button only when it is enabled, so the list must be non-empty and updates
    ''' allowed.
    ''' </summary>
    Private Sub List_DblClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles List.DoubleClick
        If cmdOpen.Enabled Then
            Call cmdOpen_Click(cmdOpen, New System.EventArgs())
        End If
    End Sub
End Class
