' Edits one limit criterion held in the LimitCriteria object, which the caller must set before the
' form loads. On load the lookup lists are filled, the stored criterion is selected, and its
' comparison, value and type code are copied into the controls. Every input change sets
' LimitCriteria.Modified and calls UpdateContext, which shows the right value controls and enables
' OK only when the value is complete and valid. GetVal and SetVal turn the visible controls into
' one value string and back, choosing controls by data type and, for dates, by the format code in
' BoundVal. OK writes the controls back into LimitCriteria; Cancel closes without writing.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports GWGCardSystem
Friend Class frmLimitCriteria
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Read in Load and written in cmdOK_Click; its RefCriteria is refreshed by each criterion
	''' selection and drives every visibility and validation decision.
	''' </summary>
	Public LimitCriteria As DallaBex.GLimitCriteria
	
	''' <summary>
	''' Values are indexes passed to FindMessage to fetch captions, so their order must match the
	''' message entries they load.
	''' </summary>
	Private Enum EfrmLimitCriteria
		ETitle = 0
		EcmdOK
		EcmdCancel
		ElblCriteria
		ElblComparison
		ElblVal
	End Enum

	''' <summary>
	''' Date format code that selects which masks GetVal reads and SetVal fills. It is set from the
	''' stored LCType on load and from GEFormatDate or GEComboRef on change.
	''' </summary>
	Private BoundVal As String
	''' <summary>
	''' True when the edited criterion has an empty company code.
	''' </summary>
	Private GCreate As Boolean
	
    Private Sub cmdCalendar_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCalendar.Click
        Dim GBDate As New GBasic.GBDate
        Dim GBBoolean As New GBasic.GBBoolean
        ' The chosen date is copied only when the returned flag is False.
        GUIGUIGlobal_definst.GU.ShowDay(GDataGDGlobal_definst.GD.GDConfig.StartDate, GDataGDGlobal_definst.GD.GDConfig.EndDate, GBDate, GBBoolean)
        If Not GBBoolean.Value Then
            GMaskVal.Text = GBDate.DateFormatString
        End If
    End Sub

    Private Sub LoadMessage()
        Me.Text = GGlobal.MMessage.FindMessage(36, EfrmLimitCriteria.ETitle)
        cmdOK.Text = GGlobal.MMessage.FindMessage(36, EfrmLimitCriteria.EcmdOK)
        cmdCancel.Text = GGlobal.MMessage.FindMessage(36, EfrmLimitCriteria.EcmdCancel)
        lblCriteria.Text = GGlobal.MMessage.FindMessage(36, EfrmLimitCriteria.ElblCriteria)
        lblComparison.Text = GGlobal.MMessage.FindMessage(36, EfrmLimitCriteria.ElblComparison)
        lblVal.Text = GGlobal.MMessage.FindMessage(36, EfrmLimitCriteria.ElblVal)
    End Sub

    Private Sub cmbCriteria_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbCriteria.SelectedIndexChanged

        LimitCriteria.Modified = True

        ' Loads the reference definition for the chosen item, whose DataType and Code every later
        ' step reads. The comparison list is rebuilt because its allowed codes come from this
        ' definition.
        LimitCriteria.RefCriteria.Find(CType(VB6.GetItemData(cmbCriteria, cmbCriteria.SelectedIndex), DallaBex.GDeclaration.ERefCriteriaAdvanced))
        loadGEComparison()

        loadGEFormatDate()
        ' Resets comparison to code 2 and the date format to code 0 for the new criterion.
        GEComparison.BoundText = CStr(2)
        GEFormatDate.BoundText = CStr(0)
        ' The list raises no Change when it already held 0, so the reset runs its handler itself.
        GEFormatDate_Change(GEFormatDate, New System.EventArgs())
        UpdateContext()

        ' The old value is cleared because it may not suit the new data type. Amounts take the
        ' main currency format and start at 0.
        txtVal.Text = ""
        Select Case Me.LimitCriteria.RefCriteria.DataType
            Case DallaBex.GDeclaration.EDataType.EDTAmount
                GNumVal.ViewFormat = GDataGDGlobal_definst.GD.MainCurrency.CFormat.Value
                GNumVal.Text = "0"
            Case DallaBex.GDeclaration.EDataType.EDTNum
                GNumVal.ViewFormat = ""
            Case DallaBex.GDeclaration.EDataType.EDTDate
                UpdateFormatDate()
        End Select

    End Sub

    Private Sub GEComboRef_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GEComboRef.Change
        LimitCriteria.Modified = True
        BoundVal = GEComboRef.BoundText
        UpdateContext()
    End Sub

	Private Sub GEComparison_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GEComparison.Change
        LimitCriteria.Modified = True
        UpdateContext()
    End Sub
	
	Private Sub GEFormatDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GEFormatDate.Change
        LimitCriteria.Modified = True
        BoundVal = GEFormatDate.BoundText
        UpdateFormatDate()
        UpdateContext()
    End Sub
	
	Private Sub GMaskDay_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMaskDay.Change
		LimitCriteria.Modified = True
		UpdateContext()
	End Sub
	
	Private Sub GMaskMonth_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMaskMonth.Change
		LimitCriteria.Modified = True
		UpdateContext()
	End Sub
	
	Private Sub GMaskVal_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMaskVal.Change
		LimitCriteria.Modified = True
		UpdateContext()
	End Sub
	
	Private Sub GMaskYear_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMaskYear.Change
		LimitCriteria.Modified = True
		UpdateContext()
	End Sub

    Private Sub GNumVal_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles GNumVal.Change
        LimitCriteria.Modified = True
        UpdateContext()
    End Sub

	Private Sub txtVal_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtVal.TextChanged
        LimitCriteria.Modified = True
        UpdateContext()
    End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
	
	''' <summary>
	''' Recomputes layout and the OK state from the current criterion and inputs. It runs after
	''' every change, so it must not depend on call order.
	''' </summary>
	Private Sub UpdateContext()
		Dim CanOk As Boolean
		
		CanOk = True
		
		' Image file and sign values are only set through the select dialog, so the text box is
		' read-only for them.
		txtVal.ReadOnly = LimitCriteria.RefCriteria.DataType = DallaBex.GDeclaration.EDataType.EDTImageFile Or LimitCriteria.RefCriteria.DataType = DallaBex.GDeclaration.EDataType.EDTSign
		' updatetxtVal also moves and resizes txtVal and toggles GEComboRef as a side effect.
		txtVal.Visible = updatetxtVal()
		GNumVal.Visible = (LimitCriteria.RefCriteria.DataType = DallaBex.GDeclaration.EDataType.EDTAmount)
        GEFormatDate.Visible = LimitCriteria.RefCriteria.DataType = DallaBex.GDeclaration.EDataType.EDTDate
		' Only visible date masks are validated, so a hidden mask with stale text cannot block OK.
		With GMaskVal
			If .Visible Then
				CanOk = CanOk And GUIGUIGlobal_definst.GU.IsDateFieldValid(.Text)
			End If
		End With

		With GMaskYear
			If .Visible Then
				CanOk = CanOk And GUIGUIGlobal_definst.GU.IsYearFieldValid(.Text)
			End If
		End With

		With GMaskMonth
			If .Visible Then
				CanOk = CanOk And GUIGUIGlobal_definst.GU.IsMonthFieldValid(.Text)
			End If
		End With

		With GMaskDay
			If .Visible Then
				CanOk = CanOk And GUIGUIGlobal_definst.GU.IsDayFieldValid(.Text)
			End If
		End With
		
		' The calendar fills only the full-date mask, so it shows only when that mask is visible,
		' and never for the end-validity-card criterion.
		cmdCalendar.Visible = LimitCriteria.RefCriteria.DataType = DallaBex.GDeclaration.EDataType.EDTDate And LimitCriteria.RefCriteria.Code <> DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAEndValidityCard And GMaskVal.Visible
		cmdSelect.Visible = LimitCriteria.RefCriteria.DataType <> DallaBex.GDeclaration.EDataType.EDTAmount And LimitCriteria.RefCriteria.DataType <> DallaBex.GDeclaration.EDataType.EDTDate
		
		' OK needs a non-empty value, valid visible masks and a real change. Load resets Modified,
		' so an untouched form keeps OK disabled.
		cmdOK.Enabled = GetVal() <> "" And CanOk And LimitCriteria.Modified
		
	End Sub

	
	''' <summary>
	''' Shows the date masks that match the format code. Code 0 shows the full-date mask, codes 1 to
	''' 3 show year, month or day, and code 4 shows month and year, 5 day and month, and 6 day and
	''' year.
	''' </summary>
	Private Sub UpdateFormatDate()
		Dim IsDateCriteria As Boolean
		
        IsDateCriteria = LimitCriteria.RefCriteria.DataType = 2

        GMaskVal.Visible = IsDateCriteria And GEFormatDate.BoundText = CStr(0) And GEFormatDate.BoundText <> CStr(1) And GEFormatDate.BoundText <> CStr(2) And GEFormatDate.BoundText <> CStr(3)

        GMaskYear.Visible = IsDateCriteria And (GEFormatDate.BoundText = CStr(1) Or GEFormatDate.BoundText = CStr(6) Or GEFormatDate.BoundText = CStr(4)) And GEFormatDate.BoundText <> CStr(0) And GEFormatDate.BoundText <> CStr(2) And GEFormatDate.BoundText <> CStr(3)

        GMaskMonth.Visible = IsDateCriteria And (GEFormatDate.BoundText = CStr(2) Or GEFormatDate.BoundText = CStr(5) Or GEFormatDate.BoundText = CStr(4)) And GEFormatDate.BoundText <> CStr(0) And GEFormatDate.BoundText <> CStr(1) And GEFormatDate.BoundText <> CStr(3)

        GMaskDay.Visible = IsDateCriteria And (GEFormatDate.BoundText = CStr(3) Or GEFormatDate.BoundText = CStr(5) Or GEFormatDate.BoundText = CStr(6)) And GEFormatDate.BoundText <> CStr(0) And GEFormatDate.BoundText <> CStr(1) And GEFormatDate.BoundText <> CStr(2)

    End Sub
	
    ''' <summary>
    ''' Returns whether txtVal should be visible. The country criterion gets a short box shifted
    ''' right, next to GEComboRef. Other non-amount, non-date types get the full-size box. Amount
    ''' and date return False and leave the layout unchanged.
    ''' </summary>
    Private Function updatetxtVal() As Boolean

        Dim LocCanOk As Boolean

        LocCanOk = True

        If LimitCriteria.RefCriteria.Code = DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCACountry Then

            txtVal.Height = 24
            txtVal.Left = 112 + 177
            txtVal.Width = 200
            GEComboRef.Visible = True

        Else
            If LimitCriteria.RefCriteria.DataType <> DallaBex.GDeclaration.EDataType.EDTAmount And LimitCriteria.RefCriteria.DataType <> DallaBex.GDeclaration.EDataType.EDTDate Then
                txtVal.Height = 85
                txtVal.Left = 112
                txtVal.Width = 377
                GEComboRef.Visible = False
            Else
                LocCanOk = False
            End If
        End If

        updatetxtVal = LocCanOk

    End Function

    ''' <summary>
    ''' The company code is copied from the global context on save.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        LimitCriteria.CompanyCode.Value = DallaBexGGCGlobal_definst.GGC.CompanyCode.Value

        LimitCriteria.Criteria = VB6.GetItemData(cmbCriteria, cmbCriteria.SelectedIndex)


        LimitCriteria.Comparison = CShort(GEComparison.BoundText)

        LimitCriteria.Val.Value = GetVal()

        ' LCType stores the date format code for dates, or the GEComboRef code for country. For
        ' any other criterion it keeps its previous value.
        If LimitCriteria.RefCriteria.DataType = DallaBex.GDeclaration.EDataType.EDTDate Then
            LimitCriteria.LCType = CShort(GEFormatDate.BoundText)
        Else
            If LimitCriteria.Criteria = DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCACountry Then
                LimitCriteria.LCType = CShort(GEComboRef.BoundText)
            End If
        End If

        Me.Close()
    End Sub
	
    ''' <summary>
    ''' Builds the value string from whichever controls match the data type. Two-part date formats
    ''' join the parts with a comma, for example code 4 with month "03" and year "24" gives "03,24".
    ''' An unknown date code gives an empty string, which keeps OK disabled.
    ''' </summary>
    Private Function GetVal() As String

        Dim RepVal As String


        Select Case LimitCriteria.RefCriteria.DataType
            Case DallaBex.GDeclaration.EDataType.EDTDate

                Select Case BoundVal
                    Case "0"
                        RepVal = GMaskVal.Text
                    Case "1"
                        RepVal = GMaskYear.Text
                    Case "2"
                        RepVal = GMaskMonth.Text
                    Case "3"
                        RepVal = GMaskDay.Text
                    Case "4"
                        RepVal = GMaskMonth.Text + "," + GMaskYear.Text
                    Case "5"
                        RepVal = GMaskDay.Text + "," + GMaskMonth.Text
                    Case "6"
                        RepVal = GMaskDay.Text + "," + GMaskYear.Text
                    Case Else
                        RepVal = String.Empty
                End Select
            Case DallaBex.GDeclaration.EDataType.EDTAmount
                RepVal = GNumVal.Text
            Case Else
                RepVal = txtVal.Text
        End Select

        GetVal = RepVal

    End Function

    ''' <summary>
    ''' Reverses GetVal. Single-part codes copy the value straight into one mask. Codes 4 to 6 split
    ''' the value with separeVal and put the two parts into the masks in the order GetVal joined
    ''' them.
    ''' </summary>
    Private Sub SetVal(ByRef value As String)

        Dim sep1 As String
        Dim sep2 As String

        sep1 = ""
        sep2 = ""

        Select Case LimitCriteria.RefCriteria.DataType
            Case DallaBex.GDeclaration.EDataType.EDTDate
                If BoundVal = "0" Then GMaskVal.Text = value
                If BoundVal = "1" Then GMaskYear.Text = value
                If BoundVal = "2" Then GMaskMonth.Text = value
                If BoundVal = "3" Then GMaskDay.Text = value

                DallaBexGGCGlobal_definst.GGC.separeVal(value, sep1, sep2)

                If BoundVal = "4" Then GMaskMonth.Text = sep1 : GMaskYear.Text = sep2
                If BoundVal = "5" Then GMaskDay.Text = sep1 : GMaskMonth.Text = sep2
                If BoundVal = "6" Then GMaskDay.Text = sep1 : GMaskYear.Text = sep2
            Case DallaBex.GDeclaration.EDataType.EDTAmount
                GNumVal.Text = value
            Case Else
                txtVal.Text = value
        End Select

    End Sub
	
	Private Sub txtVal_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtVal.DoubleClick
        ' Double-clicking is a shortcut for the select dialog, and it checks Enabled rather than
        ' Visible.
        If cmdSelect.Enabled Then cmdSelect_Click(cmdSelect, New System.EventArgs())
    End Sub
	
	Private Sub cmdSelect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelect.Click
        Dim SLimitCriteria As DallaBex.GLimitCriteria
        Dim Find As Boolean

        ' A separate criterion object is passed to frmValue, so picking a value does not change
        ' LimitCriteria directly. It is seeded with the current value as a starting point.
        SLimitCriteria = New DallaBex.GLimitCriteria
        SLimitCriteria.RefCriteria = New DallaBex.GRefCriteria
        SLimitCriteria.Val.Value = GetVal()

        Find = SLimitCriteria.RefCriteria.Find(CType(VB6.GetItemData(cmbCriteria, cmbCriteria.SelectedIndex), DallaBex.GDeclaration.ERefCriteriaAdvanced))

        If Find Then
            Dim LocfrmValue As New frmValue
            LocfrmValue.LimitCriteria = SLimitCriteria
            LocfrmValue.Text = VB6.GetItemString(cmbCriteria, cmbCriteria.SelectedIndex)
            LocfrmValue.ShowDialog()
            ' An empty result leaves the input unchanged. If the text ends with a comma, the pick
            ' is appended to build a list. Otherwise it replaces the value.
            If SLimitCriteria.Val.Value <> "" Then
                If VB.Right(RTrim(txtVal.Text), 1) = "," Then
                    txtVal.Text = txtVal.Text & SLimitCriteria.Val.Value
                Else
                    SetVal(SLimitCriteria.Val.Value)
                End If
            End If
        End If

        If Not Find Then
            GUI.GErrorMessage.Display(DallaBexGGCGlobal_definst.GGC.Error, True, "", "", Nothing)
        End If

    End Sub
	
	Private Sub frmLimitCriteria_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        LoadMessage()
        ' Lists are filled before SelectItem because selecting an item raises
        ' SelectedIndexChanged. That handler looks up RefCriteria and resets comparison, format
        ' and txtVal, so the stored values below must be applied after it.
        GCreate = LimitCriteria.CompanyCode.Value = ""
        loadGEComparison()
        loadGEFormatDate()
        loadGEComboRef()
        loadCmbCriteria()

        SelectItem(CInt(LimitCriteria.Criteria))

        GEComparison.BoundText = CStr(LimitCriteria.Comparison)

        ' BoundVal must be set before SetVal, which uses it to pick the date masks.
        BoundVal = CStr(LimitCriteria.LCType)

        SetVal(LimitCriteria.Val.Value)

        If LimitCriteria.RefCriteria.DataType = DallaBex.GDeclaration.EDataType.EDTDate Then
            GEFormatDate.BoundText = CStr(LimitCriteria.LCType)
        Else
            If LimitCriteria.Criteria = DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCACountry Then
                GEComboRef.BoundText = CStr(LimitCriteria.LCType)
            End If
        End If

        ' The restore steps above fire change handlers that set Modified, so it is cleared
        ' afterwards to mark the loaded state as unchanged.
        LimitCriteria.Modified = False
        UpdateContext()


        ' Criteria with no company code start on the full-date format.
        If GCreate Then
            GEFormatDate.BoundText = CStr(0)
        End If
        Top = Top + 92

    End Sub

    Private Sub loadCmbCriteria()

        Dim Find As Boolean
        Dim LocMessage As New GBasic.GMessage
        Dim LocRefCriteria As New DallaBex.GRefCriteria
        ' Walks every advanced reference criterion message and keeps only those whose CriteriaType
        ' matches the global one. Each message code is stored as item data, which SelectItem and
        ' cmdOK_Click read back.
        Find = DallaBexGGCGlobal_definst.GGC.MMessage.FindFirstMessage(DallaBex.GDeclaration.EGGCDomain.EGGCGRefCriteriaAdvanced, LocMessage)
        While Find

            ' Find is reused for the lookup, but the next-message call overwrites it, so a failed
            ' lookup skips the item without ending the loop.
            Find = LocRefCriteria.Find(CType(LocMessage.Code, DallaBex.GDeclaration.ERefCriteriaAdvanced))


            If Find And LocRefCriteria.CriteriaType = GGlobal.CriteriaType Then

                Me.cmbCriteria.Items.Add(New VB6.ListBoxItem(LocMessage.Message, LocMessage.Code))

            End If
            Find = DallaBexGGCGlobal_definst.GGC.MMessage.FindNextMessage(LocMessage)
        End While

    End Sub

    Private Sub loadGEComparison()
        Dim Find As Boolean
        Dim LocMessage As New GBasic.GMessage
        Dim CodeList As String

        CodeList = ""
        GEComparison.EmptyAllowed = False

        Find = DallaBexGGCGlobal_definst.GGC.MMessage.FindFirstMessage(DallaBex.GDeclaration.EGGCDomain.EGGCGComparison, LocMessage)

        While Find

            ' ComparisonFlag is a bit mask. For example, flag 6 with message codes 1, 2 and 4
            ' keeps 2 and 4, giving CodeLimit "Code IN (2,4)".
            If (LimitCriteria.RefCriteria.ComparisonFlag And LocMessage.Code) Then
                CodeList = CodeList & IIf(CodeList = "", "", ",") & LocMessage.Code
            End If

            Find = DallaBexGGCGlobal_definst.GGC.MMessage.FindNextMessage(LocMessage)
        End While


        GEComparison.CodeLimit = "Code IN (" & CodeList & ")"
        GEComparison.DatabaseName = DallaBexGGCGlobal_definst.GGC.MMessage.Source
        GEComparison.Language = GBasicGBGlobal_definst.GB.Language
        GEComparison.Domain = DallaBex.GDeclaration.EGGCDomain.EGGCGComparison

    End Sub

    Private Sub loadGEFormatDate()
        GEFormatDate.EmptyAllowed = False
        GEFormatDate.DatabaseName = GGlobal.MMessage.Source
        GEFormatDate.Language = GBasicGBGlobal_definst.GB.Language
        GEFormatDate.Domain = ESydeLorDomain.EGWGCDFormatDate
    End Sub

    Private Sub loadGEComboRef()
        GEComboRef.Language = GBasicGBGlobal_definst.GB.Language
        GEComboRef.DatabaseName = GDataGDGlobal_definst.GD.MMessage.Source
        GEComboRef.Domain = GData.GDeclaration.EGDDomain.EGDDRefCriteria
    End Sub

    ''' <summary>
    ''' Selects the first item whose item data equals Criteria. If none matches, the selection, and
    ''' therefore RefCriteria, is left as it was.
    ''' </summary>
    Private Sub SelectItem(ByRef Criteria As Integer)

        Dim i As Short

        For i = 0 To cmbCriteria.Items.Count - 1
            If VB6.GetItemData(cmbCriteria, i) = Criteria Then
                cmbCriteria.SelectedIndex = i
                Exit Sub
            End If
        Next i

    End Sub

    Private Sub frmLimitCriteria_Closed(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed

        ' Each list control holds its own connection. Errors are ignored so that a failure closing
        ' one connection still lets the others close.
        On Error Resume Next

        GEComparison.GConnectClose()
        GEFormatDate.GConnectClose()
        GEComboRef.GConnectClose()

    End Sub

End Class
