Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.BroadcastMsg

''' <summary>
''' Sector index board: SetRow rows, each showing the sector of SymbolList at that row (or none):
''' index, change, %change, previous close, P/E and P/BV at the end of day MaxDate, volume and
''' value. It loads with Cmd 0164 and follows SI (each sector's level at field number - 1) and SIV
''' (entry number - 1 of the ":"-separated list "x#volume#value"), which the host passes to
''' DataIn once doAction is on; the numbers are those of dictSectors. Unless DisplayAllSectors,
''' a sector typed or picked in ComboBox replaces the selected row's.
''' </summary>
Public Class wcSectorIndex
    Inherits UserControl

    Public Event Activated()
    Public Event EnableLoading()
    Public Event DisableLoading()
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As String, ByVal Col As String)
    Public Event ItemChange(ByVal Page As Single, ByVal Symbol As String, ByVal Row As Byte)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event StartGetWS(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event Drag(ByVal Symbol As String, ByVal Color As Color)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)

    ''' <summary>The sectors' names and broadcast numbers, filled by the host.</summary>
    Public dictSectors As New Dictionary(Of String, String)
    Public Property Flash As Boolean
    ''' <summary>Set by the host once its window is shown; real-time messages are taken from then on.</summary>
    Public Property doAction As Boolean

    Private ReadOnly arrColumn() As String = {"Sector", "Index", "Chg", "%Chg", "Prev", "P/E", "P/BV", "Volume", "Value"}
    Private WithEvents ComboBox1 As New ComboBox With {.Dock = DockStyle.Top, .AutoCompleteSource = AutoCompleteSource.CustomSource}
    Private WithEvents PictureBox1 As New PictureBox With {.Dock = DockStyle.Fill}
    Private WithEvents oGridList As New StockGridList
    Private WithEvents ws As New TorneRel.Libraries.WebService.wsRef.Service()
    Private oRows As New List(Of clsSectorRow)
    Private bLoaded As Boolean
    Private bDragged As Boolean = True
    Private m_KeyAuth As String = ""
    Private m_Url As String = ""
    Private m_MaxDate As String = ""
    Private m_DisplayAllSectors As Boolean
    Private m_DisplayVolume As Boolean = True
    Private m_FlashColor As Color = Color.LightBlue

    ''' <summary>One row: its sector (blank for none) and the sector's figures.</summary>
    Private Class clsSectorRow
        Public Name As String = ""
        Public Prev, Index, PE, PBV, Volume, Value As Double
    End Class

    Public Sub New()
        MyBase.New()
        Me.Controls.Add(PictureBox1)
        Me.Controls.Add(ComboBox1)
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
            ws.Url = value
        End Set
    End Property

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

    ''' <summary>The box in which a sector is typed or picked for the selected row.</summary>
    Public ReadOnly Property ComboBox() As ComboBox
        Get
            Return ComboBox1
        End Get
    End Property

    Public Property AutoComplete() As Boolean
        Get
            Return ComboBox1.AutoCompleteMode <> AutoCompleteMode.None
        End Get
        Set(ByVal value As Boolean)
            ComboBox1.AutoCompleteMode = If(value, AutoCompleteMode.SuggestAppend, AutoCompleteMode.None)
        End Set
    End Property

    ''' <summary>The end of day that the P/E and P/BV are of, as the server gives it.</summary>
    Public ReadOnly Property MaxDate() As String
        Get
            Return m_MaxDate
        End Get
    End Property

    ''' <summary>The number of rows; rows past the sectors given stay blank.</summary>
    Public Property SetRow() As Integer
        Get
            Return oRows.Count
        End Get
        Set(ByVal value As Integer)
            While oRows.Count < value
                oRows.Add(New clsSectorRow)
            End While
            If oRows.Count > value Then oRows.RemoveRange(value, oRows.Count - value)
        End Set
    End Property

    ''' <summary>
    ''' The sector of a row (from 0); -1 stands for all rows as ";"-separated names, which also
    ''' adds rows where there are more names than rows.
    ''' </summary>
    Public Property SymbolList(ByVal Index As Integer) As String
        Get
            If Index = -1 Then Return String.Join(";", oRows.Select(Function(o) o.Name))
            Return oRows(Index).Name
        End Get
        Set(ByVal value As String)
            If Index <> -1 Then
                oRows(Index) = New clsSectorRow With {.Name = value.Trim}
                Exit Property
            End If
            Dim arrName As String() = If(value, "").Split(";"c)
            SetRow = Math.Max(SetRow, arrName.Length)
            For i As Integer = 0 To oRows.Count - 1
                oRows(i) = New clsSectorRow With {.Name = If(i < arrName.Length, arrName(i).Trim, "")}
            Next
        End Set
    End Property

    ''' <summary>The rows show a fixed list (an industry's sectors): ComboBox changes none.</summary>
    Public Property DisplayAllSectors() As Boolean
        Get
            Return m_DisplayAllSectors
        End Get
        Set(ByVal value As Boolean)
            m_DisplayAllSectors = value
            ComboBox1.Enabled = Not value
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

    ''' <summary>Builds the grid once and asks for the rows' sectors (Cmd 0164).</summary>
    Public Sub LoadControl()
        Try
            If Not bLoaded Then
                For Each strColumn As String In arrColumn
                    oGridList.AddColumn(strColumn, Math.Max(PictureBox1.Width, 450) \ arrColumn.Length)
                    oGridList.InitialEditColumn(strColumn, Math.Max(PictureBox1.Width, 450) \ arrColumn.Length)
                Next
                oGridList.CanSwapColumn = False
                oGridList.CanSortByColumn = False
                oGridList.PictureBox = PictureBox1
                oGridList.AutoScrollBar = True
                oGridList.FlashColor = m_FlashColor
                bLoaded = True
            End If
            RaiseEvent StartGetWS("", "")
            RaiseEvent EnableLoading()
            ws.ReturnValueAsync(m_KeyAuth, "0164", SymbolList(-1))
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub LoadControl", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reply: the end of day date, then one row per sector asked, "|"-separated:
    ''' "name;prev;index;volume;value;pe;pbv;time" (empty for a name the server has no sector of).
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        RaiseEvent DisableLoading()
        Try
            Dim strReply As String
            Try
                strReply = e.Result
            Catch ex As Exception
                strReply = ex.Message
            End Try
            If strReply <> "" AndAlso InStr(strReply.ToLower, "error") <= 0 Then
                Dim arrRow As String() = strReply.Split("|"c)
                m_MaxDate = arrRow(0)
                For i As Integer = 0 To oRows.Count - 1
                    Dim a As String() = If(i + 1 < arrRow.Length, arrRow(i + 1), "").Split(";"c)
                    If a.Length < 8 Then Continue For
                    oRows(i) = New clsSectorRow With {.Name = oRows(i).Name, .Prev = Val(a(1)), .Index = Val(a(2)), .Volume = Val(a(3)), .Value = Val(a(4)), .PE = Val(a(5)), .PBV = Val(a(6))}
                Next
            End If
            oGridList.RemoveAllItem()
            For i As Integer = 1 To oRows.Count
                oGridList.AddItem("")
            Next
            PaintAll()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted", ex.Message)
        Finally
            RaiseEvent LoadComplete("", "")
        End Try
    End Sub

    Private Shared Function Field(ByVal oMsg As Message, ByVal intIndex As Integer) As String
        Try
            Return oMsg.GetValue(intIndex)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>The broadcast number of a row's sector, 0 for none.</summary>
    Private Function SectorNo(ByVal o As clsSectorRow) As Integer
        Return If(o.Name <> "" AndAlso dictSectors.ContainsKey(o.Name), CInt(Val(dictSectors(o.Name))), 0)
    End Function

    ''' <summary>
    ''' SI sets each shown sector's level, SIV its volume and value. A sector whose field is empty
    ''' or missing is left alone; nothing is taken before doAction.
    ''' </summary>
    Public Sub DataIn(ByVal text As String)
        If Not doAction OrElse Not bLoaded Then Exit Sub
        Try
            Dim oMsg As New Message
            oMsg.DataInMsg(text)
            Dim arrEntry As String() = If(oMsg.MsgType = "SIV", Field(oMsg, Message.SET_SIV.SectorValues).Split(":"c), Nothing)
            For i As Integer = 0 To oRows.Count - 1
                Dim intNo As Integer = SectorNo(oRows(i))
                If intNo < 1 Then Continue For
                If oMsg.MsgType = "SI" Then
                    Dim dblIndex As Double = Val(Field(oMsg, intNo - 1))
                    If dblIndex = 0 Then Continue For
                    oRows(i).Index = dblIndex
                    ShowRow(i, True)
                ElseIf arrEntry IsNot Nothing AndAlso intNo <= arrEntry.Length Then
                    Dim a As String() = arrEntry(intNo - 1).Split("#"c)
                    If a.Length < 3 Then Continue For
                    oRows(i).Volume = Val(a(1))
                    oRows(i).Value = Val(a(2))
                    ShowRow(i, False)
                End If
            Next
            PictureBox1.Invalidate()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DataIn", ex.Message)
        End Try
    End Sub

    Private Function ChgColor(ByVal dblChg As Double) As Color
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
            For Each oColumn As clsColumn In oGridList.Columns
                oColumn.BackColorMatrix = m_HeaderBgColor
                oColumn.ForeColorMatrix = m_FontHeaderColor
            Next
            oGridList.ColumnVisible(7) = m_DisplayVolume
            oGridList.ColumnVisible(8) = m_DisplayVolume
            For i As Integer = 0 To Math.Min(oRows.Count, oGridList.Rows) - 1
                ShowRow(i, False)
            Next
            PictureBox1.Invalidate()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PaintAll", ex.Message)
        End Try
    End Sub

    ''' <summary>Writes row i into grid row i + 1 (blank without a sector); bFlash flashes its index when Flash is on.</summary>
    Private Sub ShowRow(ByVal i As Integer, ByVal bFlash As Boolean)
        Dim o As clsSectorRow = oRows(i)
        Dim r As Integer = i + 1
        Dim dblChg As Double = If(o.Index = 0, 0, o.Index - o.Prev)
        Dim arrText() As String = {o.Name, o.Index.ToString("#,##0.00"), dblChg.ToString("+#,##0.00;-#,##0.00;0.00"),
            If(o.Prev = 0, 0, dblChg * 100 / o.Prev).ToString("+0.00;-0.00;0.00"), o.Prev.ToString("#,##0.00"), o.PE.ToString("0.00"),
            o.PBV.ToString("0.00"), o.Volume.ToString("#,##0"), o.Value.ToString("#,##0")}
        Dim clrChg As Color = ChgColor(dblChg)
        Dim arrColor() As Color = {clrChg, clrChg, clrChg, clrChg, m_NoChgColor, m_NoChgColor, m_NoChgColor, m_VolumeColor, m_ValueColor}
        For c As Integer = 1 To arrText.Length
            oGridList.TextMatrix(r, c) = If(o.Index = 0 AndAlso o.Prev = 0 AndAlso c > 1, "", arrText(c - 1))
            oGridList.ForeColorMatrix(r, c) = arrColor(c - 1)
            oGridList.BackColorMatrix(r, c) = m_BgColor
            oGridList.TextAlignMatrix(r, c) = If(c = 1, StockGridList.TextAlign.Left, StockGridList.TextAlign.Right)
        Next
        If bFlash AndAlso Flash Then oGridList.FlashActive(r, 2)
    End Sub

    ''' <summary>The sector shown on a grid row, Nothing on the header, a blank row or below the last.</summary>
    Private Function RowAt(ByVal intRow As Integer) As clsSectorRow
        Return If(intRow >= 1 AndAlso intRow <= oRows.Count AndAlso oRows(intRow - 1).Name <> "", oRows(intRow - 1), Nothing)
    End Function

    ''' <summary>
    ''' Puts the sector named in ComboBox on the selected row (the first when none is), tells the host
    ''' and reloads. A name that is no sector of dictSectors is ignored.
    ''' </summary>
    Private Sub ChangeSector()
        Dim strName As String = dictSectors.Keys.FirstOrDefault(Function(k) String.Equals(k, ComboBox1.Text.Trim, StringComparison.OrdinalIgnoreCase))
        If m_DisplayAllSectors OrElse strName Is Nothing OrElse oRows.Count = 0 Then Exit Sub
        Dim intRow As Integer = If(oGridList.RowSel >= 1 AndAlso oGridList.RowSel <= oRows.Count, oGridList.RowSel - 1, 0)
        SymbolList(intRow) = strName
        RaiseEvent ItemChange(0, strName, CByte(intRow))
        LoadControl()
    End Sub

    ''' <summary>Enter picks the typed sector: it comes as a key press also while the box shows its suggestions, which keep the key down from it.</summary>
    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles ComboBox1.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then ChangeSector()
    End Sub

    Private Sub ComboBox1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox1.SelectionChangeCommitted
        ComboBox1.Text = CStr(ComboBox1.SelectedItem)
        ChangeSector()
    End Sub

    ''' <summary>Space (the host's hot key): the sector box takes the typing.</summary>
    Public Sub OnSpaceBar()
        ComboBox1.Focus()
    End Sub

    ''' <summary>Esc (the host sends it also when the window is deactivated): text typed in the sector box is dropped for the sector of the row it would change.</summary>
    Public Sub OnEsc()
        If oRows.Count > 0 Then ComboBox1.Text = oRows(If(oGridList.RowSel >= 1 AndAlso oGridList.RowSel <= oRows.Count, oGridList.RowSel - 1, 0)).Name
    End Sub

    Private Sub ComboBox1_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox1.Enter
        RaiseEvent Activated()
    End Sub

    ''' <summary>A right click offers the row's sector to the host's Open With menu.</summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseDown
        RaiseEvent Activated()
        Try
            bDragged = False
            oGridList.OnMouseDown(e.X, e.Y)
            Dim o As clsSectorRow = RowAt(oGridList.RowSel)
            If o IsNot Nothing AndAlso e.Button = MouseButtons.Right Then RaiseEvent OpenWith(o.Name)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDown", ex.Message)
        End Try
    End Sub

    ''' <summary>Dragging a row with the left button hands its sector to the host once a press.</summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseMove
        If bDragged OrElse e.Button <> MouseButtons.Left Then Exit Sub
        bDragged = True
        Dim o As clsSectorRow = RowAt(oGridList.RowSel)
        If o IsNot Nothing Then RaiseEvent Drag(o.Name, ChgColor(o.Index - o.Prev))
    End Sub

    Private Sub PictureBox1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.DoubleClick
        Dim o As clsSectorRow = RowAt(oGridList.RowSel)
        If o IsNot Nothing Then RaiseEvent DoubleClickColumn(o.Name, CStr(oGridList.RowSel), CStr(oGridList.ColSel))
    End Sub

    Private Sub oGridList_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList.MouseOver
        If Row = 0 AndAlso Col >= 1 AndAlso Col <= arrColumn.Length Then RaiseEvent MouseOverColumn(arrColumn(CInt(Col) - 1))
    End Sub

    Private Sub PictureBox1_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.MouseLeave
        RaiseEvent MouseLeaveColumn(False)
    End Sub

    ''' <summary>The columns share the width the box has now (it is small while the window is built).</summary>
    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.Resize
        If Not bLoaded Then Exit Sub
        For c As Integer = 1 To arrColumn.Length
            oGridList.ColumnWidth(c) = (Math.Max(PictureBox1.Width, 450) - oGridList.VScorllBar.Width) \ arrColumn.Length
        Next
        PictureBox1.Invalidate()
    End Sub

    Private Sub wcSectorIndex_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseWheel
        oGridList.OnMouseWheel(sender, e)
    End Sub

End Class
