' Keeps a list of industry rows, fills it from one asynchronous web service reply and then patches
' it from broadcast text, drawing each change into a grid that paints onto a picture box.
' LoadControl must run first: it builds the grid columns once, sets bLoaded and requests the
' selected market, and the completion handler rebuilds oRows and adds one blank grid item per row
' before PaintAll writes them. DataIn then updates oRows in place and redraws only the touched
' rows through ShowRow, so the list and the grid must stay the same length. Most appearance
' setters go through PaintAll, which does nothing until bLoaded is set. Mouse handlers map the
' grid's selected row back to an industry through RowAt and raise events for the host.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.BroadcastMsg

''' <summary>
''' Industry index board: one row per industry of the SET (tab 0) or, when DisplayIndustryMAI is
''' on, of the mai (tab 1): index, change, %change, volume, value and time. It loads with Cmd 0163
''' and follows IV and IVV (SET) or IM and IVM (mai), which the host passes to DataIn. These hold
''' each industry at its number: field number + 4 of IV and IM, entry number - 1 of the
''' ":"-separated list "x#volume#value" of IVV and IVM.
''' </summary>
Public Class wcIndustryIndex
    Inherits UserControl

    Public Event Activated()
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event Drag(ByVal Symbol As String, ByVal Color As Color)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    ''' <summary>
    ''' Within this class it is raised only from PictureBox1_MouseLeave, and always with False.
    ''' </summary>
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)

    ''' <summary>The SET industries' names and broadcast numbers, filled by the host.</summary>
    Public dictIndustrySET As New Dictionary(Of String, String)
    ''' <summary>
    ''' When False, ShowRow skips FlashActive, so updates redraw without the flash highlight.
    ''' </summary>
    Public Property Flash As Boolean

    ''' <summary>
    ''' The order fixes the grid column numbers: grid column c, counted from 1 in TextMatrix and
    ''' ColumnWidth, holds arrColumn(c - 1), and oGridList_MouseOver maps header columns back
    ''' through this array.
    ''' </summary>
    Private ReadOnly arrColumn() As String = {"Industry", "Index", "Chg", "%Chg", "Volume", "Value", "Time"}
    ''' <summary>Each column's share of the box (%): Volume and Value hold the longest figures.</summary>
    Private ReadOnly arrColWidth() As Integer = {15, 13, 10, 10, 17, 21, 14}
    ''' <summary>
    ''' Its tab count doubles as the DisplayIndustryMAI flag, and its selected index picks the
    ''' market for both requests and broadcasts.
    ''' </summary>
    Private WithEvents TabControl1 As New TabControl With {.Dock = DockStyle.Top, .Height = 22}
    Private WithEvents PictureBox1 As New PictureBox With {.Dock = DockStyle.Fill}
    Private WithEvents oGridList As New StockGridList
    Private WithEvents ws As New TorneRel.Libraries.WebService.wsRef.Service()
    ''' <summary>
    ''' Entry i is drawn on grid row i + 1 because grid row 0 is the header.
    ''' </summary>
    Private oRows As New List(Of clsIndustryRow)
    ''' <summary>
    ''' Set once the grid has its columns; PaintAll, Resize and tab changes do nothing before it, so
    ''' style properties set early only store their values until the first reply is painted.
    ''' </summary>
    Private bLoaded As Boolean
    ''' <summary>
    ''' Starts True so that moves before any press raise no Drag; MouseDown clears it and the first
    ''' left-button move sets it again, giving at most one Drag per press.
    ''' </summary>
    Private bDragged As Boolean = True
    Private m_KeyAuth As String = ""
    Private m_Url As String = ""
    Private m_DisplayVolume As Boolean = True
    Private m_FlashColor As Color = Color.LightBlue

    ''' <summary>One industry: its broadcast number, previous close and the day's figures.</summary>
    Private Class clsIndustryRow
        Public Name As String = ""
        Public Time As String = ""
        ''' <summary>
        ''' Worked: Id 3 reads IV field 7 and the third IVV entry (index 2). Id 0 still reads IV
        ''' field 4, but IVV skips it.
        ''' </summary>
        Public Id As Integer
        ''' <summary>
        ''' Prev is the previous close that ShowRow measures change and %change against.
        ''' </summary>
        Public Prev, Index, Volume, Value As Double
    End Class

    Public Sub New()
        MyBase.New()
        ' The SET tab is added here and stays at index 0; DisplayIndustryMAI only adds or removes
        ' index 1.
        TabControl1.TabPages.Add("SET")
        ' PictureBox1 is added before TabControl1 so the top-docked tab strip is laid out first
        ' and the filled box takes only the space below it.
        Me.Controls.Add(PictureBox1)
        Me.Controls.Add(TabControl1)
    End Sub

#Region "Properties"
    Public ReadOnly Property PictureBox() As PictureBox
        Get
            Return PictureBox1
        End Get
    End Property

    Public Property KeyAuth() As String
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal value As String)
            m_KeyAuth = value
        End Set
    End Property

    Public Property Url() As String
        Get
            Return m_Url
        End Get
        Set(ByVal value As String)
            m_Url = value
            ' Requests go to ws.Url; m_Url only serves the getter.
            ws.Url = value
        End Set
    End Property

    ''' <summary>
    ''' These write-only setters forward connection settings to the proxy and keep no copy in this
    ''' control, which is why they have no getters.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            ws.Proxy = value
        End Set
    End Property
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            ws.Timeout = value
        End Set
    End Property
    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            ws.MyKeepAlive = value
        End Set
    End Property
    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            ws.SoapVersion = value
        End Set
    End Property
    Public WriteOnly Property SetMyHttpVersion() As System.Version
        Set(ByVal value As System.Version)
            ws.MyHttpVersion = value
        End Set
    End Property

    ''' <summary>Shows the mai tab (index 1) beside the SET one.</summary>
    Public Property DisplayIndustryMAI() As Boolean
        Get
            ' The tab count is the only record of this setting.
            Return TabControl1.TabPages.Count > 1
        End Get
        Set(ByVal value As Boolean)
            ' Adding only at count 1 and removing only index 1 means repeated sets never add a
            ' second MAI tab and never remove SET.
            If value AndAlso TabControl1.TabPages.Count = 1 Then TabControl1.TabPages.Add("MAI")
            If Not value AndAlso TabControl1.TabPages.Count > 1 Then TabControl1.TabPages.RemoveAt(1)
        End Set
    End Property

    ''' <summary>0: the SET industries, 1: the mai ones.</summary>
    Public Property TabSelectIdx() As Integer
        Get
            ' SelectedIndex is -1 when no tab is selected; clamping makes that read as the SET
            ' tab.
            Return Math.Max(TabControl1.SelectedIndex, 0)
        End Get
        Set(ByVal value As Integer)
            ' A different value raises SelectedIndexChanged, which reloads once bLoaded is set.
            TabControl1.SelectedIndex = value
        End Set
    End Property

    ''' <summary>Shows the volume and value columns.</summary>
    Public Property DisplayVolume() As Boolean
        Get
            Return m_DisplayVolume
        End Get
        Set(ByVal value As Boolean)
            m_DisplayVolume = value
            PaintAll()
        End Set
    End Property

    Public Property FlashColor() As Color
        Get
            Return m_FlashColor
        End Get
        Set(ByVal value As Color)
            m_FlashColor = value
            ' Goes to the grid directly rather than through PaintAll, so it applies even before
            ' the grid is loaded.
            oGridList.FlashColor = value
        End Set
    End Property

    Private m_BgColor As Color = Color.Black
    Public Property BgColor() As Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal value As Color)
            m_BgColor = value
            PaintAll()
        End Set
    End Property
    Private m_GridColor As Color = Color.DimGray
    Public Property GridColor() As Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal value As Color)
            m_GridColor = value
            PaintAll()
        End Set
    End Property
    Private m_FontSize As Integer = 10
    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            m_FontSize = value
            PaintAll()
        End Set
    End Property
    Private m_FontName As String = "Arial"
    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            m_FontName = value
            PaintAll()
        End Set
    End Property
    Private m_UpColor As Color = Color.Lime
    Public Property UpColor() As Color
        Get
            Return m_UpColor
        End Get
        Set(ByVal value As Color)
            m_UpColor = value
            PaintAll()
        End Set
    End Property
    Private m_NoChgColor As Color = Color.Yellow
    Public Property NoChgColor() As Color
        Get
            Return m_NoChgColor
        End Get
        Set(ByVal value As Color)
            m_NoChgColor = value
            PaintAll()
        End Set
    End Property
    Private m_DownColor As Color = Color.Red
    Public Property DownColor() As Color
        Get
            Return m_DownColor
        End Get
        Set(ByVal value As Color)
            m_DownColor = value
            PaintAll()
        End Set
    End Property
    Private m_DateTimeColor As Color = Color.White
    Public Property DateTimeColor() As Color
        Get
            Return m_DateTimeColor
        End Get
        Set(ByVal value As Color)
            m_DateTimeColor = value
            PaintAll()
        End Set
    End Property
    Private m_HeaderBgColor As Color = Color.FromArgb(40, 40, 40)
    Public Property HeaderBgColor() As Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal value As Color)
            m_HeaderBgColor = value
            PaintAll()
        End Set
    End Property
    Private m_FontHeaderColor As Color = Color.White
    Public Property FontHeaderColor() As Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal value As Color)
            m_FontHeaderColor = value
            PaintAll()
        End Set
    End Property
    Private m_VolumeColor As Color = Color.Green
    Public Property VolumeColor() As Color
        Get
            Return m_VolumeColor
        End Get
        Set(ByVal value As Color)
            m_VolumeColor = value
            PaintAll()
        End Set
    End Property
    Private m_ValueColor As Color = Color.Wheat
    Public Property ValueColor() As Color
        Get
            Return m_ValueColor
        End Get
        Set(ByVal value As Color)
            m_ValueColor = value
            PaintAll()
        End Set
    End Property
    Private m_SortHeaderColor As Color = Color.Orange
    Public Property SortHeaderColor() As Color
        Get
            Return m_SortHeaderColor
        End Get
        Set(ByVal value As Color)
            m_SortHeaderColor = value
            PaintAll()
        End Set
    End Property
#End Region

    ''' <summary>Builds the grid once and asks for the industries of the selected tab (Cmd 0163).</summary>
    Public Sub LoadControl()
        Try
            If Not bLoaded Then
                ' Widths come from ColumnWidth, which uses the box's current width with a
                ' 420-pixel floor.
                For i As Integer = 0 To arrColumn.Length - 1
                    oGridList.AddColumn(arrColumn(i), ColumnWidth(i))
                    oGridList.InitialEditColumn(arrColumn(i), ColumnWidth(i))
                Next
                ' Swapping and sorting stay off because rows are addressed by position: grid row i
                ' + 1 is always oRows(i).
                oGridList.CanSwapColumn = False
                oGridList.CanSortByColumn = False
                ' The grid paints into PictureBox1, whose mouse events below are forwarded to it.
                oGridList.PictureBox = PictureBox1
                oGridList.AutoScrollBar = True
                oGridList.FlashColor = m_FlashColor
                ' Set only here, so later calls go straight to the request.
                bLoaded = True
            End If
            RaiseEvent StartGetWs("", "")
            ' The market string is passed twice: once as a call argument and once as the user
            ' state that the completion handler compares with the tab selected then.
            Dim strMarket As String = If(TabSelectIdx = 1, "mai", "SET")
            ' The call is asynchronous. The reply arrives in ws_ReturnValueCompleted, so a quick
            ' tab switch can leave two requests outstanding.
            ws.ReturnValueAsync(m_KeyAuth, "0163", strMarket, strMarket)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub LoadControl", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reply rows "name;no;prev;index;volume;value;time", "|"-separated. A SET industry takes its
    ''' number from dictIndustrySET where the host has it. A reply for a tab no longer selected is
    ''' dropped.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Dim bMai As Boolean = CStr(e.UserState) = "mai"
        ' A reply for the other market exits here. For example, a SET reply that lands after the
        ' user has moved to MAI is dropped, and the mai rows wait for their own reply. The exit
        ' comes before the Try, so LoadComplete is not raised for it.
        If bMai <> (TabSelectIdx = 1) Then Exit Sub
        Try
            Dim strReply As String
            Try
                ' Reading Result throws when the call failed. Its message is then used as the
                ' reply, which either contains "error" or splits into rows too short to use, so
                ' the board ends up empty.
                strReply = e.Result
            Catch ex As Exception
                strReply = ex.Message
            End Try
            ' Both are emptied before parsing, so oRows and the grid keep the same count even when
            ' the reply is rejected.
            oRows.Clear()
            oGridList.RemoveAllItem()
            ' A reply containing "error" anywhere, in any letter case, counts as no data.
            If strReply <> "" AndAlso InStr(strReply.ToLower, "error") <= 0 Then
                For Each strRow As String In strReply.Split("|"c)
                    Dim a As String() = strRow.Split(";"c)
                    ' Rows with fewer than seven fields are skipped, which also drops the empty
                    ' piece left by a trailing "|".
                    If a.Length < 7 Then Continue For
                    Dim strId As String = a(1)
                    ' For SET, the host's dictionary, keyed by the industry name, overrides the
                    ' number in the reply; the mai tab keeps the reply's number.
                    If Not bMai AndAlso dictIndustrySET.ContainsKey(a(0)) Then strId = dictIndustrySET(a(0))
                    ' Val reads only the leading number and gives 0 where there is none, so a bad
                    ' field becomes 0 rather than an error. A figure with a thousands separator
                    ' such as "1,234.50" reads as 1.
                    oRows.Add(New clsIndustryRow With {.Name = a(0), .Id = CInt(Val(strId)), .Prev = Val(a(2)), .Index = Val(a(3)), .Volume = Val(a(4)), .Value = Val(a(5)), .Time = a(6)})
                    ' Adds one blank grid item per industry; PaintAll fills in the text.
                    oGridList.AddItem("")
                Next
            End If
            PaintAll()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted", ex.Message)
        Finally
            ' Raised in Finally so the host hears of completion even after a parse error.
            RaiseEvent LoadComplete("", "")
        End Try
    End Sub

    Private Shared Function Field(ByVal oMsg As Message, ByVal intIndex As Integer) As String
        Try
            ' An index the message lacks yields "", which Val turns into 0, so a short message
            ' skips rows instead of stopping the loop.
            Return oMsg.GetValue(intIndex)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' IV (IM on the mai tab) sets each industry's level, IVV (IVM) its volume and value. The
    ''' messages of the other market, and an industry whose field is empty or missing, are left alone.
    ''' </summary>
    Public Sub DataIn(ByVal text As String)
        Try
            Dim oMsg As New Message
            oMsg.DataInMsg(text)
            ' Only the selected market's messages apply, because oRows holds only that market's
            ' industries.
            Dim bMai As Boolean = TabSelectIdx = 1
            If oMsg.MsgType = If(bMai, "IM", "IV") Then
                For i As Integer = 0 To oRows.Count - 1
                    ' Worked: Id 2 reads field 6. Val gives 0 for an empty or missing field.
                    Dim dblIndex As Double = Val(Field(oMsg, oRows(i).Id + 4))
                    ' A 0 means no figure, so the row keeps its last level and does not flash.
                    If dblIndex = 0 Then Continue For
                    oRows(i).Index = dblIndex
                    ' Every row updated by one message takes that message's single time field.
                    oRows(i).Time = Field(oMsg, Message.SET_IV.IDX_Time)
                    ' True, so a level change flashes the Index column when Flash is on.
                    ShowRow(i, True)
                Next
            ElseIf oMsg.MsgType = If(bMai, "IVM", "IVV") Then
                ' Worked: with "a#1000#2500:b#300#900", Id 2 takes entry 1, "b#300#900", and gets
                ' volume 300 and value 900; the first piece of an entry is not read.
                Dim arrEntry As String() = Field(oMsg, Message.SET_IVV.IndustryValues).Split(":"c)
                For i As Integer = 0 To oRows.Count - 1
                    ' Ids below 1 or beyond the list have no entry and are skipped, which keeps
                    ' the index in range.
                    If oRows(i).Id < 1 OrElse oRows(i).Id > arrEntry.Length Then Continue For
                    Dim a As String() = arrEntry(oRows(i).Id - 1).Split("#"c)
                    If a.Length < 3 Then Continue For
                    oRows(i).Volume = Val(a(1))
                    oRows(i).Value = Val(a(2))
                    oRows(i).Time = Field(oMsg, Message.SET_IVV.Time)
                    ' False, so volume and value changes redraw without flashing.
                    ShowRow(i, False)
                Next
            End If
            ' The box is invalidated once per message, after all rows have been written.
            PictureBox1.Invalidate()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DataIn", ex.Message)
        End Try
    End Sub

    Private Function ChgColor(ByVal dblChg As Double) As Color
        ' Above 0 gives the up colour, below 0 the down colour, and exactly 0 the no-change
        ' colour. It colours the change columns and the Drag event.
        Return If(dblChg > 0, m_UpColor, If(dblChg < 0, m_DownColor, m_NoChgColor))
    End Function

    Private Sub PaintAll()
        If Not bLoaded Then Exit Sub
        Try
            Me.BackColor = m_BgColor
            oGridList.BackColor = m_BgColor
            oGridList.FontName = m_FontName
            oGridList.FontSize = m_FontSize
            oGridList.BorderColor = m_GridColor
            oGridList.ColumnBorderColor = m_GridColor
            oGridList.SortColor = m_SortHeaderColor
            ' Header colours are set on each column, not on the grid as a whole.
            For Each oColumn As clsColumn In oGridList.Columns
                oColumn.BackColorMatrix = m_HeaderBgColor
                oColumn.ForeColorMatrix = m_FontHeaderColor
            Next
            ' The Volume and Value columns are hidden or shown together.
            oGridList.ColumnVisible(4) = m_DisplayVolume
            oGridList.ColumnVisible(5) = m_DisplayVolume
            ' Every row is rewritten so new colours and fonts reach cells already filled.
            For i As Integer = 0 To oRows.Count - 1
                ShowRow(i, False)
            Next
            PictureBox1.Invalidate()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PaintAll", ex.Message)
        End Try
    End Sub

    ''' <summary>Writes one industry into grid row i + 1; bFlash flashes its index when Flash is on.</summary>
    Private Sub ShowRow(ByVal i As Integer, ByVal bFlash As Boolean)
        Dim o As clsIndustryRow = oRows(i)
        Dim r As Integer = i + 1
        ' An index of 0 means no level yet, so the change shows 0 instead of minus the previous
        ' close.
        Dim dblChg As Double = If(o.Index = 0, 0, o.Index - o.Prev)
        ' Worked: Prev 1,500.00 and Index 1,530.00 give Chg +30.00 and %Chg 30 * 100 / 1500 =
        ' +2.00. With Prev 0, %Chg shows 0.00 instead of dividing by zero.
        Dim arrText() As String = {o.Name, o.Index.ToString("#,##0.00"), dblChg.ToString("+#,##0.00;-#,##0.00;0.00"),
            If(o.Prev = 0, 0, dblChg * 100 / o.Prev).ToString("+0.00;-0.00;0.00"), o.Volume.ToString("#,##0"), o.Value.ToString("#,##0"), o.Time}
        Dim clrChg As Color = ChgColor(dblChg)
        ' The name, Index, Chg and %Chg all take the change colour.
        Dim arrColor() As Color = {clrChg, clrChg, clrChg, clrChg, m_VolumeColor, m_ValueColor, m_DateTimeColor}
        ' Grid columns count from 1, so text c - 1 goes into column c.
        For c As Integer = 1 To arrText.Length
            oGridList.TextMatrix(r, c) = arrText(c - 1)
            oGridList.ForeColorMatrix(r, c) = arrColor(c - 1)
            oGridList.BackColorMatrix(r, c) = m_BgColor
            oGridList.TextAlignMatrix(r, c) = If(c = 1, StockGridList.TextAlign.Left, StockGridList.TextAlign.Right)
        Next
        ' Only grid column 2, the Index, flashes.
        If bFlash AndAlso Flash Then oGridList.FlashActive(r, 2)
    End Sub

    ''' <summary>The industry shown on a grid row, Nothing on the header or below the last.</summary>
    Private Function RowAt(ByVal intRow As Integer) As clsIndustryRow
        Return If(intRow >= 1 AndAlso intRow <= oRows.Count, oRows(intRow - 1), Nothing)
    End Function

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TabControl1.SelectedIndexChanged
        RaiseEvent Activated()
        ' A tab switch reloads the rows of the newly selected market; before the first LoadControl
        ' it only reports activation.
        If bLoaded Then LoadControl()
    End Sub

    ''' <summary>A right click offers the row's industry to the host's Open With menu.</summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseDown
        RaiseEvent Activated()
        Try
            ' Clearing the flag arms the next left-button move to raise one Drag.
            bDragged = False
            oGridList.OnMouseDown(e.X, e.Y)
            ' RowSel is read after the grid has handled the press.
            Dim o As clsIndustryRow = RowAt(oGridList.RowSel)
            If o IsNot Nothing AndAlso e.Button = MouseButtons.Right Then RaiseEvent OpenWith(o.Name)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDown", ex.Message)
        End Try
    End Sub

    ''' <summary>Dragging a row with the left button hands its industry to the host once a press.</summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseMove
        If bDragged OrElse e.Button <> MouseButtons.Left Then Exit Sub
        bDragged = True
        Dim o As clsIndustryRow = RowAt(oGridList.RowSel)
        ' The colour passed is ChgColor of Index - Prev.
        If o IsNot Nothing Then RaiseEvent Drag(o.Name, ChgColor(o.Index - o.Prev))
    End Sub

    Private Sub PictureBox1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.DoubleClick
        Dim o As clsIndustryRow = RowAt(oGridList.RowSel)
        ' Passes the grid's own row and column numbers, where data rows start at 1.
        If o IsNot Nothing Then RaiseEvent DoubleClickColumn(o.Name, oGridList.RowSel, oGridList.ColSel)
    End Sub

    Private Sub oGridList_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList.MouseOver
        ' Only header cells (row 0) report a column name. Col counts from 1, so Col 3 names "Chg".
        If Row = 0 AndAlso Col >= 1 AndAlso Col <= arrColumn.Length Then RaiseEvent MouseOverColumn(arrColumn(CInt(Col) - 1))
    End Sub

    Private Sub PictureBox1_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.MouseLeave
        RaiseEvent MouseLeaveColumn(False)
    End Sub

    ''' <summary>The columns share the width the box has now (it is small while the window is built).</summary>
    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.Resize
        If Not bLoaded Then Exit Sub
        ' After load, each resize recomputes every width from the same percentages.
        For c As Integer = 1 To arrColumn.Length
            oGridList.ColumnWidth(c) = ColumnWidth(c - 1)
        Next
        PictureBox1.Invalidate()
    End Sub

    Private Function ColumnWidth(ByVal intIndex As Integer) As Integer
        ' Uses the box width, at least 420, times the column's percentage with integer division.
        ' Worked: a 600-pixel box gives Value 600 * 21 \ 100 = 126. The shares add up to 100.
        Return Math.Max(PictureBox1.Width, 420) * arrColWidth(intIndex) \ 100
    End Function

    Private Sub wcIndustryIndex_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseWheel
        ' Wheel events reach the control rather than the picture box, so they are passed on to the
        ' grid.
        oGridList.OnMouseWheel(sender, e)
    End Sub

End Class
