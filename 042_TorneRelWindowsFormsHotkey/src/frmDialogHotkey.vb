''' <summary>
''' Shows a dialog for giving hotkeys to named templates: a list view of template names with their
''' hotkey text, and an on-screen keyboard painted into PictureBox1 from a table of key cells built
''' when the form loads. A caller reports a key code through PressHotKey, which shows its name in
''' LabelHotkey and highlights the matching key cell together with any modifier cells. The Assign
''' button stores that last code's name on the selected row after a duplicate check and raises
''' AssignHotkey, while the Clear and Reset buttons raise ClearHotkey and ResetHotkey for the owner
''' to act on. The public list and label methods pass their work to the UI thread with Invoke, so
''' background threads can fill the list. The selected row is tracked in CurItem, which the list's
''' selection event or SelectIndexListview sets.
''' </summary>
Public Class frmDialogHotkey

#Region "ToolStripCommandButton"
    ''' <summary>
    ''' One key of the on-screen keyboard: its caption and the left, top and width of its rectangle
    ''' in PictureBox1 pixels. DrawCell fixes the height at 20.
    ''' </summary>
    Private Structure MyCell
        Dim text As String
        Dim x As Integer
        Dim y As Integer
        Dim width As Integer
    End Structure
    ''' <summary>
    ''' Reused scratch value while the table is parsed. MyCell is a structure, so each
    ''' HotkeyCell.Add boxes its own copy and later changes to CellTemp don't reach cells already
    ''' added.
    ''' </summary>
    Dim CellTemp As New MyCell
    ''' <summary>
    ''' Key cells in the order they are parsed at load: 0 is ESC, 1–12 are F1–F12, 13–22 are digits
    ''' 0–9, 23–48 are A–Z, 49–57 are the nine uncaptioned keys, 58 Tab, 59 Cabs, 60–61 Shift, 62–63
    ''' Ctrl, 64–65 Alt, 66 Spacebar. PressHotKey indexes these positions directly.
    ''' </summary>
    Dim HotkeyCell As New ArrayList
    ''' <summary>
    ''' Cells currently drawn as pressed, so the next PressHotKey can repaint them in the normal
    ''' colour first.
    ''' </summary>
    Dim LastPress As New ArrayList
    ''' <summary>
    ''' The code from the most recent PressHotKey. Assign uses it to get the hotkey name and passes
    ''' it in AssignHotkey. It stays 0 until PressHotKey runs.
    ''' </summary>
    Dim LastParam As Integer = 0
#End Region

#Region "Event"
    ''' <summary>
    ''' Raised only by the Assign button, with the template name from LabelTemplateName and the raw
    ''' LastParam code, not the displayed name.
    ''' </summary>
    Public Event AssignHotkey(ByVal NameTemplate As String, ByVal Hotkey As Integer)
    Public Event ClearHotkey(ByVal NameTemplate As String)
    ''' <summary>
    ''' Passes the list view itself, so the handler can rebuild its rows.
    ''' </summary>
    Public Event ResetHotkey(ByRef LV As System.Windows.Forms.ListView)
    Public Event ItemChanged(ByRef NameTemplate As String)
    Public Event SendErrorMsg(ByVal strMethodName As String, ByVal strErrorMsg As String)
#End Region

#Region "Property Common"
    ''' <summary>
    ''' Kept in HotkeyModule, not on the form, so every instance shares one dictionary and it lives
    ''' on after the form closes.
    ''' </summary>
    Public Property dictHotKeys() As Dictionary(Of Integer, String)
        Get
            Return HotkeyModule._dictHotKeys
        End Get
        Set(ByVal value As Dictionary(Of Integer, String))
            HotkeyModule._dictHotKeys = value
        End Set
    End Property

    Public Property ListView1() As System.Windows.Forms.ListView
        Get
            Return Me.ListViewHotkey
        End Get
        Set(ByVal value As System.Windows.Forms.ListView)
            Me.ListViewHotkey = value
        End Set
    End Property
#End Region

#Region "Interface"
    ''' <summary>
    ''' Param is a key code: 1–12 are F1–F12 alone, and the bands 49–96, 97–144, 201–248, 249–296
    ''' and 301–348 add modifiers to a base cell from 1 to 48. Codes outside these bands, including
    ''' 0, only update the label and clear the old highlight. Highlights are drawn straight onto the
    ''' control, and the Paint handler redraws every cell unpressed, so they last only until the
    ''' next repaint.
    ''' </summary>
    Public Sub PressHotKey(ByVal Param As Integer)
        Try
            Dim tempint As Integer
            Dim c As Integer

            ' A negative code shows "-". Any code of zero or more goes through GetHotKeysName,
            ' including 0 and codes in unhighlighted gaps such as 150.
            If Param >= 0 Then
                SetControlText(Me.LabelHotkey, GetHotKeysName(Param))
            Else
                SetControlText(Me.LabelHotkey, "-")
            End If
            ' Recorded before drawing, so even if a cell lookup below throws, Assign still acts on
            ' this code.
            LastParam = Param
            c = 0
            tempint = 0
            'Erase Last Click
            If (LastPress.Count > 0) Then
                ' Un-highlights what the previous call drew, so only one combination is shown at a
                ' time.
                For c = 0 To LastPress.Count - 1
                    Me.DrawCell(GetGraphics(), DirectCast(LastPress.Item(c), MyCell), False)
                Next
                LastPress.Clear()
            End If

            ' Plain function keys: the code is the cell index itself, so 5 lights F5.
            If Param >= 1 And Param <= 12 Then
                tempint = Param
                Me.DrawCell(GetGraphics(), DirectCast(HotkeyCell.Item(tempint), MyCell), True)
                LastPress.Add(HotkeyCell.Item(tempint))
            ElseIf Param >= 49 And Param <= 96 Then
                ' 49–96 means Alt: both Alt cells (64, 65) light, then cell Param−48. For example,
                ' 71 gives 71−48 = 23, which is "A".
                tempint = 64
                Me.DrawCell(GetGraphics(), DirectCast(HotkeyCell.Item(tempint), MyCell), True)
                LastPress.Add(HotkeyCell.Item(tempint))
                tempint = 65
                Me.DrawCell(GetGraphics(), DirectCast(HotkeyCell.Item(tempint), MyCell), True)
                LastPress.Add(HotkeyCell.Item(tempint))
                'Nokhet
                tempint = Param - 48
                ' Param−48 falls in 1–48, covering the F keys, the digits and the letters.
                Me.DrawCell(GetGraphics(), DirectCast(HotkeyCell.Item(tempint), MyCell), True)
                LastPress.Add(HotkeyCell.Item(tempint))
            ElseIf Param >= 97 And Param <= 144 Then
                ' 97–144 means Ctrl: both Ctrl cells (62, 63) light, plus cell Param−96. For
                ' example, 110 gives 14, which is digit "1".
                tempint = 62
                Me.DrawCell(GetGraphics(), DirectCast(HotkeyCell.Item(tempint), MyCell), True)
                LastPress.Add(HotkeyCell.Item(tempint))
                tempint = 63
                Me.DrawCell(GetGraphics(), DirectCast(HotkeyCell.Item(tempint), MyCell), True)
                LastPress.Add(HotkeyCell.Item(tempint))
                'Dai So
                tempint = Param - 96
                Me.DrawCell(GetGraphics(), DirectCast(HotkeyCell.Item(tempint), MyCell), True)
                LastPress.Add(HotkeyCell.Item(tempint))
            ElseIf Param >= 201 And Param <= 248 Then
                ' 201–248 means Ctrl+Alt: cells 62–65 light, plus cell Param−200. For example, 223
                ' gives 23, "A".
                tempint = 62
                Me.DrawCell(GetGraphics(), DirectCast(HotkeyCell.Item(tempint), MyCell), True)
                LastPress.Add(HotkeyCell.Item(tempint))
                tempint = 63
                Me.DrawCell(GetGraphics(), DirectCast(HotkeyCell.Item(tempint), MyCell), True)
                LastPress.Add(HotkeyCell.Item(tempint))
                tempint = 64
                Me.DrawCell(GetGraphics(), DirectCast(HotkeyCell.Item(tempint), MyCell), True)
                LastPress.Add(HotkeyCell.Item(tempint))
                tempint = 65
                Me.DrawCell(GetGraphics(), DirectCast(HotkeyCell.Item(tempint), MyCell), True)
                LastPress.Add(HotkeyCell.Item(tempint))
                'Nokhet
                tempint = Param - 200
                Me.DrawCell(GetGraphics(), DirectCast(HotkeyCell.Item(tempint), MyCell), True)
                LastPress.Add(HotkeyCell.Item(tempint))
            ElseIf Param >= 249 And Param <= 296 Then
                ' 249–296 means Shift+Alt: Shift cells 60–61 and Alt cells 64–65 light, plus cell
                ' Param−248. For example, 260 gives 12, F12.
                tempint = 60
                Me.DrawCell(GetGraphics(), DirectCast(HotkeyCell.Item(tempint), MyCell), True)
                LastPress.Add(HotkeyCell.Item(tempint))
                tempint = 61
                Me.DrawCell(GetGraphics(), DirectCast(HotkeyCell.Item(tempint), MyCell), True)
                LastPress.Add(HotkeyCell.Item(tempint))
                tempint = 64
                Me.DrawCell(GetGraphics(), DirectCast(HotkeyCell.Item(tempint), MyCell), True)
                LastPress.Add(HotkeyCell.Item(tempint))
                tempint = 65
                Me.DrawCell(GetGraphics(), DirectCast(HotkeyCell.Item(tempint), MyCell), True)
                LastPress.Add(HotkeyCell.Item(tempint))
                'Nokhet
                tempint = Param - 248
                Me.DrawCell(GetGraphics(), DirectCast(HotkeyCell.Item(tempint), MyCell), True)
                LastPress.Add(HotkeyCell.Item(tempint))
            ElseIf Param >= 301 And Param <= 348 Then
                ' 301–348 means Shift+Ctrl: cells 60–63 light, plus cell Param−300. For example,
                ' 323 gives 23, "A".
                tempint = 60
                Me.DrawCell(GetGraphics(), DirectCast(HotkeyCell.Item(tempint), MyCell), True)
                LastPress.Add(HotkeyCell.Item(tempint))
                tempint = 61
                Me.DrawCell(GetGraphics(), DirectCast(HotkeyCell.Item(tempint), MyCell), True)
                LastPress.Add(HotkeyCell.Item(tempint))
                tempint = 62
                Me.DrawCell(GetGraphics(), DirectCast(HotkeyCell.Item(tempint), MyCell), True)
                LastPress.Add(HotkeyCell.Item(tempint))
                tempint = 63
                Me.DrawCell(GetGraphics(), DirectCast(HotkeyCell.Item(tempint), MyCell), True)
                LastPress.Add(HotkeyCell.Item(tempint))
                'Nokhet
                tempint = Param - 300
                Me.DrawCell(GetGraphics(), DirectCast(HotkeyCell.Item(tempint), MyCell), True)
                LastPress.Add(HotkeyCell.Item(tempint))
            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        Finally
            ' GetGraphics caches one Graphics for the PictureBox handle. It is disposed and set to
            ' Nothing here, even after an error, so the next call creates a new one.
            If PressGraphics IsNot Nothing Then
                PressGraphics.Dispose()
                PressGraphics = Nothing
            End If
        End Try
    End Sub

    Public Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal strErrorMsg As String)
        RaiseEvent SendErrorMsg(strMethodName, strErrorMsg)
    End Sub

#End Region

#Region "Private Method"
    ''' <summary>
    ''' Set in the Finally of the Load handler, so the cell table is built at most once per form,
    ''' even if building it failed partway.
    ''' </summary>
    Private doLoad As Boolean = False
    Private Sub frmDialogHotkey_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            If (Not doLoad) Then
                Dim TempArr() As String = Nothing
                Dim ArrSpecial() As String = Nothing
                Dim i As Integer = 0
                Dim CellStr As String = ""
                ' Key layout string: entries separated by "|", each holding caption,x,y,width. The
                ' order of entries fixes the HotkeyCell indices that PressHotKey relies on.
                SetControlText(Me.LabelHotkeyTitle, My.Resources.resHotkey.TEXT_HOTKEY_TITLE)

                'F1-F12
                CellStr = "ESC,1,2,50" & _
                    "|F1,60,2,30|F2,90,2,30|F3,120,2,30|F4,150,2,30|F5,180,2,30|F6,210,2,30|F7,240,2,30|F8,270,2,30|F9,300,2,30|F10,330,2,30|F11,360,2,30" & _
                    "|F12,390,2,30"
                'Number
                CellStr &= "|0,310,27,30|1,40,27,30|2,70,27,30|3,100,27,30|4,130,27,30|5,160,27,30|6,190,27,30|7,220,27,30|8,250,27,30|9,280,27,30"
                'Letter
                CellStr &= "|A,60,71,30|B,190,93,30|C,130,93,30|D,120,71,30|E,110,49,30|F,150,71,30|G,180,71,30|H,210,71,30|I,260,49,30|J,240,71,30|K,270,71,30|L,300,71,30"
                ' Letters are added in alphabetical order, not keyboard order, so that index 23 +
                ' n is the nth letter. The x/y values place them in their QWERTY positions.
                CellStr &= "|M,250,93,30|N,220,93,30|O,290,49,30|P,320,49,30|Q,50,49,30|R,140,49,30|S,90,71,30|T,170,49,30|U,230,49,30|V,160,93,30|W,80,49,30|X,100,93,30|Y,200,49,30|Z,70,93,30"

                'Special
                CellStr &= "|,340,27,30|,370,27,30|,400,27,30|,350,49,30|,380,49,30|,330,71,30|,360,71,30|,280,93,30|,310,93,30"

                ' Entries are parsed in order, so the left and right Shift, Ctrl and Alt keys land
                ' at fixed pairs of indices. PressHotKey lights both keys of a pair for each
                ' modifier.
                CellStr &= "|Tab,1,49,50|Cabs,1,71,60|Shift,1,93,70|Shift,340,93,70"
                'End Row 6
                CellStr &= "|Ctrl,1,115,50|Ctrl,350,115,50|Alt,50,115,50|Alt,300,115,50|Spacebar,100,115,200"

                ' Each entry must have exactly four comma-separated fields, and the last three
                ' must be integers. Otherwise CInt or the array index throws, and the catch leaves
                ' the table part-built.
                TempArr = CellStr.Split(New Char() {"|"c})
                For i = 0 To TempArr.GetLength(0) - 1
                    ArrSpecial = TempArr(i).Split(New Char() {","c})
                    ' The special entries have an empty caption, so those cells are drawn as blank
                    ' keys.
                    CellTemp.text = ArrSpecial(0)
                    CellTemp.x = CInt(ArrSpecial(1))
                    CellTemp.y = CInt(ArrSpecial(2))
                    CellTemp.width = CInt(ArrSpecial(3))
                    HotkeyCell.Add(CellTemp)
                Next

                ' Widens the second column to fill the rest of the list view plus 30 pixels.
                ListViewHotkey.Columns(1).Width = (ListViewHotkey.Width - ListViewHotkey.Columns(0).Width) + 30
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        Finally
            doLoad = True
        End Try
    End Sub

    ''' <summary>
    ''' Matches the first row whose trimmed text equals the trimmed name. It sets CurItem at once
    ''' but leaves the visible selection to a TaggedTimer, whose Elapsed handler calls
    ''' SetListViewSelected. If no row matches, nothing changes.
    ''' </summary>
    Sub SelectIndexListview(ByVal Name As String)
        Dim i As Integer = 0
        Try

            For Each x As System.Windows.Forms.ListViewItem In ListViewHotkey.Items
                If x.Text.Trim = Name.Trim Then
                    CurItem = x
                    ' The timer's Tag carries the matched row, so the handler knows which row to
                    ' select without shared state.
                    Dim tmselectedTimer As TaggedTimer = New TaggedTimer(200)
                    AddHandler tmselectedTimer.Elapsed, AddressOf tmSelected_Elapsed
                    tmselectedTimer.Tag = x
                    tmselectedTimer.Start()
                    Exit For
                End If
            Next

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Can be called from any thread. A null control is ignored and a null text becomes "". Off the
    ''' UI thread, the same arguments are sent through Invoke to SetControlTextProcess.
    ''' </summary>
    Public Sub SetControlText(ByVal oitem As Object, ByVal strRet As String)
        Try
            If oitem Is Nothing Then Exit Sub
            If strRet Is Nothing Then strRet = ""
            strRet = strRet
            If (Me.InvokeRequired) Then
                Me.Invoke(New SetControlTextHandler(AddressOf SetControlTextProcess), New Object() {oitem, strRet})
                Exit Sub
            Else
                SetControlTextProcess(oitem, strRet)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Delegate Sub SetControlTextHandler(ByVal oitem As Object, ByVal strRet As String)
    ''' <summary>
    ''' Sets text by control type. Types not listed are ignored without error.
    ''' </summary>
    Private Sub SetControlTextProcess(ByVal oitem As Object, ByVal strRet As String)
        Try
            If TypeOf oitem Is System.Windows.Forms.Label Then
                ' The hotkey label is compared by name, without case. When its text would be
                ' blank, it shows "-" instead.
                If DirectCast(oitem, System.Windows.Forms.Label).Name.Trim.ToLower = "LabelHotkey".Trim.ToLower Then
                    If strRet.Trim = "" Then
                        strRet = "-"
                    End If
                End If
                DirectCast(oitem, System.Windows.Forms.Label).Text = strRet
            ElseIf TypeOf oitem Is System.Windows.Forms.ToolStripStatusLabel Then
                DirectCast(oitem, System.Windows.Forms.ToolStripStatusLabel).Text = strRet
            ElseIf TypeOf oitem Is System.Windows.Forms.Form Then
                DirectCast(oitem, System.Windows.Forms.Form).Text = strRet
            ElseIf TypeOf oitem Is System.Windows.Forms.ToolStripLabel Then
                DirectCast(oitem, System.Windows.Forms.ToolStripLabel).Text = strRet
            ElseIf TypeOf oitem Is System.Windows.Forms.TabPage Then
                DirectCast(oitem, System.Windows.Forms.TabPage).Text = strRet
            ElseIf TypeOf oitem Is System.Windows.Forms.Button Then
                DirectCast(oitem, System.Windows.Forms.Button).Text = strRet
            ElseIf TypeOf oitem Is System.Windows.Forms.TextBox Then
                DirectCast(oitem, System.Windows.Forms.TextBox).Text = strRet
            ElseIf TypeOf oitem Is System.Windows.Forms.ComboBox Then
                ' For a combo box, the string is set as SelectedItem rather than Text, so it
                ' selects a matching entry instead of typing into the box.
                DirectCast(oitem, System.Windows.Forms.ComboBox).SelectedItem = strRet
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' A System.Timers callback. The timer is stopped first so the selection is applied once, and
    ''' SetListViewSelected hands the work to the UI thread.
    ''' </summary>
    Private Sub tmSelected_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Dim x As System.Windows.Forms.ListViewItem = Nothing
        Try
            DirectCast(sender, TaggedTimer).Stop()
            SetListViewSelected(DirectCast(DirectCast(sender, TaggedTimer).Tag, ListViewItem))
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        Finally
            sender = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' A row removed from the list has Index −1, so the range check turns a stale row into a no-op.
    ''' It sets both labels the same way the selection event does, using "-" when there is no hotkey
    ''' text.
    ''' </summary>
    Private Sub SetListViewSelectedProcess(ByVal lvitem As ListViewItem)
        Dim index As Integer = -1
        Try
            index = lvitem.Index
            If index >= 0 AndAlso index < ListViewHotkey.Items.Count Then
                ListViewHotkey.Items(index).Selected = True
                ListViewHotkey.Items(index).EnsureVisible()
                SetControlText(Me.LabelTemplateName, lvitem.Text)
                If lvitem.SubItems.Count > 1 Then
                    If lvitem.SubItems(1).Text.Trim <> "" Then
                        SetControlText(Me.LabelHotkey, lvitem.SubItems(1).Text)
                    Else
                        SetControlText(Me.LabelHotkey, "-")
                    End If
                Else
                    SetControlText(Me.LabelHotkey, "-")
                End If
                ' Focusing the list keeps the selection highlight visible. Selecting a row also
                ' raises ItemSelectionChanged, which updates the labels again and raises
                ' ItemChanged.
                ListViewHotkey.Focus()
                lvitem.Selected = True
                lvitem.EnsureVisible()
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Delegate Sub SetListViewSelectedHandler(ByVal lvitem As ListViewItem)
    Private Sub SetListViewSelected(ByVal lvitem As ListViewItem)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetListViewSelectedHandler(AddressOf SetListViewSelectedProcess), New Object() {lvitem})
                Exit Sub
            Else
                SetListViewSelectedProcess(lvitem)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the first row whose text equals the name exactly, with no trimming, unlike the
    ''' trimmed match in SelectIndexListview. The work runs on the UI thread through Invoke when
    ''' needed.
    ''' </summary>
    Public Sub RemoveTemplate(ByVal NameTemplate As String)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New RemoveTemplateHandler(AddressOf RemoveTemplateProcess), New Object() {NameTemplate})
                Exit Sub
            Else
                RemoveTemplateProcess(NameTemplate)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Delegate Sub RemoveTemplateHandler(ByVal NameTemplate As String)
    Private Sub RemoveTemplateProcess(ByVal NameTemplate As String)
        Dim x As System.Windows.Forms.ListViewItem
        Try
            For Each x In ListViewHotkey.Items
                ' Leaving the loop right after Remove avoids continuing to enumerate a collection
                ' that just changed.
                If x.Text = NameTemplate Then
                    ListViewHotkey.Items.Remove(x)
                    Exit For
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each row gets exactly one subitem, so later code can read SubItems(1) directly. A hotkey
    ''' string that is empty, not numeric, zero or negative leaves that column blank. For example,
    ''' "71" shows GetHotKeysName(71).
    ''' </summary>
    Private Sub AddHotkeyToListviewProcess(ByVal NameTemplate As String, ByVal strHotKey As String, ByVal bIsStandardTemplate As Boolean)
        Try
            Dim nHotKey As Integer = 0
            Dim lvitem As New System.Windows.Forms.ListViewItem
            lvitem.Text = NameTemplate

            If strHotKey <> "" AndAlso IsNumeric(strHotKey) Then
                nHotKey = CInt(strHotKey)
            End If

            If nHotKey > 0 Then
                lvitem.SubItems.Add(GetHotKeysName(nHotKey))
            Else
                lvitem.SubItems.Add("")
            End If
            ListViewHotkey.Items.Add(lvitem)

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Delegate Sub ClearListViewHandler()
    ''' <summary>
    ''' Calls from other threads are sent to the UI thread and wait there. The list is emptied, but
    ''' CurItem and the labels keep their values.
    ''' </summary>
    Public Sub ClearListView()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New ClearListViewHandler(AddressOf ClearListViewProcess), New Object() {})
            Else
                ClearListViewProcess()
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub ClearListViewProcess()
        Try
            ListViewHotkey.Items.Clear()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Thread-safe entry point for adding a row. Rows are added at the end in call order, and
    ''' duplicate names are not checked.
    ''' </summary>
    Public Sub AddHotkeyToListview(ByVal NameTemplate As String, ByVal strHotKey As String, ByVal bIsStandardTemplate As Boolean)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New AddHotKeyToListViewHandler(AddressOf AddHotkeyToListviewProcess), New Object() {NameTemplate, strHotKey, bIsStandardTemplate})
            Else
                AddHotkeyToListviewProcess(NameTemplate, strHotKey, bIsStandardTemplate)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    Private Delegate Sub AddHotKeyToListViewHandler(ByVal NameTemplate As String, ByVal strHotKey As String, ByVal bIsStandard As Boolean)

    ''' <summary>
    ''' Draws one key in violet when pressed or gray otherwise, with an outline and a centred
    ''' caption. For example, F1 (x 60, width 30) fills 60–90 by 2–22, and its caption is centred at
    ''' x 75, y 4.
    ''' </summary>
    Private Sub DrawCell(ByVal gDC As Graphics, ByVal A As MyCell, Optional ByVal Push As Boolean = False)
        Try
            Dim rectCell As New Rectangle(A.x, A.y, A.width, 20)
            Dim brushText As New SolidBrush(Color.Chartreuse)
            Dim brushCell As New SolidBrush(Color.Gray)
            Dim brushPushCell As New SolidBrush(Color.BlueViolet)
            Dim Drawformat As New StringFormat
            Dim Font As New Font("Ms Sans serif", 10, FontStyle.Bold)
            'Draw Function
            If Push Then
                gDC.FillRectangle(brushPushCell, rectCell)
            Else
                gDC.FillRectangle(brushCell, rectCell)
            End If
            gDC.DrawRectangle(Pens.AntiqueWhite, rectCell)
            Drawformat.Alignment = StringAlignment.Center
            ' A.width / 2 is floating-point division in VB, so odd widths still centre correctly.
            ' StringAlignment.Center centres the text on that x.
            gDC.DrawString(A.text, Font, brushText, A.x + (A.width / 2), A.y + 2, Drawformat)
            'Lam Sach Cache
            rectCell = Nothing
            Drawformat.Dispose()
            brushCell.Dispose()
            brushPushCell.Dispose()
            brushText.Dispose()
            Font.Dispose()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private PressGraphics As Graphics = Nothing
    ''' <summary>
    ''' Used only by PressHotKey, which disposes the cached object in its Finally block.
    ''' </summary>
    Private Function GetGraphics() As Graphics
        If PressGraphics Is Nothing Then PressGraphics = Graphics.FromHwnd(PictureBox1.Handle)
        Return PressGraphics
    End Function

    ''' <summary>
    ''' Redraws the whole keyboard unpressed from HotkeyCell on every paint. Before the form loads,
    ''' the table is empty and nothing is drawn.
    ''' </summary>
    Private Sub PictureBox1_Paint1(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        Dim i As Integer
        Try
            For i = 0 To HotkeyCell.Count - 1
                Me.DrawCell(e.Graphics, DirectCast(HotkeyCell.Item(i), MyCell))
            Next
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' True only while Assign runs, so that setting Selected on the row does not trigger the
    ''' selection handler's label updates and ItemChanged event.
    ''' </summary>
    Private bClickAssign As Boolean = False
    Public CurItem As ListViewItem = Nothing
    ''' <summary>
    ''' Needs a selected template. It turns LastParam into a name, refuses it if any row already
    ''' shows that name, then writes the name on CurItem and raises AssignHotkey.
    ''' </summary>
    Private Sub Assing_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Assing_Button.Click
        Dim strHotKey As String = ""
        Dim strTemplateName As String = ""
        Try
            ' LabelTemplateName shows "-" or blank when nothing is chosen, so either value counts
            ' as no selection.
            If Me.CurItem Is Nothing OrElse Me.LabelTemplateName.Text.Trim = "-" OrElse Me.LabelTemplateName.Text.Trim = "" Then
                MsgBox("Please select template for assign Hotkey !", MsgBoxStyle.Exclamation, "Warning !")
                Exit Sub
            End If
            bClickAssign = True

            strTemplateName = Me.LabelTemplateName.Text

            ' With LastParam 0, the row gets GetHotKeysName(0), the same value Clear writes.
            strHotKey = GetHotKeysName(CInt(LastParam))
            If strHotKey Is Nothing Then strHotKey = ""


            If Me.CurItem IsNot Nothing Then
                For Each it As ListViewItem In Me.ListViewHotkey.Items
                    ' The check scans every row, including the current one, so assigning the same
                    ' key again to the same template also shows the warning. It is skipped when
                    ' LastParam is 0.
                    If LastParam <> 0 AndAlso it.SubItems(1).Text = strHotKey Then
                        MsgBox("This Hotkey '" & strHotKey & "' is already used in the system.", MsgBoxStyle.Exclamation, "Warning !")
                        Exit Sub
                    End If
                Next

                Me.CurItem.SubItems(1).Text = strHotKey
                Me.CurItem.Selected = True
                Me.ListViewHotkey.Focus()
                ' A call with a Nothing sender updates the row without raising the event.
                If sender IsNot Nothing Then RaiseEvent AssignHotkey(Me.LabelTemplateName.Text, LastParam)
            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        Finally
            ' Finally also runs after each early Exit Sub, so the flag never stays set.
            bClickAssign = False
        End Try
    End Sub

    ''' <summary>
    ''' Fires for both selection and deselection with no check of e.IsSelected, so CurItem becomes
    ''' whichever row changed state last.
    ''' </summary>
    Private Sub ListView1_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles ListViewHotkey.ItemSelectionChanged
        Try
            ' Ignored while the form is hidden, for example while a caller fills the list before
            ' showing it.
            If Not Me.Visible Then Exit Sub
            If bClickAssign Then Exit Sub
            Me.CurItem = e.Item
            SetControlText(Me.LabelTemplateName, Me.CurItem.Text)
            If Me.CurItem.SubItems.Count > 1 Then
                If Me.CurItem.SubItems(1).Text.Trim <> "" Then
                    SetControlText(Me.LabelHotkey, Me.CurItem.SubItems(1).Text)
                Else
                    SetControlText(Me.LabelHotkey, "-")
                End If
            Else
                SetControlText(Me.LabelHotkey, "-")
            End If

            If Me.CurItem IsNot Nothing Then
                RaiseEvent ItemChanged(Me.CurItem.Text)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The dialog does not change the list here. Restoring the hotkeys is left entirely to the
    ''' ResetHotkey handler.
    ''' </summary>
    Private Sub Reset_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Reset_Button.Click
        Try
            RaiseEvent ResetHotkey(Me.ListViewHotkey)
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then writes GetHotKeysName(0) into the row, shows "-" and raises
    ''' ClearHotkey with the row's text. Answering No leaves everything unchanged.
    ''' </summary>
    Private Sub ClearHotkey_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Clear_Button.Click
        Dim strHotKey As String = ""
        Dim strTemplateName As String = ""
        Dim strMsg As String

        Try
            'validate
            If Me.CurItem Is Nothing OrElse Me.LabelTemplateName.Text.Trim = "-" OrElse Me.LabelTemplateName.Text.Trim = "" Then
                MsgBox("Please select template for clear Hotkey !", MsgBoxStyle.Exclamation, "Warning !")
                Exit Sub
            End If

            If Me.CurItem IsNot Nothing Then

                strMsg = ""
                strHotKey = Me.CurItem.SubItems(1).Text.Trim
                strTemplateName = Me.CurItem.Text

                If strHotKey <> "" Then
                    strMsg = "Are you sure to clear Hotkey [" & strHotKey & "] from template '" & strTemplateName & "' ?"
                Else
                    strMsg = "Are you sure to clear Hotkey from template '" & strTemplateName & "' ?"
                End If
                ' The Yes/No result is compared only with No, so closing the box any other way
                ' continues with the clear.
                If MsgBox(strMsg, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.No Then Exit Sub

                Me.CurItem.SubItems(1).Text = GetHotKeysName(0)
                SetControlText(LabelHotkey, "-")
                RaiseEvent ClearHotkey(Me.CurItem.SubItems(0).Text)

                ' Reselecting the row refreshes both labels from the updated row through the UI
                ' thread.
                SetListViewSelected(Me.CurItem)
            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

#End Region

#Region "Init"
    Public Sub New()
        InitializeComponent()
        ' Registers this instance in HotkeyModule before Init_HotKeyName runs, so that call can
        ' already reach this form through frmMainApp.
        HotkeyModule.frmMainApp = Me
        Init_HotKeyName()
    End Sub

#End Region

End Class
