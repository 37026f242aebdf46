' Builds one row of a condition editor as a ToolStrip that fills the user control, holding two
' image buttons, a checkbox, a name label, hide-column and comparison combo boxes, two value text
' boxes, a sort selector and a value dropdown. The constructor creates the strip and checkbox,
' then InitialControl builds every item from the current field values and runs SetControlType,
' which decides which items show for the row's ControlType. Property setters store their field and
' push it into the matching item, while the ValueCondition getters pull typed text back out of the
' boxes. Combo selections and button clicks are re-raised as events that carry the row itself.
Imports System.Reflection

Public Class ConditionControl

    ''' <summary>
    ''' Both buttons start with the same pushpin image; only SetControlType's Ordering branch swaps
    ''' them for arrows.
    ''' </summary>
    Private img1 As Image = My.Resources.ResourceImage.PushpinHS
    Private img2 As Image = My.Resources.ResourceImage.PushpinHS

    Private _ConditionName As String = ""
    Private _Sortable As Boolean = True
    ''' <summary>
    ''' Fixed is the layout applied at construction, because InitialControl ends by calling
    ''' SetControlType with this default.
    ''' </summary>
    Private _ControlType As enumControlType = enumControlType.Fixed
    Private _SizeWidth As Integer = 0
    Private _SizeHeight As Integer = 0
    Private _ConditionList As String = ""
    ''' <summary>
    ''' No initializer, so the value is Nothing until assigned; both ValueCondition getters fall
    ''' back to the field when the text matches or the box doesn't exist yet.
    ''' </summary>
    Private _ValueCondition1 As String
    Private _ValueCondition2 As String
    Private _ComparisionName As String = ""
    Private _SortType As enumSortType = enumSortType.None
    ''' <summary>
    ''' Comma-separated item lists; GetComboBox fills a combo only when the string contains a comma,
    ''' so a single-entry list gives an empty combo.
    ''' </summary>
    Private _SortList As String = "None,Ascending,Descending"
    Private _HideColList As String = "No,Yes"
    Private _Checked As Boolean = False
    Private _ValueList As String = ""
    ''' <summary>
    ''' Default Yes makes CheckHideColumn enable the comparison list; No disables it.
    ''' </summary>
    Private _HideCol As enumHideCol = enumHideCol.Yes

    Public Property ValueList() As String
        Get
            Return _ValueList
        End Get
        Set(ByVal value As String)
            _ValueList = value
            SetValueList()
        End Set
    End Property

    Public Property Checked() As Boolean
        Get
            ' Reads the checkbox rather than _Checked so a user's click is reflected; _Checked is
            ' only written.
            Return CheckBox.Checked
        End Get
        Set(ByVal value As Boolean)
            _Checked = value
            CheckBox.Checked = _Checked
        End Set
    End Property

    Public Property HideColList() As String
        Get
            Return _HideColList
        End Get
        Set(ByVal value As String)
            _HideColList = value
        End Set
    End Property

    Public Property SortList() As String
        Get
            Return _SortList
        End Get
        Set(ByVal value As String)
            _SortList = value
        End Set
    End Property

    Public Property SortType() As enumSortType
        Get
            Return _SortType
        End Get
        Set(ByVal value As enumSortType)
            _SortType = value
            ' Selection is by enum name, so it only takes effect when SortList contains that name;
            ' the label mirrors it for the non-sortable layout.
            tscboSortType.SelectedItem = _SortType.ToString
            tslblSortType.Text = _SortType.ToString
        End Set
    End Property

    Public Property HideCol() As enumHideCol
        Get
            Return _HideCol
        End Get
        Set(ByVal value As enumHideCol)
            _HideCol = value
            ' Selecting a different item raises tscboHideCol_SelectedIndexChanged, which assigns
            ' HideCol again with the same value; reselecting the already-selected item changes no
            ' index, so the loop stops there.
            tscboHideCol.SelectedItem = _HideCol.ToString
        End Set
    End Property

    Public Property ComparisionName() As String
        Get
            Return _ComparisionName
        End Get
        Set(ByVal value As String)
            ' The SelectedIndexChanged handler writes _ComparisionName directly, so a user's pick
            ' doesn't come back through this setter.
            If value <> _ComparisionName Then
                _ComparisionName = value
                SetComparisionName()
            End If
        End Set
    End Property

    Private Sub SetComparisionName()
        ' With an empty list the selection is skipped and SetConditionList doesn't reapply it
        ' later, so ConditionList must be assigned before ComparisionName.
        If tscmbConditionList.Items.Count > 0 Then
            tscmbConditionList.SelectedItem = _ComparisionName
        End If
    End Sub

    Public Property ValueCondition2() As String
        Get
            ' Syncs from the text box so text the user typed is what callers read; the box is
            ' Nothing until InitialControl creates it.
            If tstxtConditionValue2 IsNot Nothing AndAlso tstxtConditionValue2.Text <> _ValueCondition2 Then
                _ValueCondition2 = tstxtConditionValue2.Text
            End If
            Return _ValueCondition2
        End Get
        Set(ByVal value As String)
            ' Compares against the getter, which first pulls the box text, so assigning the text
            ' already typed does nothing.
            If value <> ValueCondition2 Then
                _ValueCondition2 = value
                SetValueCondition2()
            End If
        End Set
    End Property

    Private Sub SetValueCondition2()
        tstxtConditionValue2.Text = _ValueCondition2
    End Sub

    Public Property ValueCondition1() As String
        Get
            ' In DropDown mode the text box is hidden and skipped, so the getter returns the
            ' stored field rather than anything read from a control.
            If tstxtConditionValue1 IsNot Nothing AndAlso ControlType <> enumControlType.DropDown AndAlso tstxtConditionValue1.Text <> _ValueCondition1 Then
                _ValueCondition1 = tstxtConditionValue1.Text
            End If
            Return _ValueCondition1
        End Get
        Set(ByVal value As String)
            If value <> ValueCondition1 Then
                _ValueCondition1 = value
                SetValueCondition1()
            End If
        End Set
    End Property

    Private Sub SetValueCondition1()
        If ControlType = enumControlType.DropDown Then
            If tscboDropDown.Items.Count > 0 Then
                ' Passing the value through CInt normalizes it to integer text, e.g. "07" becomes
                ' "7" to match a list item, so in DropDown mode the value must be convertible to
                ' an integer.
                tscboDropDown.SelectedItem = CStr(CInt(_ValueCondition1))
            End If
        Else
            tstxtConditionValue1.Text = _ValueCondition1
        End If
    End Sub

    Public Property ConditionList() As String
        Get
            Return _ConditionList
        End Get
        Set(ByVal value As String)
            If value <> _ConditionList Then
                _ConditionList = value
                SetConditionList()
            End If
        End Set
    End Property

    Private Sub SetConditionList()
        tscmbConditionList.Items.Clear()
        ' The non-empty test alone already covers the comma test, so any non-empty string is
        ' split: "=,>,<" gives three items, "Between" one, and "" leaves the list cleared.
        If InStr(_ConditionList, ",", CompareMethod.Text) > 0 OrElse _ConditionList <> "" Then
            Dim arrStr() As String = Nothing
            arrStr = _ConditionList.Split(",")

            For i As Integer = 0 To UBound(arrStr)
                tscmbConditionList.Items.Add(arrStr(i))
            Next
            tscmbConditionList.DropDownHeight = 200
        End If
    End Sub

    Private Sub SetValueList()
        tscboDropDown.Items.Clear()

        ' Same split rule as SetConditionList; e.g. "1,2,3" yields three dropdown items.
        If InStr(_ValueList, ",", CompareMethod.Text) > 0 OrElse _ValueList <> "" Then
            Dim arrStr() As String = Nothing
            arrStr = _ValueList.Split(",")

            For i As Integer = 0 To UBound(arrStr)
                tscboDropDown.Items.Add(arrStr(i))
            Next
            ' After refilling, the raw ValueCondition1 text is reselected, without the CInt step
            ' used in SetValueCondition1.
            tscboDropDown.SelectedItem = ValueCondition1
        End If
    End Sub

    Public Property SizeHeight() As Integer
        Get
            Return _SizeHeight
        End Get
        Set(ByVal value As Integer)
            _SizeHeight = value
        End Set
    End Property

    Public Property SizeWidth() As Integer
        Get
            Return _SizeWidth
        End Get
        Set(ByVal value As Integer)
            _SizeWidth = value
        End Set
    End Property

    Public Property ControlType() As enumControlType
        Get
            Return _ControlType
        End Get
        Set(ByVal value As enumControlType)
            ' The layout is rerun on every assignment, even when the type is unchanged.
            _ControlType = value
            SetControlType()
        End Set
    End Property

    ''' <summary>
    ''' Buttons, checkbox, value boxes, sort items and value dropdown are reset first, then each type hides its own
    ''' items. Fixed (the Else branch) shows the pins disabled, so they never raise click events.
    ''' Ordering shows enabled arrows and no checkbox. Showed keeps the checkbox and drops the
    ''' buttons.
    ''' </summary>
    Private Sub SetControlType()
        tsbtnImg1.Visible = True
        tsSeparatButton.Visible = True
        tsbtnImg2.Visible = True
        CheckBoxHost.Visible = True
        CheckBox.Visible = True
        tsSeparatValue1.Visible = True
        tstxtConditionValue1.Visible = True
        tsSeparatValue2.Visible = True
        tstxtConditionValue2.Visible = True
        tsSeparatSortType.Visible = True
        tsSeparatDropDown.Visible = False
        tscboDropDown.Visible = False
        If _ControlType = enumControlType.Showed Then
            tsbtnImg1.Visible = False
            tsSeparatButton.Visible = False
            tsbtnImg2.Visible = False
        ElseIf _ControlType = enumControlType.Ordering Then
            ' The arrow_1 image sits on the first button, whose click raises OrderingUp_Click;
            ' arrow_0 is on the button that raises OrderingDown_Click.
            CheckBoxHost.Visible = False
            tsbtnImg1.Image = My.Resources.ResourceImage.arrow_1
            tsbtnImg2.Image = My.Resources.ResourceImage.arrow_0
            tsbtnImg1.Enabled = True
            tsbtnImg2.Enabled = True
        ElseIf _ControlType = enumControlType.DropDown Then
            CheckBoxHost.Visible = False
            CheckBox.Visible = False
            tsSeparatValue1.Visible = False
            tstxtConditionValue1.Visible = False
            tsSeparatValue2.Visible = False
            tstxtConditionValue2.Visible = False
            tsSeparatSortType.Visible = False
            tscboSortType.Visible = False
            tslblSortType.Visible = False

            tsSeparatDropDown.Visible = True
            tscboDropDown.Visible = True

        Else
            CheckBoxHost.Visible = False

            tsbtnImg1.Image = My.Resources.ResourceImage.PushpinHS
            tsbtnImg2.Image = My.Resources.ResourceImage.PushpinHS
            tsbtnImg1.Enabled = False
            tsbtnImg2.Enabled = False
        End If
        ' The reset above doesn't restore the sort combo and label that the DropDown branch hides,
        ' so SetSortable must follow to show one of them again when leaving DropDown.
        Me.CheckHideColumn()
        Me.SetSortable()

    End Sub

    Private Sub CheckHideColumn()
        ' Any exception while enabling the list is swallowed, leaving the enabled state as it was.
        Try
            Select Case HideCol
                Case enumHideCol.No
                    tscmbConditionList.Enabled = False
                Case Else
                    tscmbConditionList.Enabled = True
            End Select
        Catch ex As Exception

        End Try

    End Sub

    Public Property Sortable() As Boolean
        Get
            Return _Sortable
        End Get
        Set(ByVal value As Boolean)
            _Sortable = value
            SetSortable()
        End Set
    End Property

    Private Sub SetSortable()
        ' DropDown is excluded so its hidden sort items stay hidden; otherwise exactly one of
        ' combo and label shows: the combo when sortable, the fixed-text label when not.
        If _ControlType <> enumControlType.DropDown Then
            tscboSortType.Visible = _Sortable
            tslblSortType.Visible = Not _Sortable
        End If

    End Sub

    Public Property ConditionName() As String
        Get
            Return _ConditionName
        End Get
        Set(ByVal value As String)
            If value <> _ConditionName Then
                _ConditionName = value
                SetConditionName()
            End If
        End Set
    End Property

    Private Sub SetConditionName()
        tslblConditionName.Text = _ConditionName
    End Sub

    ''' <summary>
    ''' Configures the single shared CheckBox field and wraps it in a host; on an exception it shows
    ''' a message box and returns Nothing.
    ''' </summary>
    Private Function GetCheckBox(ByVal fontname As String, ByVal fontsize As Integer, ByVal text As String, ByVal width As Integer)
        Dim oHost As ToolStripControlHost = Nothing
        Try
            If text Is Nothing Then
                text = ""
            End If
            text = text.Trim
            With CheckBox
                .AutoSize = True
                .Text = text
                .Font = New Font("Microsoft Sans Serif", 8)
                ' Alpha 0 makes the checkbox background fully transparent, so the strip's white
                ' shows through.
                .BackColor = Color.FromArgb(0, 255, 0, 0)
                .Padding = New System.Windows.Forms.Padding(3, 5, 0, 0)
                .Width = 50
                .BringToFront()
            End With
            oHost = New ToolStripControlHost(CheckBox)
            oHost.Font = New Font(fontname, fontsize)
            oHost.AutoSize = True
        Catch ex As Exception
            MsgBox(MethodInfo.GetCurrentMethod.ToString & " : " & vbCrLf & ex.Message, 16, "ERROR")
        End Try
        Return oHost
    End Function

    ''' <summary>
    ''' Returns the button even after an exception, with whatever properties were set before it.
    ''' </summary>
    Private Function GetButton(ByVal image As Image, ByVal width As Integer, ByVal height As Integer, ByVal enabled As Boolean)
        Dim btn As New ToolStripButton
        Try
            With btn
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = image
                .ImageScaling = ToolStripItemImageScaling.None
                ' Magenta pixels in the image are drawn as transparent.
                .ImageTransparentColor = Color.Magenta
                .Name = "Button"
                .Size = New Size(width, height)
                .Enabled = enabled
            End With
        Catch ex As Exception
            MsgBox(MethodInfo.GetCurrentMethod.ToString & " : " & vbCrLf & ex.Message, 16, "ERROR")
        End Try
        Return btn
    End Function

    Private Function GetComboBox(ByVal width As Integer, ByVal height As Integer, ByVal strItem As String, ByVal strSelectItem As String)
        Dim cmb As New ToolStripComboBox
        Dim arrStr() As String = Nothing

        Try
            ' Items are added only when the list contains a comma; a requested selection not among
            ' the items leaves nothing selected.
            If InStr(strItem, ",", CompareMethod.Binary) > 0 Then
                arrStr = strItem.Split(",")
                For i As Integer = 0 To UBound(arrStr)
                    cmb.Items.Add(arrStr(i))
                Next
                If cmb.Items.Count > 0 Then
                    cmb.SelectedItem = strSelectItem
                End If
            End If

            ' DropDownList stops users typing free text, so only listed values can be picked.
            cmb.DropDownStyle = ComboBoxStyle.DropDownList
            cmb.FlatStyle = FlatStyle.Standard
            cmb.Name = "ComboBox"
            cmb.Size = New Size(width, height)

        Catch ex As Exception
            MsgBox(MethodInfo.GetCurrentMethod.ToString & " : " & vbCrLf & ex.Message, 16, "ERROR")
        End Try

        Return cmb
    End Function

    Private Function GetTextBox(ByVal width As Integer, ByVal height As Integer, ByVal text As String)
        Dim txt As New ToolStripTextBox
        Try
            If text Is Nothing Then
                text = ""
            End If
            text = text.Trim
            txt.Name = "TextBox"
            ' Typed values are capped at 20 characters.
            txt.MaxLength = 20
            txt.Size = New Size(width, height)
            ' Mono sizes a hosted text box to its text when the strip is laid out (0 px when empty), so the width is kept as its minimum.
            txt.TextBox.MinimumSize = txt.Size
            txt.Text = text

        Catch ex As Exception
            MsgBox(MethodInfo.GetCurrentMethod.ToString & " : " & vbCrLf & ex.Message, 16, "ERROR")
        End Try
        Return txt
    End Function

    Private Function GetLabel(ByVal width As Integer, ByVal height As Integer, ByVal text As String)
        Dim lbl As New ToolStripLabel
        Try
            If text Is Nothing Then
                text = ""
            End If
            text = text.Trim
            lbl.AutoSize = False
            ' The item is named after its text; empty text shows the placeholder "Label" instead.
            lbl.Name = text
            lbl.Size = New Size(width, height)
            lbl.TextAlign = ContentAlignment.MiddleLeft
            lbl.Text = text
            If text = "" Then
                lbl.Text = "Label"
            End If

        Catch ex As Exception
            MsgBox(MethodInfo.GetCurrentMethod.ToString & " : " & vbCrLf & ex.Message, 16, "ERROR")
        End Try
        Return lbl
    End Function

    Private Function GetToolStripSeparator()
        Dim sep As New ToolStripSeparator
        Return sep
    End Function

    ''' <summary>
    ''' Builds every strip item from the current property values, which at construction are the
    ''' field defaults, then applies the layout for the current ControlType.
    ''' </summary>
    Private Sub InitialControl()
        Me.SuspendLayout()
        tsSeparatStart = GetToolStripSeparator()
        tsbtnImg1 = GetButton(img1, 22, 23, False)
        tsSeparatButton = GetToolStripSeparator()
        tsbtnImg2 = GetButton(img2, 22, 23, False)
        CheckBoxHost = GetCheckBox("Tahoma", 8, "Show", 10)
        tsSeparatConditionName = GetToolStripSeparator()
        tslblConditionName = GetLabel(144, 22, ConditionName)

        tsSeparatConditionList = GetToolStripSeparator()
        tscmbConditionList = GetComboBox(95, 25, ConditionList, ComparisionName)
        tsSeparatHideCol = GetToolStripSeparator()
        tscboHideCol = GetComboBox(20, 25, HideColList, HideCol.ToString)

        tsSeparatValue1 = GetToolStripSeparator()
        tstxtConditionValue1 = GetTextBox(75, 25, ValueCondition1)
        tsSeparatValue2 = GetToolStripSeparator()
        ' The second value box is seeded from ValueCondition1 as well.
        tstxtConditionValue2 = GetTextBox(75, 25, ValueCondition1)

        tsSeparatSortType = GetToolStripSeparator()
        tslblSortType = GetLabel(85, 22, SortType.ToString)
        tscboSortType = GetComboBox(88, 25, SortList, SortType.ToString)
        tsSeparatDropDown = GetToolStripSeparator()
        ' The selected value goes through CInt like SetValueCondition1, so ValueCondition1 must
        ' convert to an integer here.
        tscboDropDown = GetComboBox(75, 25, ValueList, CStr(CInt(ValueCondition1)))

        tsSeparatorEnd = GetToolStripSeparator()

        ' Array order sets the left-to-right order, so the hide-column combo appears before the
        ' comparison list even though it is created after it.
        tsControl.Items.AddRange(New System.Windows.Forms.ToolStripItem() _
                                 {tsSeparatStart, tsbtnImg1, tsSeparatButton, tsbtnImg2, _
                                  CheckBoxHost, tsSeparatConditionName, tslblConditionName, _
                                  tsSeparatHideCol, tscboHideCol, _
                                  tsSeparatConditionList, tscmbConditionList, tsSeparatValue1, tstxtConditionValue1, _
                                  tsSeparatValue2, tstxtConditionValue2, tsSeparatSortType, tscboSortType, tslblSortType, tsSeparatDropDown, tscboDropDown, _
                                  tsSeparatorEnd})
        tsControl.BackColor = Color.White
        tsControl.GripStyle = ToolStripGripStyle.Hidden
        tsControl.Location = New Point(0, 100)
        tsControl.RenderMode = ToolStripRenderMode.System
        tsControl.Size = New Size(490, 25)
        ' Fill docking sizes the strip to the control, so the Location and Size above are only
        ' initial values.
        tsControl.Dock = DockStyle.Fill
        tsControl.Font = New Font("Microsoft Sans Serif", 8)
        Me.Controls.Add(tsControl)
        Me.SetControlType()
        Me.SetSortable()
        ' False resumes layout without forcing an immediate layout pass.
        Me.ResumeLayout(False)
    End Sub

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        tsControl = New ToolStrip
        ' Must exist before InitialControl, because GetCheckBox configures and wraps this
        ' instance.
        CheckBox = New CheckBox
        InitialControl()
    End Sub

    ''' <summary>
    ''' Each event passes the row itself, so one handler on a parent can serve many rows and tell
    ''' them apart.
    ''' </summary>
    Public Event ComboBox_SelectedIndexChanged(ByVal oCon As ConditionControl)
    Public Event OrderingUp_Click(ByVal oCon As ConditionControl)
    Public Event OrderingDown_Click(ByVal oCon As ConditionControl)


    Private Sub tscmbConditionList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tscmbConditionList.SelectedIndexChanged
        If tscmbConditionList.SelectedItem IsNot Nothing Then
            ' Writes the field directly rather than the property, so the combo isn't reselected
            ' from inside its own change event; the event is raised even when nothing is selected.
            _ComparisionName = tscmbConditionList.SelectedItem.ToString
        End If
        RaiseEvent ComboBox_SelectedIndexChanged(Me)
    End Sub

    Private Sub tscboHideCol_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tscboHideCol.SelectedIndexChanged
        ' Matching is trimmed and case-insensitive; any other item leaves HideCol unchanged,
        ' though CheckHideColumn still runs.
        Dim strSelectItem As String = CType(sender, ToolStripComboBox).SelectedItem.ToString.Trim.ToUpper
        If strSelectItem = "YES" Then
            Me.HideCol = enumHideCol.Yes
        ElseIf strSelectItem = "NO" Then
            Me.HideCol = enumHideCol.No
        End If
        Me.CheckHideColumn()
    End Sub

    Private Sub tsbtnImg1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbtnImg1.Click
        ' Clicks arrive only when the buttons are enabled, which SetControlType does in the
        ' Ordering layout; Fixed disables them.
        RaiseEvent OrderingUp_Click(Me)
    End Sub

    Private Sub tsbtnImg2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbtnImg2.Click
        RaiseEvent OrderingDown_Click(Me)
    End Sub
End Class
