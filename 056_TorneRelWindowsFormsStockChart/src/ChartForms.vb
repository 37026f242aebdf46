' Small Windows Forms dialogs for the stock chart. Each builds its docked controls in code and
' hands results back through public fields, properties, events or files. The annotation, data and
' formula forms do their work only after the caller has set their chart reference; otherwise their
' methods leave the form empty or unchanged. The script forms list or write files in folders named
' by the chart. The last classes are plain field holders with no logic.
Imports System.IO
Imports TorneRel.Libraries.TechnicalAnalysis

''' <summary>Asks for a whole number in a range (the custom period).</summary>
Public Class frmCustomInput
    Inherits Form
    ''' <summary>
    ''' The bounds are inclusive and default to 1..500; the caller can change them before showing
    ''' the dialog.
    ''' </summary>
    Public MinValidValue As Integer = 1
    Public MaxValidValue As Integer = 500
    Public InputValue As Integer
    Private ReadOnly lblTitle As New Label With {.Dock = DockStyle.Top, .Height = 24}
    Private ReadOnly txtValue As New TextBox With {.Dock = DockStyle.Top}
    Private WithEvents btnOK As New Button With {.Text = "OK", .Dock = DockStyle.Bottom}

    Public Sub New()
        ClientSize = New Size(260, 90)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ' Docked controls are laid out from the end of the collection. So lblTitle takes the top
        ' edge first and txtValue sits beneath it; reversing the array would swap them.
        Controls.AddRange(New Control() {btnOK, txtValue, lblTitle})
        ' Enter raises btnOK's Click and so runs the check. The button has no DialogResult of its
        ' own, so the dialog only closes when the handler sets one.
        AcceptButton = btnOK
    End Sub

    Public Property Title() As String
        Get
            Return lblTitle.Text
        End Get
        Set(ByVal value As String)
            lblTitle.Text = value
        End Set
    End Property

    ''' <summary>Closes with OK only for a number inside MinValidValue..MaxValidValue.</summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim v As Integer
        ' TryParse rejects empty, non-numeric and out-of-Integer text. With the default bounds, "
        ' 20 " passes after Trim, "500" passes, and "0" or "501" fails.
        If Integer.TryParse(txtValue.Text.Trim, v) AndAlso v >= MinValidValue AndAlso v <= MaxValidValue Then
            InputValue = v
            ' InputValue is stored before DialogResult closes the modal form, so the caller can
            ' read it once ShowDialog returns OK.
            DialogResult = DialogResult.OK
        Else
            ' On a rejected value the dialog stays open with the text selected, so the next
            ' keystrokes replace it.
            txtValue.SelectAll()
            txtValue.Focus()
        End If
    End Sub
End Class

''' <summary>Asks for the date range of a custom period.</summary>
Public Class frmChangePeriod
    Inherits Form
    Private ReadOnly dtStart As New DateTimePicker With {.Dock = DockStyle.Top, .Format = DateTimePickerFormat.Short, .Value = Today.AddMonths(-6)}
    Private ReadOnly dtEnd As New DateTimePicker With {.Dock = DockStyle.Top, .Format = DateTimePickerFormat.Short}
    ''' <summary>
    ''' The button's own DialogResult closes the modal dialog with OK directly; no click handler
    ''' runs.
    ''' </summary>
    Private ReadOnly btnOK As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}

    Public Sub New()
        Text = "Change period"
        ClientSize = New Size(240, 90)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ' As in frmCustomInput, the last-added dtStart docks first, so it sits at the top with
        ' dtEnd below it.
        Controls.AddRange(New Control() {btnOK, dtEnd, dtStart})
        AcceptButton = btnOK
    End Sub

    Public Property StartDate() As String
        Get
            ' The fixed year-month-day pattern with zero-padded month and day keeps these strings
            ' in date order when compared as text.
            Return dtStart.Value.ToString("yyyy-MM-dd")
        End Get
        Set(ByVal value As String)
            ' Text that IsDate rejects is ignored and the picker keeps its current value. CDate
            ' parses using the current culture.
            If IsDate(value) Then dtStart.Value = CDate(value)
        End Set
    End Property

    Public Property EndDate() As String
        Get
            Return dtEnd.Value.ToString("yyyy-MM-dd")
        End Get
        Set(ByVal value As String)
            If IsDate(value) Then dtEnd.Value = CDate(value)
        End Set
    End Property
End Class

''' <summary>Edits the text of an annotation on the chart.</summary>
Public Class frmAnotationTextManager
    Inherits Form
    Public MainChart As StockChart
    Public Anotation As AnotationText
    Private ReadOnly txtCaption As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True}
    Private WithEvents btnOK As New Button With {.Text = "OK", .Dock = DockStyle.Bottom}

    Public Sub New()
        Text = "Annotation"
        ClientSize = New Size(260, 120)
        ' The Fill box is added first, so it is docked last and takes the space left above the
        ' bottom button.
        Controls.AddRange(New Control() {txtCaption, btnOK})
    End Sub

    ''' <summary>
    ''' Call this after setting Anotation to copy its caption into the box. If Anotation is Nothing,
    ''' the box keeps its old text.
    ''' </summary>
    Public Sub SetFocusText()
        If Anotation IsNot Nothing Then txtCaption.Text = Anotation.Caption
        txtCaption.Focus()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        If Anotation IsNot Nothing Then
            ' The caption is changed on the object first, then that same object is passed to the
            ' chart's UpdateAnotation. The form closes in every case, so edits are dropped when no
            ' annotation is set.
            Anotation.Caption = txtCaption.Text
            If MainChart IsNot Nothing Then MainChart.UpdateAnotation(Anotation)
        End If
        Close()
    End Sub
End Class

''' <summary>Shows the active symbol's records in a grid ("Show Data").</summary>
Public Class frmDataManager
    Inherits Form
    Public MainChart As StockChart
    Private ReadOnly grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}

    Public Sub New()
        Text = "Data"
        ClientSize = New Size(600, 400)
        Controls.Add(grid)
    End Sub

    ''' <summary>One row per record: date, open, high, low, close, volume, value.</summary>
    Public Sub RefreshData()
        ' Both collections are cleared on each call, so repeated refreshes never duplicate columns
        ' or rows.
        grid.Columns.Clear()
        grid.Rows.Clear()
        ' The grid is left empty when there is no chart or active chart, or when DataIndex is not
        ' below Data.Count; for example, Count 2 with DataIndex 2 exits here.
        If MainChart Is Nothing OrElse MainChart.ActiveChart Is Nothing OrElse MainChart.ActiveChart.Data.Count <= MainChart.ActiveChart.DataIndex Then Exit Sub
        Dim db As Database = MainChart.ActiveChart.Data(MainChart.ActiveChart.DataIndex)
        If db Is Nothing Then Exit Sub
        Dim rs As Recordset = db.GetRecordSet
        Dim names() As String = {"Date", "Open", "High", "Low", "Close", "Volume", "Value"}
        For Each n As String In names
            grid.Columns.Add(n, n)
        Next
        ' The row count comes from GetRecordCount, but each field's Items list may be shorter. The
        ' columns map by position to fields 0..6; for example, with 3 records and only 2 volume
        ' items, the third row shows a blank Volume.
        For i As Integer = 0 To CInt(db.GetRecordCount) - 1
            ' A VB array takes its upper bound, so names.Length - 1 gives seven slots, one per
            ' column.
            Dim row(names.Length - 1) As Object
            For f As Integer = 0 To names.Length - 1
                row(f) = If(rs.Fields(f).Items.Count > i, rs.Fields(f).Items(i), "")
            Next
            grid.Rows.Add(row)
        Next
    End Sub
End Class

''' <summary>
''' The download manager of the chart: it keeps a reference back to the chart that loads the
''' history of its symbols.
''' </summary>
Public Class frmDownloadManager
    Inherits Form
    Public MainChart As StockChart
End Class

''' <summary>Lists the saved custom formulas (Indicator Maker) and opens or edits one.</summary>
Public Class frmIndicatorCustom
    Inherits Form
    ''' <summary>
    ''' When True, opening a formula also closes this form.
    ''' </summary>
    Public formDialog As Boolean = False
    Public Event ChangeFormular(ByVal fName As String)
    Public Event OpenIndicator(ByVal strName As String)
    Private ReadOnly TS_OUTPUT As TradeScriptLib.ScriptOutput
    Private ReadOnly mainchart As StockChart
    Private WithEvents lstFormula As New ListBox With {.Dock = DockStyle.Fill}
    Private WithEvents btnOpen As New Button With {.Text = "Open", .Dock = DockStyle.Bottom}

    Public Sub New(ByVal refObj As TradeScriptLib.ScriptOutput, ByVal _mainchart As StockChart)
        TS_OUTPUT = refObj
        mainchart = _mainchart
        Text = "Indicator Maker"
        ClientSize = New Size(300, 320)
        Controls.AddRange(New Control() {lstFormula, btnOpen})
        ' The list is filled once here and does not follow later folder changes; call RefreshList
        ' again after scripts are added or removed.
        RefreshList()
    End Sub

    ''' <summary>The names of the .ini scripts in the chart's script folder.</summary>
    Public Sub RefreshList()
        lstFormula.Items.Clear()
        ' A missing chart, empty path or absent folder leaves the list empty instead of letting
        ' GetFiles throw.
        If mainchart Is Nothing OrElse String.IsNullOrEmpty(mainchart.pathTrdescript) OrElse Not Directory.Exists(mainchart.pathTrdescript) Then Exit Sub
        For Each f As String In Directory.GetFiles(mainchart.pathTrdescript, "*.ini")
            lstFormula.Items.Add(Path.GetFileNameWithoutExtension(f))
        Next
    End Sub

    ''' <summary>
    ''' One handler serves both the button and a double-click on the list. With nothing selected, no
    ''' event is raised.
    ''' </summary>
    Private Sub btnOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOpen.Click, lstFormula.DoubleClick
        If lstFormula.SelectedItem Is Nothing Then Exit Sub
        RaiseEvent OpenIndicator(CStr(lstFormula.SelectedItem))
        If formDialog Then Close()
    End Sub

    Private Sub lstFormula_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles lstFormula.KeyDown
        ' F2 on a selected item only raises ChangeFormular with the listed name; the form does
        ' nothing more itself.
        If e.KeyCode = Keys.F2 AndAlso lstFormula.SelectedItem IsNot Nothing Then RaiseEvent ChangeFormular(CStr(lstFormula.SelectedItem))
    End Sub
End Class

''' <summary>Edits one expert (back-test) script: its name, buy rule, sell rule and description.</summary>
Public Class frmIndicatorExpertConsult
    Inherits Form
    ''' <summary>
    ''' By what btnSave_Click writes, TextBox1 is the file name, TextBox2 and TextBox3 the two rule
    ''' parts, and TextBox4 the description. Being Friend, they can be filled by other code in the
    ''' assembly.
    ''' </summary>
    Friend TextBox1 As New TextBox With {.Dock = DockStyle.Top}
    Friend TextBox2 As New TextBox With {.Dock = DockStyle.Top, .Multiline = True, .Height = 60}
    Friend TextBox3 As New TextBox With {.Dock = DockStyle.Top, .Multiline = True, .Height = 60}
    Friend TextBox4 As New TextBox With {.Dock = DockStyle.Top, .Multiline = True, .Height = 60}
    Private WithEvents btnSave As New Button With {.Text = "Save", .Dock = DockStyle.Bottom}
    Private ReadOnly mainchart As StockChart
    Private ReadOnly isEdit As Boolean

    Public Sub New(ByVal refObj As TradeScriptLib.Backtest, ByVal _mainchart As StockChart, ByVal edit As Boolean)
        mainchart = _mainchart
        isEdit = edit
        Text = "Expert"
        ClientSize = New Size(360, 260)
        ' In edit mode the name is locked, so saving rewrites the same pair of files.
        TextBox1.ReadOnly = edit
        ' Reversed like the other forms, so TextBox1 ends up at the top and the Save button at the
        ' bottom.
        Controls.AddRange(New Control() {btnSave, TextBox4, TextBox3, TextBox2, TextBox1})
    End Sub

    ''' <summary>Writes name.ini ("buy|sell") and name.txt (description) in the back-test folder.</summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        ' A blank name, no chart or no back-test path writes nothing and keeps the form open.
        If TextBox1.Text.Trim = "" OrElse mainchart Is Nothing OrElse String.IsNullOrEmpty(mainchart.pathBackTest) Then Exit Sub
        ' CreateDirectory does nothing when the folder already exists.
        Directory.CreateDirectory(mainchart.pathBackTest)
        Dim baseName As String = Path.Combine(mainchart.pathBackTest, TextBox1.Text.Trim)
        ' The two rule boxes are joined with "|", so "A" and "B" give "A|B". WriteAllText replaces
        ' any existing file of that name.
        File.WriteAllText(baseName & ".ini", TextBox2.Text & "|" & TextBox3.Text)
        File.WriteAllText(baseName & ".txt", TextBox4.Text)
        Close()
    End Sub
End Class

''' <summary>One result of a simulated strategy run (Best Case search).</summary>
Public Class SimulateAnalysisItem
    ''' <summary>
    ''' Fields only, with no methods; each value is zero until assigned.
    ''' </summary>
    Public Params1 As Double
    Public Params2 As Double
    Public NumWin As Integer
    Public NumLoss As Integer
    Public PercentProfit As Double
    Public PercentLoss As Double
    Public AvgProfit As Double
    Public AvgLoss As Double
    Public AvgPL As Double
    Public PL As Double
    Public PReturn As Double
End Class

''' <summary>The arguments of a trade-line order added from another chart, handed to the worker.</summary>
Public Class AddTardeLineOrderParamItem
    Public symbol As String
    Public price As Double
    Public vol As Decimal
    Public side As String
    Public trade_line_order_condition_id As Boolean
    Public active As String
    Public account_id As String
    Public pincode As String
    Public load_action As Boolean
    Public is_last_line As Boolean
End Class

''' <summary>A trade-line order being moved on the chart: its line and where it was.</summary>
Public Class TradeLineOrderItemMovePosition
    Public LineStudyId As String
    Public OldPrice As Double
    Public OldVol As Decimal
End Class

