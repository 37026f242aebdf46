' A user control that asks a web service for one symbol's daily P/E or P/BV ratios and turns them
' into average bands for three periods, shown in a grid, a label and a drawn graph. A change of
' symbol, feature or period goes through ChangeSymbol, the Feature setter or PeriodChanged, then
' to RaiseItemChange (so the host can store the settings) and, when needed, to GetWebService. The
' asynchronous reply is kept only if its user state still matches the current symbol, feature and
' asked day count. A kept reply fills lstDates and lstRatio, which ShowBands, ShowInfo and the
' graph's Paint handler all read. Live LE messages passed to DataIn replace the last close and
' recolour the table. Until the host calls LoadControl, setters only store values and nothing is
' requested.
Imports TorneRel.Libraries.BroadcastMsg

''' <summary>
''' Average P/E or P/BV bands of one symbol over three periods that the user picks (90, 120 and 180
''' days unless changed; the choices are the periods the user's permission gives): for each
''' period the average ratio, one standard deviation either side, the lowest and highest, and the
''' price at the average. The daily ratios come from Cmd 0183 for the longest period; the graph
''' (DisplayMode) draws them with the three averages, as a line or as bars (ComboBoxArtStyle).
''' </summary>
Public Class ucPePbvAvgAnalysis
    Inherits UserControl

    ''' <summary>
    ''' The host listens to these events: EnableLoading and Disableloading bracket each web request,
    ''' ItemChange reports the current settings, and Drag and OpenWith come from mouse use on the
    ''' table.
    ''' </summary>
    Public Shadows Event Activated()
    Public Event Disableloading()
    Public Event EnableLoading()
    Public Event Drag(ByVal Symbol As String, ByVal Color As Color)
    Public Event ItemChange(ByVal Symbol As String, ByVal TypeFeature As String, ByVal DisplayMode As Boolean, ByVal Cmb90Day As String, ByVal Cmb120Day As String, ByVal Cmb180Day As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)

    ''' <summary>
    ''' These colours are read each time ShowBands, ShowInfo or the graph redraws, so a change shows
    ''' at the next redraw rather than at once.
    ''' </summary>
    Public FontNormalColor As Color = Color.White
    Public ValueColor As Color = Color.Yellow
    Public SubHeaderBgColor As Color
    Public UpColor As Color = Color.Lime
    Public NoChgColor As Color = Color.Yellow
    Public DownColor As Color = Color.Red

    ''' <summary>
    ''' The boxes are public so the host can fill ComboBoxAutoComplete's items; ChangeSymbol accepts
    ''' only a symbol found among those items.
    ''' </summary>
    Public ReadOnly ComboBoxAutoComplete As New ComboBox With {.Width = 90, .AutoCompleteMode = AutoCompleteMode.SuggestAppend, .AutoCompleteSource = AutoCompleteSource.CustomSource}
    Public ReadOnly ComboBoxFeature As New ComboBox With {.Width = 60, .DropDownStyle = ComboBoxStyle.DropDownList}
    Public ReadOnly ComboBox_90Day As New ComboBox With {.Width = 60, .DropDownStyle = ComboBoxStyle.DropDownList}
    Public ReadOnly ComboBox_120Day As New ComboBox With {.Width = 60, .DropDownStyle = ComboBoxStyle.DropDownList}
    Public ReadOnly ComboBox_180Day As New ComboBox With {.Width = 60, .DropDownStyle = ComboBoxStyle.DropDownList}
    Public ReadOnly ComboBoxArtStyle As New ComboBox With {.Width = 60, .DropDownStyle = ComboBoxStyle.DropDownList}

    Private ReadOnly pnlTop As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 28}
    Private WithEvents chkGraph As New CheckBox With {.Text = "Graph", .Appearance = Appearance.Button, .Checked = True, .AutoSize = True}
    Private ReadOnly lblInfo As New Label With {.Dock = DockStyle.Top, .Height = 20}
    Private WithEvents gridAvg As New DataGridView With {.Dock = DockStyle.Top, .Height = 100, .ReadOnly = True, .RowHeadersVisible = False,
        .AllowUserToAddRows = False, .ColumnCount = 7, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, .EnableHeadersVisualStyles = False}
    Private WithEvents picGraph As New PictureBox With {.Dock = DockStyle.Fill, .BackColor = Color.Black}
    Private WithEvents WebServices As New Service()
    Private ReadOnly oMsg As New Message
    ''' <summary>
    ''' Sent as the first argument of every request in GetWebService.
    ''' </summary>
    Private m_KeyAuth As String = ""
    Private m_SymbolList As String = ""
    Private m_Feature As String = "PE"
    Private m_FullName As String = ""
    Private m_FontName As String = "Tahoma"
    Private m_FontSize As Integer = 9
    ''' <summary>
    ''' bLoaded is set only by LoadControl and gates every request; bDragging is armed by a left
    ''' mouse-down on the grid and cleared once Drag is raised.
    ''' </summary>
    Private bLoaded, bDragging As Boolean
    ''' <summary>
    ''' dblPerShare comes from the reply header (EPS or BVPS, by feature); dblLastClose also comes
    ''' from there but is overwritten by each matching live LE price.
    ''' </summary>
    Private dblPerShare, dblLastClose As Double
    ''' <summary>The daily ratios of the reply, oldest first.</summary>
    Private lstDates As New List(Of Date)
    ''' <summary>
    ''' Index i of lstRatio belongs to the same day as index i of lstDates; each kept reply replaces
    ''' both lists with new ones instead of clearing them.
    ''' </summary>
    Private lstRatio As New List(Of Double)

    ''' <summary>
    ''' The combo items are added before SelectedIndex is set, because setting an index on an empty
    ''' box would throw.
    ''' </summary>
    Public Sub New()
        ComboBoxFeature.Items.AddRange({"PE", "PBV"})
        ComboBoxFeature.SelectedIndex = 0
        ComboBoxArtStyle.Items.AddRange({"Line", "Bar"})
        ComboBoxArtStyle.SelectedIndex = 0
        FillPeriods("90,120,180", "")
        pnlTop.Controls.AddRange({ComboBoxAutoComplete, ComboBoxFeature, ComboBox_90Day, ComboBox_120Day, ComboBox_180Day, chkGraph, ComboBoxArtStyle})
        Dim arrHeads As String() = {"Period", "Avg", "+1 SD", "-1 SD", "Min", "Max", "Price at Avg"}
        For i As Integer = 0 To arrHeads.Length - 1
            gridAvg.Columns(i).HeaderText = arrHeads(i)
        Next
        ' WinForms docks in reverse order of addition, so the last-added pnlTop takes the top
        ' edge, then lblInfo and gridAvg stack under it, and picGraph, added first, fills what
        ' remains.
        Controls.Add(picGraph)
        Controls.Add(gridAvg)
        Controls.Add(lblInfo)
        Controls.Add(pnlTop)
        ' Enter comes as a key press also while the box shows its suggestions, which keep the key down from it.
        AddHandler ComboBoxAutoComplete.KeyPress, Sub(s, e) If e.KeyChar = ChrW(Keys.Enter) Then ChangeSymbol(ComboBoxAutoComplete.Text)
        ' SelectionChangeCommitted fires only when the user picks an item, not when code sets
        ' Text, so GetWebService resetting the box's text does not start another request.
        AddHandler ComboBoxAutoComplete.SelectionChangeCommitted, Sub(s, e) ChangeSymbol(CStr(ComboBoxAutoComplete.SelectedItem))
        ' Goes through the Feature setter, which normalises the text and, once loaded, asks again.
        AddHandler ComboBoxFeature.SelectionChangeCommitted, Sub(s, e) Feature = ComboBoxFeature.Text
        For Each cmb As ComboBox In {ComboBox_90Day, ComboBox_120Day, ComboBox_180Day}
            AddHandler cmb.SelectionChangeCommitted, Sub(s, e) PeriodChanged()
        Next
        ' The art style only changes the drawing, so a repaint is enough and no request is made.
        AddHandler ComboBoxArtStyle.SelectedIndexChanged, Sub(s, e) picGraph.Invalidate()
    End Sub

#Region "Connection"
    Public Property KeyAuth() As String
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal value As String)
            m_KeyAuth = value
        End Set
    End Property

    ''' <summary>
    ''' Passes straight through to the Service proxy used for every request.
    ''' </summary>
    Public Property URL() As String
        Get
            Return WebServices.Url
        End Get
        Set(ByVal value As String)
            WebServices.Url = value
        End Set
    End Property

    Public WriteOnly Property SetIProxy() As Net.WebProxy
        Set(ByVal value As Net.WebProxy)
            WebServices.Proxy = value
        End Set
    End Property

    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            WebServices.Timeout = value
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            WebServices.MyKeepAlive = value
        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            WebServices.SoapVersion = value
        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion() As Version
        Set(ByVal value As Version)
            WebServices.MyHttpVersion = value
        End Set
    End Property
#End Region

#Region "Look"
    ''' <summary>
    ''' With suggestions off, the Enter key and a pick from the list still commit a symbol.
    ''' </summary>
    Public WriteOnly Property AutoComplete() As Boolean
        Set(ByVal value As Boolean)
            ComboBoxAutoComplete.AutoCompleteMode = If(value, AutoCompleteMode.SuggestAppend, AutoCompleteMode.None)
        End Set
    End Property

    Public Property BgColor() As Color
        Get
            Return gridAvg.BackgroundColor
        End Get
        Set(ByVal value As Color)
            ' One colour is applied to the grid background, its cells, the graph and the label;
            ' the getter reports only the grid's.
            gridAvg.BackgroundColor = value
            gridAvg.DefaultCellStyle.BackColor = value
            picGraph.BackColor = value
            lblInfo.BackColor = value
        End Set
    End Property

    Public Property GridColor() As Color
        Get
            Return gridAvg.GridColor
        End Get
        Set(ByVal value As Color)
            gridAvg.GridColor = value
        End Set
    End Property

    Public WriteOnly Property HeadBgColor() As Color
        Set(ByVal value As Color)
            gridAvg.ColumnHeadersDefaultCellStyle.BackColor = value
        End Set
    End Property

    Public WriteOnly Property FontHeaderColor() As Color
        Set(ByVal value As Color)
            gridAvg.ColumnHeadersDefaultCellStyle.ForeColor = value
            lblInfo.ForeColor = value
            chkGraph.ForeColor = value
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            m_FontName = value
            ' The font is rebuilt from both stored fields, so setting the size and then the name
            ' keeps both values.
            gridAvg.Font = New Font(m_FontName, m_FontSize)
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            m_FontSize = value
            gridAvg.Font = New Font(m_FontName, m_FontSize)
        End Set
    End Property
#End Region

#Region "Settings"
    ''' <summary>The day periods the user may pick, e.g. "30,90,120,180" (any of , ; | between).</summary>
    Public WriteOnly Property PermissionDay() As String
        Set(ByVal value As String)
            ' The new day list is combined with the stored year list and the boxes are refilled.
            FillPeriods(value, m_PermissionYear)
        End Set
    End Property

    ''' <summary>The year periods the user may pick, e.g. "1,3".</summary>
    Public WriteOnly Property PermissionYear() As String
        Set(ByVal value As String)
            FillPeriods(m_PermissionDay, value)
        End Set
    End Property
    ''' <summary>
    ''' These defaults match what the constructor passes to FillPeriods.
    ''' </summary>
    Private m_PermissionDay As String = "90,120,180"
    Private m_PermissionYear As String = ""

    Public Property SymbollistFullName() As String
        Get
            Return m_FullName
        End Get
        Set(ByVal value As String)
            m_FullName = value
            ' Redraws the label at once so it shows the new name.
            ShowInfo()
        End Set
    End Property

    ''' <summary>The symbol; once loaded, a new one is asked for at once.</summary>
    Public Property SymbolList() As String
        Get
            Return m_SymbolList
        End Get
        Set(ByVal value As String)
            ' Before LoadControl the value is only stored, trimmed and upper-cased; after it,
            ' ChangeSymbol also checks the host's list and requests the data.
            If bLoaded Then
                ChangeSymbol(value)
            Else
                m_SymbolList = value.Trim.ToUpper
            End If
        End Set
    End Property

    ''' <summary>"PE" or "PBV"; once loaded, a change asks again.</summary>
    Public Property Feature() As String
        Get
            Return m_Feature
        End Get
        Set(ByVal value As String)
            ' Any value not equal to "PBV" becomes "PE".
            value = If(value = "PBV", "PBV", "PE")
            ' The box is updated even when the value is unchanged, so a host setting keeps the box
            ' in step with the field.
            ComboBoxFeature.Text = value
            If value = m_Feature Then Exit Property
            m_Feature = value
            If bLoaded Then
                RaiseItemChange()
                GetWebService()
            End If
        End Set
    End Property

    ''' <summary>True shows the graph under the table.</summary>
    Public Property DisplayMode() As Boolean
        Get
            Return chkGraph.Checked
        End Get
        Set(ByVal value As Boolean)
            ' Setting Checked raises chkGraph_CheckedChanged, which shows or hides the graph and,
            ' once loaded, raises ItemChange.
            chkGraph.Checked = value
        End Set
    End Property

    ''' <summary>The period picked in the first, second and third box; blank keeps the box's own.</summary>
    Public Property StrCmb90Day() As String
        Get
            Return ComboBox_90Day.Text
        End Get
        Set(ByVal value As String)
            ' A value missing from the permitted list is ignored, so the box keeps its current
            ' choice.
            If ComboBox_90Day.Items.Contains(value) Then ComboBox_90Day.Text = value
        End Set
    End Property

    Public Property StrCmb120Day() As String
        Get
            Return ComboBox_120Day.Text
        End Get
        Set(ByVal value As String)
            If ComboBox_120Day.Items.Contains(value) Then ComboBox_120Day.Text = value
        End Set
    End Property

    Public Property StrCmb180Day() As String
        Get
            Return ComboBox_180Day.Text
        End Get
        Set(ByVal value As String)
            If ComboBox_180Day.Items.Contains(value) Then ComboBox_180Day.Text = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' The host calls this after setting its properties; only from then on do setter changes
    ''' trigger requests.
    ''' </summary>
    Public Sub LoadControl()
        bLoaded = True
        If m_SymbolList <> "" Then GetWebService()
    End Sub

    ''' <summary>
    ''' The period boxes list "ND" for each permitted day count and "NY" for each year count; each
    ''' box keeps its choice if still listed, else takes its default (90D, 120D, 180D) or the first.
    ''' </summary>
    Private Sub FillPeriods(ByVal strDays As String, ByVal strYears As String)
        m_PermissionDay = If(strDays, "")
        m_PermissionYear = If(strYears, "")
        Dim lst As New List(Of String)
        ' Val reads the leading number of each entry, so "30;90" gives "30D" and "90D", while an
        ' entry with no leading number gives 0 and is skipped.
        For Each str As String In m_PermissionDay.Split({","c, ";"c, "|"c}, StringSplitOptions.RemoveEmptyEntries)
            If Val(str) > 0 Then lst.Add(CInt(Val(str)) & "D")
        Next
        For Each str As String In m_PermissionYear.Split({","c, ";"c, "|"c}, StringSplitOptions.RemoveEmptyEntries)
            If Val(str) > 0 Then lst.Add(CInt(Val(str)) & "Y")
        Next
        Dim arrDefaults As String() = {"90D", "120D", "180D"}
        Dim arrBoxes As ComboBox() = {ComboBox_90Day, ComboBox_120Day, ComboBox_180Day}
        ' Example: for days "30,90" and no years, the list is 30D and 90D; box one takes its
        ' default 90D, while boxes two and three lack theirs and take index Math.Min(1,1) and
        ' Math.Min(2,1), both 90D.
        For i As Integer = 0 To 2
            ' The current choice is read before Items.Clear, because clearing a drop-down list box
            ' also clears its text.
            Dim strKeep As String = arrBoxes(i).Text
            arrBoxes(i).Items.Clear()
            arrBoxes(i).Items.AddRange(lst.ToArray())
            If lst.Contains(strKeep) Then
                arrBoxes(i).Text = strKeep
            ElseIf lst.Contains(arrDefaults(i)) Then
                arrBoxes(i).Text = arrDefaults(i)
            ElseIf lst.Count > 0 Then
                arrBoxes(i).SelectedIndex = Math.Min(i, lst.Count - 1)
            End If
        Next
    End Sub

    ''' <summary>
    ''' "180D" gives 180 and "3Y" gives 3 × 365 = 1095; an empty text gives 0.
    ''' </summary>
    Private Shared Function Days(ByVal strPeriod As String) As Integer
        Return CInt(Val(strPeriod) * If(strPeriod.EndsWith("Y"), 365, 1))
    End Function

    ''' <summary>
    ''' Only a symbol of the list the host gives (ComboBoxAutoComplete items) is asked for; any
    ''' other text is left and the control keeps its symbol.
    ''' </summary>
    Private Sub ChangeSymbol(ByVal strSymbol As String)
        ' Nothing becomes an empty string; trimming and upper-casing make " abc " match "ABC".
        strSymbol = If(strSymbol, "").Trim.ToUpper
        If strSymbol = "" OrElse strSymbol = m_SymbolList Then Exit Sub
        ' Rejected text is put back to the current symbol, so the box never shows a symbol that is
        ' not loaded.
        If Not ComboBoxAutoComplete.Items.Contains(strSymbol) Then
            ComboBoxAutoComplete.Text = m_SymbolList
            Exit Sub
        End If
        ' The field is set first, so ItemChange and the request both carry the new symbol.
        m_SymbolList = strSymbol
        RaiseItemChange()
        GetWebService()
    End Sub

    ''' <summary>Space (the host's hot key): the symbol box takes the typing.</summary>
    Public Sub OnSpaceBar()
        ComboBoxAutoComplete.Focus()
    End Sub

    ''' <summary>Esc (the host sends it also when the window is deactivated): text typed in the symbol box is dropped for the symbol shown.</summary>
    Public Sub OnEsc()
        ComboBoxAutoComplete.Text = m_SymbolList
    End Sub

    ''' <summary>A longer period than the reply holds asks again; a shorter one is computed from it.</summary>
    Private Sub PeriodChanged()
        If Not bLoaded Then Exit Sub
        RaiseItemChange()
        ' intAskedDays is the span of the last request: after a 180-day request, picking 1Y (365)
        ' asks again, while picking 30D is computed from the data already held.
        If MaxDays() > intAskedDays Then GetWebService() Else ShowBands()
    End Sub
    Private intAskedDays As Integer

    Private Function MaxDays() As Integer
        Return Math.Max(Days(ComboBox_90Day.Text), Math.Max(Days(ComboBox_120Day.Text), Days(ComboBox_180Day.Text)))
    End Function

    Private Sub RaiseItemChange()
        RaiseEvent ItemChange(m_SymbolList, m_Feature, DisplayMode, StrCmb90Day, StrCmb120Day, StrCmb180Day)
    End Sub

    Private Sub GetWebService()
        Try
            ' The box is set back to the loaded symbol, which also drops any half-typed text.
            ComboBoxAutoComplete.Text = m_SymbolList
            RaiseEvent StartGetWs(m_SymbolList, "SET")
            RaiseEvent EnableLoading()
            ' Stored before the call so PeriodChanged and the reply check both compare against
            ' this request's span.
            intAskedDays = MaxDays()
            ' The parameter and the user state are the same "symbol;feature;days" text, so the
            ' reply handler can tell whether the reply still matches the current settings.
            WebServices.ReturnValueAsync(m_KeyAuth, "0183", m_SymbolList & ";" & m_Feature & ";" & intAskedDays, m_SymbolList & ";" & m_Feature & ";" & intAskedDays)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("GetWebService", ex.Message)
        End Try
    End Sub

    ''' <summary>The reply of the request still wanted: "per-share;last close|yyyy-MM-dd;close;ratio#...".</summary>
    Private Sub WebServices_ReturnValueCompleted(ByVal sender As Object, ByVal e As ReturnValueCompletedEventArgs) Handles WebServices.ReturnValueCompleted
        ' Raised before any check, so every EnableLoading is paired even when the reply is
        ' dropped.
        RaiseEvent Disableloading()
        Try
            ' A stale reply is dropped: if the user switches PE to PBV before the first reply
            ' arrives, the state "X;PE;180" no longer equals "X;PBV;180", and the previous data
            ' stays shown.
            If e.Error IsNot Nothing OrElse CStr(e.UserState) <> m_SymbolList & ";" & m_Feature & ";" & intAskedDays Then Exit Sub
            lstDates = New List(Of Date)
            lstRatio = New List(Of Double)
            ' The lists and per-share value are reset before parsing, so a reply without exactly
            ' two parts or containing "ERROR" leaves no ratios, an empty table and a "no P/E" or
            ' "no P/BV" label.
            dblPerShare = 0
            Dim arrParts As String() = e.Result.Split("|"c)
            If arrParts.Length = 2 AndAlso Not e.Result.Contains("ERROR") Then
                Dim arrHead As String() = arrParts(0).Split(";"c)
                dblPerShare = Val(arrHead(0))
                dblLastClose = Val(arrHead(1))
                ' Each day is "date;close;ratio"; only the date and the ratio (field 2) are kept,
                ' and the close is not used.
                For Each strDay As String In arrParts(1).Split({"#"c}, StringSplitOptions.RemoveEmptyEntries)
                    Dim f As String() = strDay.Split(";"c)
                    lstDates.Add(Date.ParseExact(f(0), "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture))
                    lstRatio.Add(Val(f(2)))
                Next
            End If
            ShowBands()
            RaiseEvent LoadComplete(m_SymbolList, "S")
        Catch ex As Exception
            RaiseEvent SendErrorMsg("WebServices_ReturnValueCompleted", ex.Message)
        End Try
    End Sub

    ''' <summary>The ratios of the last strPeriod (calendar days back from today).</summary>
    Private Function RatiosOf(ByVal strPeriod As String) As List(Of Double)
        ' The window counts back from today, not from the newest reply date, so a period whose
        ' days all fall before it yields an empty list.
        Dim dtmFrom As Date = Date.Today.AddDays(-Days(strPeriod))
        Dim lst As New List(Of Double)
        For i As Integer = 0 To lstRatio.Count - 1
            If lstDates(i) >= dtmFrom Then lst.Add(lstRatio(i))
        Next
        Return lst
    End Function

    Private Sub ShowBands()
        gridAvg.Rows.Clear()
        gridAvg.DefaultCellStyle.ForeColor = FontNormalColor
        If lstRatio.Count > 0 Then
            For Each strPeriod As String In {StrCmb90Day, StrCmb120Day, StrCmb180Day}
                Dim lst As List(Of Double) = RatiosOf(strPeriod)
                If lst.Count = 0 Then Continue For
                Dim dblAvg As Double = lst.Average()
                ' This is the population deviation, dividing by the count: ratios 10, 12 and 14
                ' give an average of 12, squared gaps of 4, 0 and 4, 8 / 3, and SD ≈ 1.63, so the
                ' bands are 13.63 and 10.37.
                Dim dblSD As Double = Math.Sqrt(lst.Sum(Function(r) (r - dblAvg) ^ 2) / lst.Count)
                ' Price at Avg is the average ratio times EPS or BVPS: an average of 12 with a
                ' per-share value of 2.50 gives 30.00.
                Dim intRow As Integer = gridAvg.Rows.Add(strPeriod, F(dblAvg), F(dblAvg + dblSD), F(dblAvg - dblSD), F(lst.Min()), F(lst.Max()), F(dblAvg * dblPerShare))
                ' Rounded to the two places shown, so the colour agrees with the displayed number:
                ' 30.004 shows as 30.00 and, against a last close of 30.00, gets NoChgColor.
                Dim dblAtAvg As Double = Math.Round(dblAvg * dblPerShare, 2)
                gridAvg.Rows(intRow).Cells(1).Style.ForeColor = ValueColor
                gridAvg.Rows(intRow).Cells(6).Style.ForeColor = If(dblAtAvg > dblLastClose, UpColor, If(dblAtAvg < dblLastClose, DownColor, NoChgColor))
            Next
        End If
        ShowInfo()
        picGraph.Invalidate()
    End Sub

    ''' <summary>Live trades (LE) of the symbol: its last price, against which the prices at the averages are coloured.</summary>
    Public Sub DataIn(ByVal strText As String)
        Try
            oMsg.DataInMsg(strText)
            ' Only LE messages for this symbol, compared after trimming, are used, and only once
            ' ratios exist, since without them there are no rows to recolour.
            If oMsg.MsgType <> "LE" OrElse oMsg.GetValue(Message.SET_LE.Share).Trim <> m_SymbolList OrElse lstRatio.Count = 0 Then Exit Sub
            dblLastClose = Val(oMsg.GetValue(Message.SET_LE.ExcPrice))
            ' All rows are recomputed so that the price-at-average colours and the label's close
            ' reflect the new price.
            ShowBands()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("DataIn", ex.Message)
        End Try
    End Sub

    Private Sub ShowInfo()
        Dim strRatio As String = If(m_Feature = "PBV", "P/BV", "P/E")
        If lstRatio.Count = 0 Then
            lblInfo.Text = m_SymbolList & " " & m_FullName & ": no " & strRatio
        Else
            ' lstRatio is oldest first, so Last() is the newest ratio.
            lblInfo.Text = m_SymbolList & " " & m_FullName & "  Close " & F(dblLastClose) & "  " & strRatio & " " & F(lstRatio.Last()) &
                "  " & If(m_Feature = "PBV", "BVPS ", "EPS ") & F(dblPerShare)
        End If
    End Sub

    ''' <summary>
    ''' Every number in the table and label goes through this two-decimal format; the graph reads
    ''' the averages back from this text.
    ''' </summary>
    Private Shared Function F(ByVal dbl As Double) As String
        Return dbl.ToString("0.00")
    End Function

    ''' <summary>The ratios of the longest period as a line or bars, and each period's average as a level line.</summary>
    Private Sub picGraph_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles picGraph.Paint
        ' At least two points are needed, because X divides by Count - 1.
        If lstRatio.Count < 2 Then Exit Sub
        ' A 5% margin keeps the extremes off the edges: a minimum of 10 and a maximum of 20 give a
        ' scale from 9.5 to 21.
        Dim dblMin As Double = lstRatio.Min() * 0.95, dblMax As Double = lstRatio.Max() * 1.05
        Dim w As Single = picGraph.Width, h As Single = picGraph.Height
        ' Screen y grows downward, so the scale is flipped: dblMax maps to 0 and dblMin maps to h.
        Dim Y = Function(r As Double) CSng(h - (r - dblMin) / (dblMax - dblMin) * h)
        ' Index 0 maps to x = 0 and the last index maps to w - 1, with the days spaced evenly
        ' between.
        Dim X = Function(i As Integer) CSng(i * (w - 1) / (lstRatio.Count - 1))
        Using oPen As New Pen(FontNormalColor)
            For i As Integer = 1 To lstRatio.Count - 1
                If ComboBoxArtStyle.Text = "Bar" Then
                    e.Graphics.DrawLine(oPen, X(i), h, X(i), Y(lstRatio(i)))
                Else
                    e.Graphics.DrawLine(oPen, X(i - 1), Y(lstRatio(i - 1)), X(i), Y(lstRatio(i)))
                End If
            Next
        End Using
        Using oPen As New Pen(ValueColor) With {.DashStyle = Drawing2D.DashStyle.Dash}
            ' The average lines are read back from column 1 of the grid, so only periods that
            ' produced a row are drawn.
            For Each oRow As DataGridViewRow In gridAvg.Rows
                e.Graphics.DrawLine(oPen, 0, Y(Val(oRow.Cells(1).Value)), w, Y(Val(oRow.Cells(1).Value)))
            Next
        End Using
    End Sub

    Private Sub chkGraph_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkGraph.CheckedChanged
        picGraph.Visible = chkGraph.Checked
        If bLoaded Then RaiseItemChange()
    End Sub

    ''' <summary>
    ''' A focus entering the grid and a click on the graph both tell the host that this control is
    ''' active.
    ''' </summary>
    Private Sub gridAvg_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles gridAvg.Enter, picGraph.Click
        RaiseEvent Activated()
    End Sub

    Private Sub gridAvg_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles gridAvg.MouseDown
        ' A left press arms a drag and a right press asks the host to open the symbol elsewhere;
        ' the first move with the left button held raises Drag once and disarms it.
        bDragging = e.Button = MouseButtons.Left
        If e.Button = MouseButtons.Right AndAlso m_SymbolList <> "" Then RaiseEvent OpenWith(m_SymbolList)
    End Sub

    Private Sub gridAvg_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles gridAvg.MouseMove
        If bDragging AndAlso e.Button = MouseButtons.Left AndAlso m_SymbolList <> "" Then
            bDragging = False
            RaiseEvent Drag(m_SymbolList, FontNormalColor)
        End If
    End Sub

End Class
