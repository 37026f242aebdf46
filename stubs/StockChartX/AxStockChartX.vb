' Stand-in for the StockChartX ActiveX chart (AxSTOCKCHARTXLib.AxStockChartX), which can't be had:
' a plain control that keeps the series, values, panels and drawn objects as its callers set them,
' answers their reads (RecordCount, GetValue, SeriesCount, panels, visible records, object
' positions ...) and draws simply: each visible series in its panel as its type is named (a price
' series' Close with its Open, High and Low as candles in UpColor and DownColor, as vertical
' open-high-low-close bars or as a close line; histograms, dots, crosses, buy and sell marks,
' labels; any other type as a line), the line studies, the texts and the vertical record line.
' Records are numbered from 1 and made by AppendValue, one per date; a value never set reads as
' -987654321. That value and 035's no-value marker (-9E+08) are not drawn. The string-keyed
' Set*Prop settings and the look properties are kept, the COLOR of a series is used. It raises
' OnClick, OnRButtonDown (and OnBoxRButtonDown for a right click inside a panel), OnKeyDown and
' OnKeyUp from the mouse and keys, and OnError for a series that isn't there.
Imports System.ComponentModel
Imports STOCKCHARTXLib

Namespace AxSTOCKCHARTXLib
    Public Class _DStockChartXEvents_SelectSeriesEvent
        Public name As String
        Public Sub New(name As String)
            Me.name = name
        End Sub
    End Class

    Public Class _DStockChartXEvents_SeriesOveredEvent
        Public name As String
        Public Sub New(name As String)
            Me.name = name
        End Sub
    End Class

    Public Class _DStockChartXEvents_OnBoxRButtonDownEvent
        Public panel As Integer
        Public Sub New(panel As Integer)
            Me.panel = panel
        End Sub
    End Class

    Public Class _DStockChartXEvents_OnErrorEvent
        Public description As String
        Public Sub New(description As String)
            Me.description = description
        End Sub
    End Class

    Public Class _DStockChartXEvents_OnKeyDownEvent
        Public nChar, nFlags, nRepCnt As Integer
        Public Sub New(nChar As Integer, nFlags As Integer, nRepCnt As Integer)
            Me.nChar = nChar
            Me.nFlags = nFlags
            Me.nRepCnt = nRepCnt
        End Sub
    End Class

    Public Class _DStockChartXEvents_OnKeyUpEvent
        Inherits _DStockChartXEvents_OnKeyDownEvent
        Public Sub New(nChar As Integer, nFlags As Integer, nRepCnt As Integer)
            MyBase.New(nChar, nFlags, nRepCnt)
        End Sub
    End Class

    ''' <summary>The chart itself. The callers also use the COM accessor names of four indexed
    ''' properties (set_PanelY1 ...); VB can't declare those beside the properties in one class, so
    ''' they are in AxStockChartX, and everything else is here.</summary>
    Public Class StockChartXBase
        Inherits Control
        Implements ISupportInitialize

        Private Const NullValue As Double = -987654321
        ' The no-value marker of the callers' technical library (035 Technical.NULL_VALUE), which
        ' they append for a record without a value (an indicator's first records, a disabled one).
        Private Const TechnicalNullValue As Double = -900000000
        ' The dates are yyyyMMddHHmmss numbers (the callers' GetDateValue); anything less is a record number.
        Private Const MinDate As Double = 10000000000000.0
        ' GetObjectProp's type that asks for a series' length (RefreshIndicator).
        Private Const SeriesLength As Integer = 9999
        Private Const ScaleWidth As Integer = 60

        Public Event SelectSeries(sender As Object, e As _DStockChartXEvents_SelectSeriesEvent)
        Public Event SeriesOvered(sender As Object, e As _DStockChartXEvents_SeriesOveredEvent)
        Public Event OnBoxRButtonDown(sender As Object, e As _DStockChartXEvents_OnBoxRButtonDownEvent)
        Public Event OnError(sender As Object, e As _DStockChartXEvents_OnErrorEvent)
        Public Shadows Event OnKeyDown(sender As Object, e As _DStockChartXEvents_OnKeyDownEvent)
        Public Shadows Event OnKeyUp(sender As Object, e As _DStockChartXEvents_OnKeyUpEvent)
        Public Shadows Event OnClick(sender As Object, e As EventArgs)
        Public Event OnRButtonDown(sender As Object, e As EventArgs)
        Public Event ResizePanelComplete(sender As Object, e As EventArgs)

        Private Class Series
            Public Name As String
            Public Type As SeriesType
            Public Panel As Integer
            Public Values As New List(Of Double)
            ' The records the series' values reach (its length, GetObjectProp SeriesLength).
            Public Length As Integer
            Public Visible As Boolean = True
            Public Weight As Integer = 1
            Public Style As Integer
            Public TickVisible As Boolean
            Public DecimalPlaces As Integer = 2
            Public UseLineColor As Boolean
            Public Props As New Dictionary(Of String, Object())(StringComparer.OrdinalIgnoreCase)
        End Class

        Private Class ChartPanel
            Public Y1, Y2 As Integer
            Public MaxTick As Integer = 10
            Public Props As New Dictionary(Of String, Object())(StringComparer.OrdinalIgnoreCase)
        End Class

        Private Class DrawnObject
            Public Type As Integer
            Public Name As String
            Public Panel As Integer
            Public Text As String
            Public StartRecord, EndRecord As Integer
            Public StartValue, EndValue As Double
            Public Color, Style, MethodStyle As Integer
            Public Weight As Integer = 1
            Public Selectable As Boolean = True
            Public Props As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        End Class

        Private ReadOnly m_Series As New List(Of Series)
        Private ReadOnly m_Dates As New List(Of Double)
        Private ReadOnly m_DateIndex As New Dictionary(Of Double, Integer)
        Private ReadOnly m_Panels As New List(Of ChartPanel) From {New ChartPanel}
        Private ReadOnly m_Objects As New List(Of DrawnObject)
        Private ReadOnly m_ControlProps As New Dictionary(Of String, Object())(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly m_Symbols As New List(Of String)
        Private m_First, m_Last, m_VerticalRecord, m_MouseRecord As Integer

        Public Sub New()
            DoubleBuffered = True
            AddHandler KeyDown, Sub(sender, e) RaiseEvent OnKeyDown(Me, New _DStockChartXEvents_OnKeyDownEvent(e.KeyValue, 0, 1))
            AddHandler KeyUp, Sub(sender, e) RaiseEvent OnKeyUp(Me, New _DStockChartXEvents_OnKeyUpEvent(e.KeyValue, 0, 1))
        End Sub

#Region "Look (kept as set)"
        Public Property OcxState As AxHost.State
        Public Property UpColor As Color = Color.Green
        Public Property DownColor As Color = Color.Red
        Public Property NoChgColor As Color = Color.Black
        Public Property CandleUpOutlineColor As Color = Color.Black
        Public Property CandleDownOutlineColor As Color = Color.Black
        Public Property UseCandleOutlineColor As Boolean
        Public Property UseLineSeriesUpDownColors As Boolean
        Public Property UseVolumeUpDownColors As Boolean
        Public Property UseLastTickUpDownColor As Boolean
        Public Property BackGradientTop As Color = Color.White
        Public Property BackGradientBottom As Color = Color.White
        Public Property ValueViewGradientTop As Color = Color.White
        Public Property ValueViewGradientBottom As Color = Color.White
        Public Property ChartBackColor As Color = Color.White
        Public Property ChartForeColor As Color = Color.Black
        Public Property Gridcolor As Color = Color.LightGray
        Public Property HorizontalSeparators As Boolean = True
        Public Property HorizontalSeparatorColor As Color = Color.Black
        Public Property XGrid As Boolean
        Public Property YGrid As Boolean
        Public Property ThreeDStyle As Boolean
        Public Property BarWidth As Double
        Public Property DisplayTitles As Boolean = True
        Public Property DisplayInfoText As Boolean = True
        Public Property DisplayVerticalLine As Boolean
        Public Property CrossHairs As Boolean
        Public Property RealTimeXLabels As Boolean
        Public Property DecValueFontSize As Integer
        Public Property IgnoreSeriesLengthErrors As Boolean
        Public Property DarvasBoxes As Boolean
        Public Property DarvasBoxNormalColor As Color
        Public Property DarvasBoxIncompleteColor As Color
        Public Property DarvasBoxStopColor As Color
        Public Property RightDrawingSpacePixels As Integer
        Public Property ScalePrecision As Integer = 2
        Public Property MaxDisplayRecords As Integer
        ''' <summary>While True the chart is not redrawn.</summary>
        Public Property ChartLoading As Boolean

        Public Sub SetControlProp(key As String, Optional boolValue As Boolean = False, Optional doubleValue As Double = 0, Optional longValue As Long = 0, Optional stringValue As String = "")
            m_ControlProps(key) = New Object() {boolValue, doubleValue, longValue, stringValue}
        End Sub
#End Region

#Region "Series and values"
        Public Property Symbol As String = ""

        Public Sub AddSymbol(name As String)
            m_Symbols.Add(name)
        End Sub

        Public Sub ResetSymbol()
            m_Symbols.Clear()
        End Sub

        Private m_Period As String = ""

        Public Sub SetPeriod(name As String)
            m_Period = name
        End Sub

        ''' <summary>The series of that name, or a loose one whose settings go nowhere.</summary>
        Private Function Find(name As String) As Series
            Return If(m_Series.FirstOrDefault(Function(s) String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase)), New Series)
        End Function

        Private Function Exists(name As String) As Boolean
            If m_Series.Any(Function(s) String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase)) Then Return True
            RaiseEvent OnError(Me, New _DStockChartXEvents_OnErrorEvent("Series not found: " & name))
            Return False
        End Function

        Public Sub AddSeries(name As String, type As SeriesType, panel As Integer)
            Dim s As Series = m_Series.FirstOrDefault(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
            If s Is Nothing Then
                s = New Series With {.Name = name}
                s.Values.AddRange(Enumerable.Repeat(NullValue, m_Dates.Count))
                m_Series.Add(s)
            End If
            s.Type = type
            s.Panel = panel
        End Sub

        Public Sub RemoveSeries(name As String)
            m_Series.RemoveAll(Function(s) String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase))
            Invalidate()
        End Sub

        ''' <summary>Removes the series, their records and the panels (a reload adds each again, the price panel too).</summary>
        Public Sub RemoveAllSeries()
            m_Series.Clear()
            m_Dates.Clear()
            m_DateIndex.Clear()
            m_Panels.Clear()
            m_First = 0
            m_Last = 0
            m_VerticalRecord = 0
            Invalidate()
        End Sub

        ReadOnly Property SeriesCount As Integer
            Get
                Return m_Series.Count
            End Get
        End Property

        ReadOnly Property SeriesName(index As Integer) As String
            Get
                Return m_Series(index).Name
            End Get
        End Property

        ReadOnly Property RecordCount As Integer
            Get
                Return m_Dates.Count
            End Get
        End Property

        ''' <summary>
        ''' Sets the value of the record of that date; a new date makes a new last record. Given a
        ''' record number in place of a date (an indicator's refresh, which reads where its series
        ''' ends by GetObjectProp SeriesLength), the value goes after the series' last: on the record
        ''' that the next new date makes, where the series reaches the last record.
        ''' </summary>
        Public Sub AppendValue(name As String, julianDate As Double, value As Double)
            If Not Exists(name) Then Return
            Dim index As Integer
            If julianDate < MinDate Then
                Dim serie As Series = Find(name)
                If serie.Length < serie.Values.Count Then serie.Values(serie.Length) = value Else serie.Values.Add(value)
                serie.Length += 1
                If Not ChartLoading Then Invalidate()
                Return
            End If
            If Not m_DateIndex.TryGetValue(julianDate, index) Then
                index = m_Dates.Count
                m_Dates.Add(julianDate)
                m_DateIndex(julianDate) = index
                For Each s As Series In m_Series
                    If s.Values.Count <= index Then s.Values.Add(NullValue)
                Next
                If m_Last = index Then
                    m_Last = index + 1
                    If m_First = 0 Then m_First = 1
                    If MaxDisplayRecords > 0 AndAlso m_Last - m_First >= MaxDisplayRecords Then m_First = m_Last - MaxDisplayRecords + 1
                End If
            End If
            Find(name).Values(index) = value
            Find(name).Length = Math.Max(Find(name).Length, index + 1)
            If Not ChartLoading Then Invalidate()
        End Sub

        Public Sub EditValueByRecord(name As String, record As Integer, value As Double)
            If Not Exists(name) OrElse record < 1 OrElse record > m_Dates.Count Then Return
            Find(name).Values(record - 1) = value
            Find(name).Length = Math.Max(Find(name).Length, record)
            If Not ChartLoading Then Invalidate()
        End Sub

        Public Function GetValue(name As String, record As Integer) As Double
            Dim s As Series = Find(name)
            If record < 1 OrElse record > s.Values.Count Then Return NullValue
            Return s.Values(record - 1)
        End Function

        ''' <summary>Values are placed by date, so the append bracket changes nothing here.</summary>
        Public Sub SetAppendPosition()
        End Sub

        Public Sub ResetAppendPosition()
        End Sub

        Public Property SeriesVisible(name As String) As Boolean
            Get
                Return Find(name).Visible
            End Get
            Set(value As Boolean)
                Find(name).Visible = value
                Invalidate()
            End Set
        End Property

        Public Property SeriesWeight(name As String) As Integer
            Get
                Return Find(name).Weight
            End Get
            Set(value As Integer)
                Find(name).Weight = value
            End Set
        End Property

        Public Property SeriesStyle(name As String) As Integer
            Get
                Return Find(name).Style
            End Get
            Set(value As Integer)
                Find(name).Style = value
            End Set
        End Property

        Public Property SeriesTickVisible(name As String) As Boolean
            Get
                Return Find(name).TickVisible
            End Get
            Set(value As Boolean)
                Find(name).TickVisible = value
            End Set
        End Property

        Public Property SeriesDecimalPlaces(name As String) As Integer
            Get
                Return Find(name).DecimalPlaces
            End Get
            Set(value As Integer)
                Find(name).DecimalPlaces = value
            End Set
        End Property

        Public Sub SetSeriesUseLineColor(name As String, useLineColor As Boolean)
            Find(name).UseLineColor = useLineColor
        End Sub

        Public Sub SetSerieProp(key As String, name As String, Optional boolValue As Boolean = False, Optional doubleValue As Double = 0, Optional longValue As Long = 0, Optional stringValue As String = "")
            Find(name).Props(key) = New Object() {boolValue, doubleValue, longValue, stringValue}
        End Sub
#End Region

#Region "Panels and scale"
        ''' <summary>
        ''' The first panel is the price panel; a new one goes under it (index 1) and the others move
        ''' down with their series and objects, as the callers place it in their own list
        ''' (CreateIndicatorToOCX).
        ''' </summary>
        Public Function AddChartPanel() As Integer
            m_Panels.Insert(Math.Min(1, m_Panels.Count), New ChartPanel)
            For Each s As Series In m_Series.Where(Function(x) x.Panel >= 1)
                s.Panel += 1
            Next
            For Each o As DrawnObject In m_Objects.Where(Function(x) x.Panel >= 1)
                o.Panel += 1
            Next
            Return Math.Min(1, m_Panels.Count - 1)
        End Function

        ReadOnly Property PanelCount As Integer
            Get
                Return m_Panels.Count
            End Get
        End Property

        Private Function PanelAt(index As Integer) As ChartPanel
            Return If(index >= 0 AndAlso index < m_Panels.Count, m_Panels(index), New ChartPanel)
        End Function

        Public Property PanelY1(index As Integer) As Integer
            Get
                Return PanelAt(index).Y1
            End Get
            Set(value As Integer)
                PanelAt(index).Y1 = value
                Invalidate()
            End Set
        End Property

        Public Property PanelY2(index As Integer) As Integer
            Get
                Return PanelAt(index).Y2
            End Get
            Set(value As Integer)
                PanelAt(index).Y2 = value
                Invalidate()
            End Set
        End Property

        Public Property YScaleMaxTick(index As Integer) As Integer
            Get
                Return PanelAt(index).MaxTick
            End Get
            Set(value As Integer)
                PanelAt(index).MaxTick = value
            End Set
        End Property

        Public Sub SetPanelProp(key As String, panel As Integer, boolValue As Boolean, doubleValue As Double, longValue As Long, stringValue As String)
            PanelAt(panel).Props(key) = New Object() {boolValue, doubleValue, longValue, stringValue}
        End Sub

        Public Function GetPanelBySeriesName(name As String) As Integer
            Dim s As Series = m_Series.FirstOrDefault(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
            Return If(s Is Nothing, -1, s.Panel)
        End Function

        ''' <summary>The lowest and highest value of the panel's series over the visible records.</summary>
        Private Function PanelRange(panel As Integer) As Double()
            Dim values = From s In m_Series Where s.Panel = panel AndAlso s.Visible
                         From r In Enumerable.Range(FirstVisibleRecord, Math.Max(0, LastVisibleRecord - FirstVisibleRecord + 1))
                         Let v = s.Values(r - 1) Where Not IsNull(v) Select v
            If Not values.Any() Then Return New Double() {0, 0}
            Return New Double() {values.Min(), values.Max()}
        End Function

        Private Shared Function IsNull(v As Double) As Boolean
            Return v = NullValue OrElse v = TechnicalNullValue
        End Function

        Public Function GetMinY(panel As Integer) As Double
            Return PanelRange(panel)(0)
        End Function

        Public Function GetMaxY(panel As Integer) As Double
            Return PanelRange(panel)(1)
        End Function

        Public Function GetTickY(panel As Integer) As Double
            Dim range As Double() = PanelRange(panel)
            Return (range(1) - range(0)) / Math.Max(1, YScaleMaxTick(panel))
        End Function

        ''' <summary>The x where the value scale starts, at the right of the plot.</summary>
        Public Function GetXScalePosition() As Integer
            Return Math.Max(0, Width - ScaleWidth)
        End Function

        Private Function PanelBounds(panel As Integer) As Rectangle
            Dim right As Integer = Math.Max(1, GetXScalePosition() - RightDrawingSpacePixels)
            Dim p As ChartPanel = PanelAt(panel)
            If p.Y2 > p.Y1 AndAlso p.Y1 >= 0 Then Return New Rectangle(0, p.Y1, right, p.Y2 - p.Y1)
            ' Without set bounds the first panel takes three shares of the height, each other one.
            Dim share As Double = Height / (m_Panels.Count + 2)
            Dim top As Integer = If(panel = 0, 0, CInt(share * (panel + 2)))
            Return New Rectangle(0, top, right, CInt(share * If(panel = 0, 3, 1)))
        End Function

        Private Shared Function ValueY(bounds As Rectangle, range As Double(), value As Double) As Single
            Dim span As Double = If(range(1) > range(0), range(1) - range(0), 1)
            Return CSng(bounds.Bottom - 4 - (value - range(0)) / span * (bounds.Height - 8))
        End Function

        Public Function GetYPixel(value As Double) As Integer
            Return CInt(ValueY(PanelBounds(0), PanelRange(0), value))
        End Function

        Private Function RecordX(record As Integer) As Single
            Dim count As Integer = Math.Max(1, LastVisibleRecord - FirstVisibleRecord + 1)
            Return CSng((record - FirstVisibleRecord + 0.5) * PanelBounds(0).Width / count)
        End Function
#End Region

#Region "Visible records"
        Public Property FirstVisibleRecord As Integer
            Get
                Return Math.Min(Math.Max(m_First, 1), Math.Max(RecordCount, 1))
            End Get
            Set(value As Integer)
                m_First = Math.Max(1, Math.Min(value, RecordCount))
                Invalidate()
            End Set
        End Property

        Public Property LastVisibleRecord As Integer
            Get
                Return Math.Min(m_Last, RecordCount)
            End Get
            Set(value As Integer)
                m_Last = Math.Max(1, Math.Min(value, RecordCount))
                Invalidate()
            End Set
        End Property

        Public Sub ScrollLeft(records As Integer)
            ScrollRight(-records)
        End Sub

        Public Sub ScrollRight(records As Integer)
            records = Math.Max(1 - m_First, Math.Min(records, RecordCount - m_Last))
            m_First += records
            m_Last += records
            Invalidate()
        End Sub

        Public Sub ResetZoom()
            m_First = If(RecordCount > 0, 1, 0)
            m_Last = RecordCount
            Invalidate()
        End Sub

        ''' <summary>The record under the mouse's last click, else the last visible one.</summary>
        Public Function GetCurrentRecord() As Integer
            Return If(m_MouseRecord >= FirstVisibleRecord AndAlso m_MouseRecord <= LastVisibleRecord, m_MouseRecord, LastVisibleRecord)
        End Function

        Public Sub SetVerticalRecord(record As Integer)
            m_VerticalRecord = record
            Invalidate()
        End Sub

        Public Shadows Sub Update()
            Invalidate()
            MyBase.Update()
        End Sub
#End Region

#Region "Drawn objects"
        Private Function FindObject(name As String) As DrawnObject
            Return If(m_Objects.FirstOrDefault(Function(o) String.Equals(o.Name, name, StringComparison.OrdinalIgnoreCase)), New DrawnObject)
        End Function

        Public Sub AddLineStudy(type As Integer, panel As Integer, name As String, startRecord As Integer, startValue As Double, endRecord As Integer, endValue As Double, color As UInteger, style As Integer, weight As Integer)
            m_Objects.RemoveAll(Function(o) String.Equals(o.Name, name, StringComparison.OrdinalIgnoreCase))
            m_Objects.Add(New DrawnObject With {.Type = type, .Panel = panel, .Name = name, .StartRecord = startRecord, .StartValue = startValue,
                          .EndRecord = endRecord, .EndValue = endValue, .Color = CInt(color), .Style = style, .Weight = weight})
            Invalidate()
        End Sub

        Public Sub AddStaticText(panel As Integer, text As String, key As String, color As UInteger, selectable As Boolean, x As Integer, y As Integer)
            m_Objects.RemoveAll(Function(o) String.Equals(o.Name, key, StringComparison.OrdinalIgnoreCase))
            m_Objects.Add(New DrawnObject With {.Type = ObjectType.STT_ANOTATION, .Panel = panel, .Name = key, .Text = text, .Color = CInt(color),
                          .Selectable = selectable, .StartRecord = x, .EndRecord = y})
            Invalidate()
        End Sub

        Public Sub SetObjectPosition(type As Integer, name As String, startRecord As Integer, startValue As Double, endRecord As Integer, endValue As Double)
            Dim o As DrawnObject = FindObject(name)
            o.StartRecord = startRecord
            o.StartValue = startValue
            o.EndRecord = endRecord
            o.EndValue = endValue
            Invalidate()
        End Sub

        Public Sub SetObjectProp(key As String, type As Integer, name As String, boolValue As Boolean, doubleValue As Double, longValue As Long, stringValue As String)
            FindObject(name).Props(key) = New Object() {boolValue, doubleValue, longValue, stringValue}
        End Sub

        ''' <summary>A value kept for the object under that key by SetObjectProp (its number), else 0; of a series, its length.</summary>
        Public Function GetObjectProp(type As Integer, name As String, Optional key As String = "") As Double
            If type = SeriesLength Then Return Find(name).Length
            Dim value As Object = Nothing
            If Not FindObject(name).Props.TryGetValue(key, value) Then Return 0
            Return CDbl(CType(value, Object())(1))
        End Function

        Public Function GetObjectStartRecord(type As Integer, name As String) As Integer
            Return FindObject(name).StartRecord
        End Function

        Public Function GetObjectEndRecord(type As Integer, name As String) As Integer
            Return FindObject(name).EndRecord
        End Function

        Public Function GetObjectStartValue(type As Integer, name As String) As Double
            Return FindObject(name).StartValue
        End Function

        Public Function GetObjectEndValue(type As Integer, name As String) As Double
            Return FindObject(name).EndValue
        End Function

        Public Property ObjectColor(type As Integer, name As String) As Integer
            Get
                Return FindObject(name).Color
            End Get
            Set(value As Integer)
                FindObject(name).Color = value
                Invalidate()
            End Set
        End Property

        Public Property ObjectMethodStyle(type As Integer, name As String) As Integer
            Get
                Return FindObject(name).MethodStyle
            End Get
            Set(value As Integer)
                FindObject(name).MethodStyle = value
            End Set
        End Property

        ''' <summary>For a series (scoSERIE) the name is the series' name.</summary>
        Public Property ObjectSelectable(type As Integer, name As String) As Boolean
            Get
                Return FindObject(name).Selectable
            End Get
            Set(value As Boolean)
                FindObject(name).Selectable = value
            End Set
        End Property

        Public Sub ClearDrawings()
            m_Objects.Clear()
            Invalidate()
        End Sub
#End Region

#Region "Drawing and input"
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.Clear(ChartBackColor)
            If ChartLoading OrElse RecordCount = 0 OrElse m_Panels.Count = 0 Then Return
            Using fore As New Pen(ChartForeColor), separator As New Pen(HorizontalSeparatorColor), text As New SolidBrush(ChartForeColor)
                Dim bounds(m_Panels.Count - 1) As Rectangle, ranges(m_Panels.Count - 1)() As Double
                For p As Integer = 0 To m_Panels.Count - 1
                    bounds(p) = PanelBounds(p)
                    ranges(p) = PanelRange(p)
                Next
                Dim toY As Func(Of Integer, Double, Single) = Function(p, v) ValueY(bounds(If(p >= 0 AndAlso p < bounds.Length, p, 0)), ranges(If(p >= 0 AndAlso p < bounds.Length, p, 0)), v)
                For p As Integer = 0 To m_Panels.Count - 1
                    If HorizontalSeparators Then g.DrawLine(separator, 0, bounds(p).Bottom, Width, bounds(p).Bottom)
                    Dim range As Double() = ranges(p)
                    g.DrawString(range(1).ToString("N" & ScalePrecision), Font, text, bounds(p).Right + 2, bounds(p).Top)
                    g.DrawString(range(0).ToString("N" & ScalePrecision), Font, text, bounds(p).Right + 2, bounds(p).Bottom - Font.Height)
                Next
                For Each s As Series In m_Series
                    If Not s.Visible Then Continue For
                    ' A price series' Open, High and Low are drawn with its Close (a close line draws the Close alone).
                    If PriceTypes.Contains(s.Type) AndAlso {"Open", "High", "Low"}.Any(Function(n) s.Name.EndsWith(n, StringComparison.OrdinalIgnoreCase)) Then Continue For
                    If PriceTypes.Contains(s.Type) AndAlso s.Type <> SeriesType.SERIES_TYPE_CLOSE_LINE AndAlso s.Name.EndsWith("Close", StringComparison.OrdinalIgnoreCase) Then
                        DrawPrices(g, s, toY)
                        Continue For
                    End If
                    Dim p As Integer = If(s.Panel >= 0 AndAlso s.Panel < bounds.Length, s.Panel, 0)
                    DrawSeries(g, s, bounds(p), ranges(p), toY)
                Next
                For Each o As DrawnObject In m_Objects
                    Using pen As New Pen(ColorTranslator.FromOle(o.Color), Math.Max(1, o.Weight)), brush As New SolidBrush(ColorTranslator.FromOle(o.Color))
                        If o.Text IsNot Nothing Then
                            g.DrawString(o.Text, Font, brush, PanelBounds(o.Panel).Left + o.StartRecord, PanelBounds(o.Panel).Top + o.EndRecord)
                        Else
                            g.DrawLine(pen, RecordX(o.StartRecord), toY(o.Panel, o.StartValue), RecordX(o.EndRecord), toY(o.Panel, o.EndValue))
                        End If
                    End Using
                Next
                If DisplayVerticalLine AndAlso m_VerticalRecord >= FirstVisibleRecord AndAlso m_VerticalRecord <= LastVisibleRecord Then
                    g.DrawLine(fore, RecordX(m_VerticalRecord), 0, RecordX(m_VerticalRecord), Height)
                End If
            End Using
        End Sub

        ''' <summary>The series types of four series a symbol (Open, High, Low, Close), drawn from the Close.</summary>
        Private Shared ReadOnly PriceTypes As SeriesType() = {SeriesType.SERIES_TYPE_BW_CANDLEGRAPH, SeriesType.SERIES_TYPE_CANDLEGRAPH_WITH_WICK,
            SeriesType.SERIES_TYPE_BREAK_STRONG_TREND, SeriesType.scsCandle, SeriesType.scsCandleDown, SeriesType.SERIES_TYPE_VERTICAL_LINE,
            SeriesType.SERIES_TYPE_TIC_GRAPH, SeriesType.scsBar, SeriesType.SERIES_TYPE_CLOSE_LINE}

        Private Function SeriesColor(s As Series) As Color
            Dim color As Object() = Nothing
            Return If(s.Props.TryGetValue("COLOR", color), ColorTranslator.FromOle(CInt(color(2))), ChartForeColor)
        End Function

        Private Shared Function ValueAt(s As Series, record As Integer) As Double
            Return If(s Is Nothing OrElse record > s.Values.Count, NullValue, s.Values(record - 1))
        End Function

        ''' <summary>The Open, High or Low series that goes with a price series' Close: its symbol's ("PTT.High"), else the last
        ''' one of its type and panel before it (an overlaid symbol's "@005.high"); Nothing if there is none.</summary>
        Private Function PricePart(close As Series, part As String) As Series
            Dim strName As String = close.Name.Substring(0, close.Name.Length - "Close".Length) & part
            Return If(m_Series.FirstOrDefault(Function(s) String.Equals(s.Name, strName, StringComparison.OrdinalIgnoreCase)),
                      m_Series.Take(m_Series.IndexOf(close)).LastOrDefault(Function(s) s.Type = close.Type AndAlso s.Panel = close.Panel AndAlso
                                                                                     s.Name.EndsWith(part, StringComparison.OrdinalIgnoreCase)))
        End Function

        ''' <summary>
        ''' A price series (its Close with the Open, High and Low) a record at a time, as its type is named: a candle type as a
        ''' wick and a body in UpColor or DownColor; a vertical-line bar (and a tic graph, and a bar series) as a line from the
        ''' high to the low in the High's colour, a tick to the left at the open in the Open's and one to the right at the close
        ''' in the Close's (the callers give a tic graph's High and Low the background colour, so its two ticks show alone).
        ''' </summary>
        Private Sub DrawPrices(g As Graphics, close As Series, toY As Func(Of Integer, Double, Single))
            Dim open As Series = PricePart(close, "Open"), high As Series = PricePart(close, "High"), low As Series = PricePart(close, "Low")
            Dim sngWidth As Single = Math.Max(1, RecordX(FirstVisibleRecord + 1) - RecordX(FirstVisibleRecord)) * 0.6F
            Dim bBar As Boolean = close.Type = SeriesType.SERIES_TYPE_VERTICAL_LINE OrElse close.Type = SeriesType.SERIES_TYPE_TIC_GRAPH OrElse close.Type = SeriesType.scsBar
            Dim sngWeight As Single = Math.Max(1, close.Weight)
            Using penHigh As New Pen(SeriesColor(If(high, close)), sngWeight), penOpen As New Pen(SeriesColor(If(open, close)), sngWeight), penClose As New Pen(SeriesColor(close), sngWeight)
                For r As Integer = FirstVisibleRecord To LastVisibleRecord
                    Dim c As Double = close.Values(r - 1), o As Double = ValueAt(open, r), h As Double = ValueAt(high, r), l As Double = ValueAt(low, r)
                    If IsNull(c) Then Continue For
                    If IsNull(o) Then o = c
                    Dim x As Single = RecordX(r)
                    If bBar Then
                        If Not IsNull(h) AndAlso Not IsNull(l) Then g.DrawLine(penHigh, x, toY(close.Panel, h), x, toY(close.Panel, l))
                        g.DrawLine(penOpen, x - sngWidth / 2, toY(close.Panel, o), x, toY(close.Panel, o))
                        g.DrawLine(penClose, x, toY(close.Panel, c), x + sngWidth / 2, toY(close.Panel, c))
                        Continue For
                    End If
                    Using brush As New SolidBrush(If(c >= o, UpColor, DownColor)), pen As New Pen(If(c >= o, UpColor, DownColor))
                        If Not IsNull(h) AndAlso Not IsNull(l) Then g.DrawLine(pen, x, toY(close.Panel, h), x, toY(close.Panel, l))
                        Dim sngTop As Single = toY(close.Panel, Math.Max(o, c)), sngBottom As Single = toY(close.Panel, Math.Min(o, c))
                        g.FillRectangle(brush, x - sngWidth / 2, sngTop, sngWidth, Math.Max(1, sngBottom - sngTop))
                    End Using
                Next
            End Using
        End Sub

        ''' <summary>
        ''' A series of one value a record, as its type is named: a histogram (and volume) as columns from 0, or from the panel's
        ''' foot where no value is below 0, outlined for the outline types; a dot or a cross at each value; a buy mark (a triangle
        ''' under the value, pointing up) or a sell mark (over it, pointing down); a label as the series' title at the value; any
        ''' other type as a line through the values.
        ''' </summary>
        Private Sub DrawSeries(g As Graphics, s As Series, bounds As Rectangle, range As Double(), toY As Func(Of Integer, Double, Single))
            Dim points As New List(Of PointF)
            For r As Integer = FirstVisibleRecord To LastVisibleRecord
                If Not IsNull(s.Values(r - 1)) Then points.Add(New PointF(RecordX(r), toY(s.Panel, s.Values(r - 1))))
            Next
            Dim sngWidth As Single = Math.Max(1, RecordX(FirstVisibleRecord + 1) - RecordX(FirstVisibleRecord)) * 0.6F
            Const Mark As Single = 4
            Using pen As New Pen(SeriesColor(s), Math.Max(1, s.Weight)), brush As New SolidBrush(SeriesColor(s))
                Select Case s.Type
                    Case SeriesType.scsHistogram, SeriesType.scsHistogramDown, SeriesType.scsVolume, SeriesType.scsHistogramOutline, SeriesType.scsHistogramOutlineDown
                        Dim sngBase As Single = If(range(0) >= 0, bounds.Bottom, toY(s.Panel, Math.Min(0, range(1))))
                        For Each pt As PointF In points
                            Dim rect As New RectangleF(pt.X - sngWidth / 2, Math.Min(pt.Y, sngBase), sngWidth, Math.Max(1, Math.Abs(sngBase - pt.Y)))
                            If s.Type = SeriesType.scsHistogramOutline OrElse s.Type = SeriesType.scsHistogramOutlineDown Then
                                g.DrawRectangle(pen, rect.X, rect.Y, rect.Width, rect.Height)
                            Else
                                g.FillRectangle(brush, rect)
                            End If
                        Next
                    Case SeriesType.scsDot
                        For Each pt As PointF In points
                            g.FillEllipse(brush, pt.X - Mark / 2, pt.Y - Mark / 2, Mark, Mark)
                        Next
                    Case SeriesType.scsCross
                        For Each pt As PointF In points
                            g.DrawLine(pen, pt.X - Mark, pt.Y - Mark, pt.X + Mark, pt.Y + Mark)
                            g.DrawLine(pen, pt.X - Mark, pt.Y + Mark, pt.X + Mark, pt.Y - Mark)
                        Next
                    Case SeriesType.scsBuy, SeriesType.scsBrokerBuy
                        For Each pt As PointF In points
                            g.FillPolygon(brush, {New PointF(pt.X, pt.Y + 2), New PointF(pt.X - Mark * 1.5F, pt.Y + 2 + Mark * 2), New PointF(pt.X + Mark * 1.5F, pt.Y + 2 + Mark * 2)})
                        Next
                    Case SeriesType.scsSell, SeriesType.scsBrokerSell
                        For Each pt As PointF In points
                            g.FillPolygon(brush, {New PointF(pt.X, pt.Y - 2), New PointF(pt.X - Mark * 1.5F, pt.Y - 2 - Mark * 2), New PointF(pt.X + Mark * 1.5F, pt.Y - 2 - Mark * 2)})
                        Next
                    Case SeriesType.scsLabel
                        Dim title As Object() = Nothing
                        Dim strText As String = If(s.Props.TryGetValue("TITLE", title) AndAlso CStr(title(3)) <> "", CStr(title(3)), s.Name)
                        For Each pt As PointF In points
                            g.DrawString(strText, Font, brush, pt.X - g.MeasureString(strText, Font).Width / 2, pt.Y - Font.Height - 2)
                        Next
                    Case Else
                        If points.Count > 1 Then g.DrawLines(pen, points.ToArray())
                End Select
            End Using
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            Dim count As Integer = LastVisibleRecord - FirstVisibleRecord + 1
            If count > 0 Then m_MouseRecord = FirstVisibleRecord + CInt(Math.Floor(e.X * count / Math.Max(1, PanelBounds(0).Width)))
            If e.Button = MouseButtons.Right Then
                RaiseEvent OnRButtonDown(Me, EventArgs.Empty)
                ' A right click inside a panel's box is the chart's own menu.
                Dim panel As Integer = Enumerable.Range(0, m_Panels.Count).Where(Function(p) PanelBounds(p).Contains(e.Location)).DefaultIfEmpty(-1).First()
                If panel >= 0 Then RaiseEvent OnBoxRButtonDown(Me, New _DStockChartXEvents_OnBoxRButtonDownEvent(panel))
            Else
                RaiseEvent OnClick(Me, EventArgs.Empty)
            End If
        End Sub

        ''' <summary>The chart keeps its right click (WM_CONTEXTMENU does not go on to the parent's menu).</summary>
        Protected Overrides Sub WndProc(ByRef m As Message)
            If m.Msg = &H7B Then Return
            MyBase.WndProc(m)
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            Invalidate()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
#End Region
    End Class

    ''' <summary>The chart under its ActiveX name, with the accessor names the callers also use.</summary>
    Public Class AxStockChartX
        Inherits StockChartXBase

        Public Sub set_PanelY1(index As Integer, value As Integer)
            PanelY1(index) = value
        End Sub

        Public Sub set_PanelY2(index As Integer, value As Integer)
            PanelY2(index) = value
        End Sub

        Public Sub set_SeriesDecimalPlaces(name As String, value As Integer)
            SeriesDecimalPlaces(name) = value
        End Sub

        Public Function get_YScaleMaxTick(index As Integer) As Integer
            Return YScaleMaxTick(index)
        End Function

        Public Sub set_ObjectColor(type As Integer, name As String, value As Integer)
            ObjectColor(type, name) = value
        End Sub

        ''' <summary>The least step of a panel's value scale (0: automatic).</summary>
        Public Sub SetYScaleMinTick(panel As Integer, value As Double)
            SetPanelProp("MIN_TICK", panel, value <> 0, value, 0, "")
        End Sub

        ''' <summary>Back to the automatic value scale of a panel: its fixed limits and units are dropped.</summary>
        Public Sub ResetYScale(panel As Integer)
            For Each key As String In {"MAX_FIXED", "MIN_FIXED", "MINOR_UNIT", "MAJOR_UNIT", "MIN_TICK"}
                SetPanelProp(key, panel, False, 0, 0, "")
            Next
            Invalidate()
        End Sub
    End Class
End Namespace
