' The form lets the user choose which display groups of a ProbabilityAnalysis are shown, pick a
' colour for each group, and choose which grid columns are visible. On load it builds one list row
' and one small colour button for each authorised display, restores the checks and colours, and
' then fills the column list. OK copies the checks back into the Displays collection, serialises
' the groups and columns into the SaveOptions and SaveColumn strings, and calls SaveItemsChange
' and GetWebService. RefProbability must be set before the form loads, because every step reads
' it.
Imports System.Windows.Forms
Imports TorneRel.Libraries.StockGridView

Public Class frmOptionSetting

#Region " Defined Variable Area "
    Private oRefProbability As ProbabilityAnalysis
    ''' <summary>
    ''' Keys are the column-list texts already added, including any " - (Default)" suffix, so two
    ''' columns with the same label appear only once; the dictionary is cleared on each
    ''' InitialDisplayColumn.
    ''' </summary>
    Private dictColumn As New Dictionary(Of String, String)
#End Region

#Region " Defined Properties Area "
    Public Property RefProbability() As ProbabilityAnalysis
        Get
            Return oRefProbability
        End Get
        Set(ByVal value As ProbabilityAnalysis)
            oRefProbability = value
        End Set
    End Property
#End Region

#Region " Defined Function Area "
    ''' <summary>
    ''' Initial Checked Items
    ''' </summary>
    Private Sub InitialCheckedItems()
        Dim itemKey As ListViewItem
        Try
            ' Clears every check first, so only groups flagged Checked in Displays end up checked.
            For Each itemKey In lvGroupDisplay.CheckedItems
                itemKey.Checked = False
            Next

            With RefProbability
                If .Displays.Displays.Count > 0 Then
                    For Each displayOption As clsDisplay In .Displays.Displays
                        ' A group is restored only if its name is in AllOptions and matches a row
                        ' by trimmed, case-insensitive text; only True is copied, so unchecked
                        ' groups keep the cleared state.
                        If .AllOptions.ContainsKey(displayOption.Display) Then
                            For Each itemKey In lvGroupDisplay.Items
                                If itemKey.Text.Trim.ToLower = displayOption.Display.Trim.ToLower Then
                                    If displayOption.Checked = True Then
                                        itemKey.Checked = displayOption.Checked
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
            End With

        Catch ex As Exception
            Throw New Exception("Sub InitialCheckedItems " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Set Display Column
    ''' </summary>
    Private Sub SetDisplayColumn()
        Dim itemKey As ListViewItem
        Dim tgControl As clsCol
        Dim i As Integer
        Dim stroptions As String

        ' i is the position number written into the string, starting at 1. For example, with five
        ' rows where the third has Idx 3 and the fourth has Idx 6, the result is 1|2|4|5|6|7|8|9,
        ' each followed by ";True" or ";False".
        Try
            stroptions = ""
            i = 1
            For Each itemKey In lvColumnDisplay.Items
                tgControl = itemKey.Tag
                ' The Idx 3 row controls three columns, numbered 4 to 6 (Cols 3 to 5), and the Idx
                ' 6 row controls two, numbered 7 and 8 (Cols 6 and 7); i jumps so numbering
                ' continues after them.
                If tgControl.Idx = 3 Then
                    stroptions = stroptions & 4 & ";" & itemKey.Checked & "|"
                    stroptions = stroptions & 5 & ";" & itemKey.Checked & "|"
                    stroptions = stroptions & 6 & ";" & itemKey.Checked & "|"
                    RefProbability.Cols(3).Display = itemKey.Checked
                    RefProbability.Cols(4).Display = itemKey.Checked
                    RefProbability.Cols(5).Display = itemKey.Checked
                    i = 6
                ElseIf tgControl.Idx = 6 Then
                    stroptions = stroptions & 7 & ";" & itemKey.Checked & "|"
                    stroptions = stroptions & 8 & ";" & itemKey.Checked & "|"
                    RefProbability.Cols(6).Display = itemKey.Checked
                    RefProbability.Cols(7).Display = itemKey.Checked
                    i = 8
                Else
                    stroptions = stroptions & i & ";" & itemKey.Checked & "|"
                    ' Other rows update the Display flag of the clsCol held in their own Tag.
                    tgControl.Display = itemKey.Checked
                End If
                i += 1
            Next

            ' Drops the trailing "|"; an empty column list leaves SaveColumn as an empty string.
            If stroptions <> "" Then
                stroptions = stroptions.Substring(0, stroptions.Length - 1)
            End If
            RefProbability.SaveColumn = stroptions
        Catch ex As Exception
            Throw New Exception("Sub SetDisplayColumn " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Submit Process
    ''' </summary>
    Private Sub SubmitProcess()
        Dim itemKey As ListViewItem
        Dim displayID As Byte
        Dim tgControl As clsDisplay
        Try
            With RefProbability
                ' Nothing is saved and the dialog stays open unless the analysis is loaded and at
                ' least one group is checked.
                If .bLoaded AndAlso IsValidOptions() Then
                    For Each itemKey In lvGroupDisplay.Items
                        tgControl = itemKey.Tag
                        ' The tag's clsDisplay, with its Checked flag updated, is written back at
                        ' the slot that GetIdxByName returns for its name.
                        displayID = .Displays.GetIdxByName(tgControl.Display)
                        tgControl.Checked = itemKey.Checked
                        .Displays.Displays(displayID) = tgControl
                        itemKey.Tag = tgControl
                    Next

                    ' Columns are serialised first, then the group string and SaveItemsChange, and
                    ' GetWebService runs only after both strings are rebuilt.
                    SetDisplayColumn()
                    SendEventsItemChange()
                    .GetWebService()

                    DialogResult = System.Windows.Forms.DialogResult.OK
                End If
            End With
        Catch ex As Exception
            Throw New Exception("Sub SubmitProcess " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Valid Options
    ''' </summary>
    Private Function IsValidOptions() As Boolean
        Try
            ' Returns False after the warning; if an exception occurs it also returns its default
            ' of False.
            If lvGroupDisplay.CheckedItems.Count <= 0 Then
                MessageBox.Show("Please select display options.", "Alert Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Function
            End If

            IsValidOptions = True
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Handle Events Item Change
    ''' </summary>
    Private Sub SendEventsItemChange()
        Dim tgControl As clsDisplay
        Try
            With RefProbability
                If .bLoaded Then
                    .SaveOptions = ""
                    For Each tgControl In .Displays.Displays
                        ' Each record is Display;Idx;Color;Checked;Authen, joined by "|". It
                        ' covers every entry in Displays, not only the authorised ones shown in
                        ' the list.
                        .SaveOptions = .SaveOptions & tgControl.Display & ";" & tgControl.Idx & ";" & tgControl.Color & ";" & tgControl.Checked & ";" & tgControl.Authen & "|"
                    Next

                    If .SaveOptions <> "" Then
                        .SaveOptions = .SaveOptions.Substring(0, .SaveOptions.Length - 1)
                    End If
                    .SaveItemsChange()
                End If
            End With
        Catch ex As Exception
            Throw New Exception("Sub SendEventsItemChange " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Choose Selected Color
    ''' </summary>
    Private Sub btnColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim idColor As Byte
        Dim itemView As ListViewItem
        Dim itemCheck As ListViewItem
        Try
            With RefProbability
                For Each itemView In lvGroupDisplay.CheckedItems
                    ' The colour can be changed only while the button's group is checked; the
                    ' dialog opens on the button's current colour.
                    If itemView.Text.Trim.ToLower = CType(CType(sender, Button).Tag, clsDisplay).Display.Trim.ToLower Then
                        ColorDialog1.Color = CType(sender, Button).BackColor
                        If ColorDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                            CType(sender, Button).BackColor = ColorDialog1.Color
                            For Each itemCheck In lvGroupDisplay.CheckedItems
                                If itemCheck.Text.Trim.ToLower = CType(CType(sender, Button).Tag, clsDisplay).Display.Trim.ToLower Then
                                    idColor = .Displays.GetIdxByName(CType(CType(sender, Button).Tag, clsDisplay).Display)
                                    ' Stores the chosen colour as an HTML colour string on the
                                    ' clsDisplay in the button's Tag.
                                    CType(CType(sender, Button).Tag, clsDisplay).Color = Drawing.ColorTranslator.ToHtml(CType(sender, Button).BackColor)
                                End If
                            Next

                            'Handle Get Option(s) Setting Change
                            SendEventsItemChange()
                        End If
                    End If
                Next
            End With
        Catch ex As Exception
            Throw New Exception("Sub btnColor_Click " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Set Group Display Control
    ''' </summary>
    Private Sub SetAuthenOptions()
        Dim tgControl As clsDisplay
        Dim itemKey As ListViewItem
        Dim tgButton As Button
        Dim tgFont As Drawing.Font
        Dim locItem As Point
        Try
            lvGroupDisplay.Items.Clear()
            ' One small font is shared by all of the colour buttons.
            tgFont = New Drawing.Font("Arial", 6)

            With RefProbability
                For Each tgControl In .Displays.Displays
                    ' Only displays whose name is a key in AuthenOptions get a row and a button.
                    If .AuthenOptions.ContainsKey(tgControl.Display) Then
                        itemKey = New ListViewItem
                        tgButton = New Button
                        locItem = New Point

                        itemKey.Tag = tgControl
                        itemKey.SubItems.Item(0).Text = tgControl.Display
                        lvGroupDisplay.Items.Add(itemKey)

                        tgButton.Text = "..."
                        tgButton.Tag = tgControl
                        tgButton.Font = tgFont
                        tgButton.Name = tgControl.Display
                        tgButton.ForeColor = .BgColor
                        tgButton.FlatStyle = FlatStyle.Popup

                        locItem.X = 160
                        ' The button is a child of the list view, placed at x = 160 and aligned
                        ' with the top of the row just added, so each button sits beside its own
                        ' row.
                        locItem.Y = lvGroupDisplay.Items.Item(lvGroupDisplay.Items.Count - 1).Bounds.Top
                        tgButton.Location = locItem
                        tgButton.Size = New Drawing.Size(19, 15)

                        lvGroupDisplay.Controls.Add(tgButton)
                        AddHandler tgButton.Click, AddressOf btnColor_Click
                    End If
                Next
            End With
        Catch ex As Exception
            Throw New Exception("Sub SetAuthenOptions " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Set Dictionary Column
    ''' </summary>
    Private Sub InitialDisplayColumn()
        Dim lvContents As ListViewItem
        Dim tgControl As clsCol
        Try
            ' An empty Cols collection leaves both the list and the dictionary unchanged.
            If RefProbability.Cols.Count > 0 Then
                lvColumnDisplay.Items.Clear()
                dictColumn.Clear()

                For Each tgControl In RefProbability.Cols
                    lvContents = New ListViewItem
                    lvContents.Text = tgControl.Text
                    lvContents.Tag = tgControl

                    If tgControl.Display Then
                        lvContents.Checked = True
                    End If

                    ' Default columns are always checked and labelled; lvColumnDisplay_ItemChecked
                    ' keeps them checked afterwards.
                    If tgControl.Default Then
                        lvContents.Checked = True
                        lvContents.Text += " - (Default)"
                    End If

                    If Not dictColumn.ContainsKey(lvContents.Text) Then
                        lvColumnDisplay.Items.Add(lvContents)
                        dictColumn.Add(lvContents.Text, lvContents.Text)
                    End If
                Next
            End If
        Catch ex As Exception
            Throw New Exception("Sub InitialDisplayColumn " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Set Selected Color
    ''' </summary>
    Private Sub InitialSelectedColor()
        Dim tgControl As clsDisplay
        Dim ctrl As Object
        Try
            If lvGroupDisplay.Items.Count > 0 Then
                ' Reads each button's clsDisplay colour from its HTML string; the buttons exist
                ' only after SetAuthenOptions has run.
                For Each ctrl In lvGroupDisplay.Controls
                    If TypeOf (ctrl) Is Button AndAlso CType(ctrl, Button).Tag IsNot Nothing Then
                        tgControl = CType(ctrl, Button).Tag
                        CType(ctrl, Button).BackColor = Drawing.ColorTranslator.FromHtml(tgControl.Color)
                        CType(ctrl, Button).Tag = tgControl
                    End If
                Next
            End If
        Catch ex As Exception
            Throw New Exception("Sub InitialSelectedColor " & ex.Message)
        End Try
    End Sub
#End Region

#Region " Defined Event Area "
    Private Sub frmOptionSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' SetAuthenOptions must run first, since it creates the rows and buttons that the next two
        ' steps read; the column list is filled independently.
        SetAuthenOptions()
        InitialCheckedItems()
        InitialSelectedColor()
        InitialDisplayColumn()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        SubmitProcess()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closes without copying checks or column choices; colours already picked stay saved.
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub lvColumnDisplay_ItemChecked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvColumnDisplay.ItemChecked
        Try
            If TypeOf (e.Item.Tag) Is clsCol Then
                ' Unchecking a default column re-checks it at once. The handler also fires while
                ' InitialDisplayColumn adds checked items.
                If CType(e.Item.Tag, clsCol).Default Then
                    e.Item.Checked = True
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Sub lvColumnDisplay_ItemChecked " & ex.Message)
        End Try
    End Sub
#End Region

End Class
