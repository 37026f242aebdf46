''' <summary>
''' Builds a one-row ToolStrip editor for a single query condition: two image buttons, a check box,
''' a name label, a comparison combo, two value text boxes, a sort selector and a value drop-down.
''' The constructor creates the strip and the check box, then InitialControl builds every item
''' through the item builders, adds them in a fixed order and applies the ControlType and Sortable
''' visibility rules. Each public property keeps a private backing field and pushes its value into
''' the matching item. The text-box and check-box change handlers copy user edits straight back into
''' those fields without going through the setters. Combo selection and button clicks are passed to
''' the host as events that carry the control itself.
''' </summary>
Public Class ConditionControl

    ''' <summary>
    ''' Starting images for the two buttons in InitialControl; SetControlType replaces the button
    ''' images for Ordering and Fixed, so these only matter until a type is applied.
    ''' </summary>
    Private img1 As Image = My.Resources.ResourceImage.PushpinHS
    Private img2 As Image = My.Resources.ResourceImage.PushpinHS
    ''' <summary>
    ''' InitialControl reads these fields during construction, so their initial values are what the
    ''' items first show; _ValueCondition1 and _ValueCondition2 start as Nothing.
    ''' </summary>
    Private _ConditionName As String = ""
    Private _Sortable As Boolean = True
    Private _ControlType As enumControlType = enumControlType.Fixed
    Private _SizeWidth As Integer = 0
    Private _SizeHeight As Integer = 0
    Private _ConditionList As String = ""
    Private _ValueCondition1 As String
    Private _ValueCondition2 As String
    Private _ComparisionName As String = ""
    Private _SortType As enumSortType = enumSortType.Descending
    Private _SortList As String = "Ascending,Descending"
    Private _Checked As Boolean = False
    Private _ValueList As String = ""


    ' using raise event
    Public Event ComboBox_SelectedIndexChanged(ByVal oCon As ConditionControl)
    ''' <summary>
    ''' Each event passes Me, so one host handler can serve many rows and still tell which row
    ''' fired.
    ''' </summary>
    Public Event OrderingUp_Click(ByVal oCon As ConditionControl)
    Public Event OrderingDown_Click(ByVal oCon As ConditionControl)


    Public Property ValueList() As String
        Get
            Return _ValueList
        End Get
        Set(ByVal Value As String)
            ' Unlike the other list setters, this one has no change test, so every assignment
            ' clears and refills the drop-down.
            _ValueList = Value
            SetValueList()
        End Set
    End Property

    ''' <summary>
    ''' Returns the value last assigned here or last set by a click on the box.
    ''' </summary>
    Public Property [Checked]() As [Boolean]
        Get
            Return _Checked
        End Get
        Set(ByVal Value As [Boolean])
            _Checked = Value
            ' Assigning CheckBox.Checked raises CheckedChanged, which writes the same value back
            ' into _Checked.
            CheckBox.Checked = _Checked
        End Set
    End Property

    Public Property SortList() As String
        Get
            Return _SortList
        End Get
        Set(ByVal Value As String)
            ' Only stored: the sort combo's items come from this field's value when InitialControl
            ' runs inside the constructor.
            _SortList = Value
        End Set
    End Property

    Public Property SortType() As enumSortType
        Get
            Return _SortType
        End Get
        Set(ByVal Value As enumSortType)
            _SortType = Value
            ' Both the combo and the label are updated because SetSortable decides which of the
            ' two is visible.
            Me.tscboSortType.SelectedItem = _SortType.ToString()
            Me.tslblSortType.Text = _SortType.ToString()
        End Set
    End Property

    Public Property ComparisionName() As String
        Get
            Return _ComparisionName
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so assigning "" while the field
            ' is still Nothing leaves it Nothing and changes no item.
            If Value <> _ComparisionName Then
                _ComparisionName = Value
                SetComparisionName()
            End If
        End Set
    End Property
    Private Sub SetComparisionName()
        ' If ConditionList has not filled the combo yet, the selection is skipped and is not
        ' reapplied later, so set ConditionList before ComparisionName.
        If Me.tscmbConditionList.Items.Count > 0 Then Me.tscmbConditionList.SelectedItem = _ComparisionName
    End Sub


    Public Property ValueCondition2() As String
        Get
            Return _ValueCondition2
        End Get
        Set(ByVal Value As String)
            If Value <> _ValueCondition2 Then
                _ValueCondition2 = Value
                ' The text box's TextChanged handler copies the text back into the field, so the
                ' getter also returns whatever the user typed.
                SetValueCondition2()
            End If
        End Set
    End Property
    Private Sub SetValueCondition2()
        Me.tstxtConditionValue2.Text = _ValueCondition2
    End Sub


    Public Property ValueCondition1() As String
        Get
            Return _ValueCondition1
        End Get
        Set(ByVal Value As String)
            If Value <> _ValueCondition1 Then
                _ValueCondition1 = Value
                SetValueCondition1()
            End If
        End Set
    End Property
    ''' <summary>
    ''' For DropDown an empty drop-down is skipped here, but SetValueList selects ValueCondition1
    ''' after each refill, so ValueList may also be set after this value.
    ''' </summary>
    Private Sub SetValueCondition1()

        If ControlType = enumControlType.DropDown Then
            ' Set ControlType to DropDown first, or the value goes to the text box
            ' instead.
            If Me.tscboDropDown.Items.Count > 0 Then Me.tscboDropDown.SelectedItem = _ValueCondition1
        Else
            Me.tstxtConditionValue1.Text = _ValueCondition1
        End If
    End Sub


    Public Property ConditionList() As String
        Get
            Return _ConditionList
        End Get
        Set(ByVal Value As String)
            If Value <> _ConditionList Then
                _ConditionList = Value
                SetConditionList()
            End If
        End Set
    End Property
    Private Sub SetConditionList()

        ' The InStr test is already covered by the non-empty test. Split keeps empty entries, so
        ' "a,,b" adds three items, the middle one empty. The list is cleared before the new
        ' items are added.
        Me.tscmbConditionList.Items.Clear()
        If InStr(_ConditionList, ",") > 0 OrElse _ConditionList <> "" Then
            Dim strItem() As String = Nothing
            strItem = _ConditionList.Split(","c)
            For i As Integer = 0 To UBound(strItem)
                Me.tscmbConditionList.Items.Add(strItem(i))
            Next
            ' Caps the popup list at 200 pixels tall; the combo scrolls once more items are added.
            Me.tscmbConditionList.DropDownHeight = 200

        End If

    End Sub
    Private Sub SetValueList()

        Me.tscboDropDown.Items.Clear()
        ' Same split rule as SetConditionList: "1,2,3" gives three entries, and "" leaves the
        ' drop-down empty with no selection.
        If InStr(_ValueList, ",") > 0 OrElse _ValueList <> "" Then
            Dim strItem() As String = Nothing
            strItem = _ValueList.Split(","c)
            For i As Integer = 0 To UBound(strItem)
                Me.tscboDropDown.Items.Add(strItem(i))
            Next
            ' Selects the current ValueCondition1 so that a value set before the list arrives
            ' still shows.
            Me.tscboDropDown.SelectedItem = Me.ValueCondition1
        End If

    End Sub

    ''' <summary>
    ''' SizeHeight and SizeWidth are only stored; nothing in this class reads them.
    ''' </summary>
    Public Property SizeHeight() As Integer
        Get
            Return _SizeHeight
        End Get
        Set(ByVal Value As Integer)
            _SizeHeight = Value

        End Set
    End Property

    Public Property SizeWidth() As Integer
        Get
            Return _SizeWidth
        End Get
        Set(ByVal Value As Integer)
            _SizeWidth = Value

        End Set
    End Property


    Public Property ControlType() As enumControlType
        Get
            Return _ControlType
        End Get
        Set(ByVal Value As enumControlType)
            _ControlType = Value
            SetControlType()
        End Set
    End Property
    Private Sub SetControlType()

        ' Every item is first made visible and then hidden per type, so switching types never
        ' keeps items that an earlier type hid.
        Me.tsbtnImg1.Visible = True
        Me.tsSeparatButton.Visible = True
        Me.tsbtnImg2.Visible = True
        Me.CheckBoxHost.Visible = True
        Me.CheckBox.Visible = True
        Me.tsSeparatValue1.Visible = True
        Me.tstxtConditionValue1.Visible = True
        Me.tsSeparatValue2.Visible = True
        Me.tstxtConditionValue2.Visible = True
        Me.tsSeparatSortType.Visible = True
        ' _ControlType already holds the new type, so for DropDown this call skips the sort items
        ' and the DropDown branch hides them.
        SetSortable()
        Me.tsSeparatDropDown.Visible = False
        Me.tscboDropDown.Visible = False

        ' Showed hides only the two buttons and their separator, keeping the check box and the
        ' value and sort items.
        If _ControlType = enumControlType.Showed Then
            Me.tsbtnImg1.Visible = False
            Me.tsSeparatButton.Visible = False
            Me.tsbtnImg2.Visible = False
        ElseIf _ControlType = enumControlType.Ordering Then '  3-13-2009
            Me.CheckBoxHost.Visible = False

            Me.tsbtnImg1.Image = My.Resources.ResourceImage.arrow_1
            Me.tsbtnImg2.Image = My.Resources.ResourceImage.arrow_0
            Me.tsbtnImg1.Enabled = True
            Me.tsbtnImg2.Enabled = True
        ElseIf _ControlType = enumControlType.DropDown Then
            Me.CheckBoxHost.Visible = False
            Me.CheckBox.Visible = False

            Me.tsSeparatValue1.Visible = False
            Me.tstxtConditionValue1.Visible = False

            Me.tsSeparatValue2.Visible = False
            Me.tstxtConditionValue2.Visible = False

            Me.tsSeparatSortType.Visible = False
            Me.tscboSortType.Visible = False
            Me.tslblSortType.Visible = False

            Me.tsSeparatDropDown.Visible = True
            Me.tscboDropDown.Visible = True

        Else 'enumControlType.Fixed
            Me.CheckBoxHost.Visible = False

            Me.tsbtnImg1.Image = My.Resources.ResourceImage.PushpinHS
            Me.tsbtnImg2.Image = My.Resources.ResourceImage.PushpinHS
            Me.tsbtnImg1.Enabled = False
            Me.tsbtnImg2.Enabled = False
        End If
    End Sub


    Public Property Sortable() As [Boolean]
        Get
            Return _Sortable
        End Get
        Set(ByVal Value As [Boolean])
            _Sortable = Value
            SetSortable()
        End Set
    End Property
    Private Sub SetSortable()

        ' Shows the editable combo when sortable, or otherwise the read-only label with the same
        ' text; DropDown is left alone because SetControlType hides both there.
        If _ControlType <> enumControlType.DropDown Then
            Me.tscboSortType.Visible = _Sortable
            Me.tslblSortType.Visible = Not _Sortable
        End If

    End Sub

    Public Property ConditionName() As String
        Get
            Return _ConditionName
        End Get
        Set(ByVal Value As String)
            If Value <> _ConditionName Then
                _ConditionName = Value
                SetConditionName()
            End If
        End Set
    End Property
    Private Sub SetConditionName()
        Me.tslblConditionName.Text = _ConditionName

    End Sub

#Region "Item builders"

    ''' <summary>
    ''' Configures the shared CheckBox field, which must already exist, and wraps it in a
    ''' ToolStripControlHost; the font arguments apply to the host. On an exception it shows a
    ''' message box and returns whatever host was built, possibly Nothing.
    ''' </summary>
    Private Function GetCheckBox(ByVal fontname As String, ByVal fontsize As Integer, ByVal text As String, ByVal width As Integer) As Object


        Dim objControlHost As ToolStripControlHost = Nothing
        Try

            ' set up checkbox
            CheckBox.AutoSize = True
            CheckBox.Text = text
            CheckBox.Font = New Font("Microsoft Sans Serif", 8)
            ' An alpha of 0 makes the check box background fully transparent, so the strip's white
            ' shows through.
            CheckBox.BackColor = Color.FromArgb(0, 255, 0, 0)
            CheckBox.Padding = New Padding(3, 5, 0, 0)
            CheckBox.Width = 50

            CheckBox.BringToFront()

            ' ToolStripControlHost object is hosted by the ToolStrip object.
            objControlHost = New ToolStripControlHost(CheckBox)
            objControlHost.Font = New Font(fontname, fontsize)


            ' set addtional property
            objControlHost.AutoSize = True  ' set to true to auto-size according to its hosted control

        Catch ex As Exception
            MsgBox("GetCheckBox")
        End Try


        Return objControlHost

    End Function


    ''' <summary>
    ''' Builds an image-only button; with scaling off the image keeps its own size, and its magenta
    ''' pixels are drawn as transparent.
    ''' </summary>
    Private Function GetButton(ByVal image As Image, ByVal width As Integer, ByVal height As Integer, ByVal enabled As Boolean) As Object

        Dim oButtonImg As New ToolStripButton

        Try
            ' create button 

            oButtonImg.DisplayStyle = ToolStripItemDisplayStyle.Image
            oButtonImg.Image = image
            oButtonImg.ImageScaling = ToolStripItemImageScaling.None
            oButtonImg.ImageTransparentColor = Color.Magenta
            oButtonImg.Name = "Button"
            oButtonImg.Size = New System.Drawing.Size(width, height)

            ' set addtional property
            oButtonImg.Enabled = enabled

        Catch ex As Exception
            MsgBox("GetButton")
        End Try

        Return oButtonImg

    End Function

    ''' <summary>
    ''' Items are only added when the string contains a comma, so a single entry with no comma gives
    ''' an empty combo and no selection, unlike SetConditionList.
    ''' </summary>
    Private Function GetComboBox(ByVal width As Integer, ByVal height As Integer, ByVal strItem As String, ByVal strSelectItem As String) As Object

        Dim cboConditionList As New ToolStripComboBox

        Try
            ' create combobox
            Dim strItem1() As String = Nothing
            If InStr(strItem, ",") > 0 Then
                strItem1 = strItem.Split(","c)
                For i As Integer = 0 To UBound(strItem1)
                    cboConditionList.Items.Add(strItem1(i))
                Next
                If cboConditionList.Items.Count > 0 Then cboConditionList.SelectedItem = strSelectItem
            End If

            ' DropDownList style lets the user pick only listed entries and not type free text.
            cboConditionList.DropDownStyle = ComboBoxStyle.DropDownList
            cboConditionList.FlatStyle = FlatStyle.Standard

            cboConditionList.Name = "ComboBox"
            cboConditionList.Size = New System.Drawing.Size(width, height)

        Catch ex As Exception
            MsgBox("GetComboBox")
        End Try

        Return cboConditionList

    End Function

    Private Function GetTextBox(ByVal width As Integer, ByVal height As Integer, ByVal text As String) As Object

        Dim txtValue As New ToolStripTextBox
        Try
            ' create textbox
            txtValue.Name = "TextBox"
            ' Limits typing to 20 characters; text assigned in code, as by the ValueCondition
            ' setters, is not cut by MaxLength.
            txtValue.MaxLength = 20
            txtValue.Size = New Size(width, height)
            ' Mono sizes a hosted text box to its text when the strip is laid out (1 pixel wide), so the width is kept as its minimum.
            txtValue.TextBox.MinimumSize = txtValue.Size
            txtValue.Text = text

        Catch ex As Exception
            MsgBox("GetTextBox")
        End Try

        Return txtValue

    End Function

    ''' <summary>
    ''' AutoSize is off so the given width holds; an empty text shows the placeholder "Label", and
    ''' the item's Name is set to the text.
    ''' </summary>
    Private Function GetLabel(ByVal width As Integer, ByVal height As Integer, ByVal text As String) As Object
        Dim lblName As New ToolStripLabel
        Try
            ' create label
            lblName.AutoSize = False
            lblName.Name = text
            lblName.Size = New Size(width, height)
            lblName.TextAlign = ContentAlignment.MiddleLeft
            lblName.Text = text
            If text = "" Then
                lblName.Text = "Label"
            End If
        Catch ex As Exception
            MsgBox("GetLabel")
        End Try

        Return lblName

    End Function

    Private Function GetToolStripSeparator() As Object
        Dim objToolStripSeparator As New ToolStripSeparator

        Return objToolStripSeparator

    End Function

#End Region


    ''' <summary>
    ''' Builds every item from the current property values, which are still the field defaults
    ''' during construction, and adds them in the order they appear left to right. Layout is
    ''' suspended until all items are in place.
    ''' </summary>
    Private Sub InitialControl()

        Me.SuspendLayout()

        Me.tsSeparatStart = DirectCast(GetToolStripSeparator(), System.Windows.Forms.ToolStripSeparator)

        Me.tsbtnImg1 = DirectCast(GetButton(img1, 22, 23, False), ToolStripButton)
        Me.tsSeparatButton = DirectCast(GetToolStripSeparator(), System.Windows.Forms.ToolStripSeparator)

        Me.tsbtnImg2 = DirectCast(GetButton(img2, 22, 23, False), ToolStripButton)

        Me.CheckBoxHost = DirectCast(GetCheckBox("Tahoma", 8, "Show", 10), ToolStripControlHost)

        Me.tsSeparatConditionName = DirectCast(GetToolStripSeparator(), ToolStripSeparator)

        tslblConditionName = DirectCast(GetLabel(175, 22, ConditionName), System.Windows.Forms.ToolStripLabel)
        Me.tsSeparatConditionList = DirectCast(GetToolStripSeparator(), System.Windows.Forms.ToolStripSeparator)

        tscmbConditionList = DirectCast(GetComboBox(88, 25, ConditionList, ComparisionName), ToolStripComboBox)

        tsSeparatValue1 = DirectCast(GetToolStripSeparator(), System.Windows.Forms.ToolStripSeparator)

        tstxtConditionValue1 = DirectCast(GetTextBox(75, 25, ValueCondition1), System.Windows.Forms.ToolStripTextBox)

        Me.tsSeparatValue2 = DirectCast(GetToolStripSeparator(), System.Windows.Forms.ToolStripSeparator)

        Me.tstxtConditionValue2 = DirectCast(GetTextBox(75, 25, ValueCondition1), System.Windows.Forms.ToolStripTextBox)

        Me.tsSeparatSortType = DirectCast(GetToolStripSeparator(), System.Windows.Forms.ToolStripSeparator)

        Me.tslblSortType = DirectCast(GetLabel(85, 22, SortType.ToString), System.Windows.Forms.ToolStripLabel)

        Me.tscboSortType = DirectCast(GetComboBox(83, 25, SortList, SortType.ToString), System.Windows.Forms.ToolStripComboBox)

        Me.tsSeparatDropDown = DirectCast(GetToolStripSeparator(), System.Windows.Forms.ToolStripSeparator) 'ADD 5/23/2009 5:34 PM

        ' ValueCondition1 passes through CInt and CStr before it is used as the drop-down's
        ' selection.
        Me.tscboDropDown = DirectCast(GetComboBox(75, 25, ValueList, CStr(CInt(ValueCondition1))), System.Windows.Forms.ToolStripComboBox) 'ADD 5/23/2009 5:34 PM
        Me.tsSeparatorEnd = DirectCast(GetToolStripSeparator(), System.Windows.Forms.ToolStripSeparator)
        ' This array order is the on-screen order; SetControlType only toggles visibility and
        ' never reorders items.
        Me.tsControl.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsSeparatStart, _
        Me.tsbtnImg1, Me.tsSeparatButton, Me.tsbtnImg2, Me.CheckBoxHost, Me.tsSeparatConditionName, _
        Me.tslblConditionName, Me.tsSeparatConditionList, Me.tscmbConditionList, Me.tsSeparatValue1, Me.tstxtConditionValue1, _
        Me.tsSeparatValue2, Me.tstxtConditionValue2, Me.tsSeparatSortType, Me.tscboSortType, Me.tslblSortType, _
        Me.tsSeparatDropDown, Me.tscboDropDown, Me.tsSeparatorEnd})

        ' tsControl
        Me.tsControl.BackColor = System.Drawing.Color.White
        Me.tsControl.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsControl.Location = New System.Drawing.Point(0, 100)
        Me.tsControl.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tsControl.Size = New System.Drawing.Size(490, 25)
        ' Dock Fill sizes and positions the strip to the whole user control, overriding the
        ' Location and Size set above.
        Me.tsControl.Dock = DockStyle.Fill

        ' for forms
        Me.tsControl.Font = New Font("Microsoft Sans Serif", 8)
        ' The strip is added only after all item fields are assigned, because the visibility pass
        ' that follows touches every one of them.
        Me.Controls.Add(Me.tsControl)

        ' apply type 
        SetControlType()

        ' apply sortable
        SetSortable()

        Me.ResumeLayout(False)

    End Sub

    Public Sub New()

        MyBase.New()
        InitializeComponent()
        ' tsControl and CheckBox must be created before InitialControl, since GetCheckBox
        ' configures CheckBox and InitialControl adds the items to tsControl.
        tsControl = New ToolStrip
        CheckBox = New CheckBox
        InitialControl()

    End Sub


    Private Sub tscmbConditionList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tscmbConditionList.SelectedIndexChanged

        ' Also fires for selections made in code, such as through the ComparisionName setter, not
        ' just for user picks.
        RaiseEvent ComboBox_SelectedIndexChanged(Me)


    End Sub

    Private Sub tstxtConditionVal1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tstxtConditionValue1.TextChanged
        ' Writes the field directly, not through the setter, so typing causes no loop; the
        ' setter's own Text assignment comes back here with the same value.
        _ValueCondition1 = Me.tstxtConditionValue1.Text
    End Sub
    Private Sub tstxtConditionVal2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tstxtConditionValue2.TextChanged
        _ValueCondition2 = Me.tstxtConditionValue2.Text
    End Sub
    Private Sub CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox.CheckedChanged
        ' Keeps _Checked matching user clicks, which is the value the Checked getter returns.
        _Checked = CheckBox.Checked
    End Sub


    Private Sub tsbtnImg1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnImg1.Click

        ' In Fixed this button is disabled and in Showed it is hidden, so clicks from those types
        ' never raise these events.
        RaiseEvent OrderingUp_Click(Me)
    End Sub

    Private Sub tsbtnImg2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnImg2.Click

        RaiseEvent OrderingDown_Click(Me)

    End Sub
End Class
