Imports TorneRel.Libraries.TechnicalAnalysis

''' <summary>A panel of the chart: its place in the chart component, its scale and its drawings.</summary>
Public Class Panel
    Public Enum UserScaleType
        Linear
        Log
        PChange
        PChangeByTic
    End Enum

    Public Index As Integer
    Public Title As String = ""
    Public DisplayPanelTitle As Boolean = True
    Public PanelY1 As Double
    Public PanelY2 As Double
    Public ScaleType As UserScaleType = UserScaleType.Linear
    Public AutoScale As Boolean = True
    Public PanelMax As Double
    Public PanelMin As Double
    Public Inc As Double
    Public MajorUnit As Double
    Public SupportFixIndicators As Boolean = True
    Public Tools As New List(Of Tool)
    ' Tools removed by the user, taken off the chart component at the next redraw.
    Public RemoveTools As New List(Of Tool)
    Public AnotationsText As New List(Of AnotationText)

    Public Function GetAnotationText(ByVal key As String) As AnotationText
        Return AnotationsText.Find(Function(a) a.Key = key)
    End Function
End Class

''' <summary>A series drawn on the chart: a price field of a symbol or a field of an indicator.</summary>
Public Class Serie
    Public Property Name As String = ""
    Public Property DisplayName As String = ""
    Public Property FieldName As String = ""
    Public Property Data As Field
    Public Property Panel As Panel
    Public Property Visible As Boolean = True
    Public Property HiddenOnPointLine As Boolean
    Public Property IsBuySell As Boolean

    Public Overrides Function ToString() As String
        Return DisplayName
    End Function
End Class

''' <summary>How the prices are drawn, with the parameters of the styles that rebuild the bars.</summary>
Public Class PriceStyle
    Public Enum PriceStyles
        Candle
        Line
        Bar
        OpenClose
        HEIKINASHI
        BreakStrongTrend
        PointFigure
        Renko
        Kagi
        ThreeLineBreak
        CandleVolume
        EquiVolume
        EquiVolumeShadow
    End Enum

    Public Style As PriceStyles
    ' Point and figure, Renko, Kagi: box size and reversal; three-line break: the lines.
    Public Params() As Double = {1, 3}
    Public AutoParameter As Boolean = True
    Public UseCandleOutline As Boolean
    Public AllowCandleOutline As Boolean = True
    Public DependOnVolume As Boolean
    Public ChartPriceStyle As Integer
    Public PriceStyleName As String = ""
    Public Weight As Integer = 1
    Public UpColor As Color = Color.Green
    Public DownColor As Color = Color.Red
    Public NoChgColor As Color = Color.Black
    Public UpOutlineColor As Color = Color.Green
    Public DownOutlineColor As Color = Color.Red
    Public UpBgOutlineColor As Color = Color.Green
    Public DownBgOutlineColor As Color = Color.Red

    Public Sub New()
    End Sub

    Public Sub New(ByVal style As PriceStyles)
        Me.Style = style
        PriceStyleName = style.ToString
        If style = PriceStyles.ThreeLineBreak Then Params = New Double() {3, 0}
    End Sub
End Class

''' <summary>How much history a period loads and shows, and its price style (035's settings and the chart's own).</summary>
Public Class PeriodConfig
    Inherits TorneRel.Libraries.TechnicalAnalysis.PeriodConfig
    Public Property LimitLoadHistorical As Integer
    Public Property LimitLoadCompressHistorical As Integer
    Public Property MaxLoadHistorical As Integer
    Public Property PeriodPriceStyle As PriceStyle.PriceStyles
    Public Property PriceStyleInitialed As Boolean
End Class

''' <summary>What the host allows on the chart: features, limits, fixed styles and the period settings.</summary>
Public Class ChartPermission
    Public EnabledFormula As Boolean
    Public EnabledSignalPrice As Boolean
    Public EnabledAlertSimulate As Boolean
    Public EnabledBestCaseSimulate As Boolean
    Public AllowAddIndicatorCompareMode As Boolean
    Public LimitCompareSymbol As Integer = 5
    ' Symbol type -> Chart.ChartViewStyleType forced for that type.
    Public SymbolTypeFixStyle As New Dictionary(Of Integer, Integer)
    Public PeriodConfigs As New Dictionary(Of Chart.Period, PeriodConfig)

    ''' <summary>Indicators go on a chart of one symbol, or on a comparison when the host allows it.</summary>
    Public Function CheckAllowAddIndicator(ByVal symbols As List(Of String)) As Boolean
        If symbols Is Nothing OrElse symbols.Count <= 1 Then Return True
        Return AllowAddIndicatorCompareMode
    End Function
End Class

Public Enum FileTypes
    TextFile
    ExcelFile
    PictureFile
End Enum

Public Enum TextAlignments
    Left
    Right
End Enum

''' <summary>The status strip under the chart: a message, the record position and the scale type.</summary>
Public Class Status
    Public Enum MessageTypes
        Normal
        Warning
        [Error]
    End Enum

    Public Event Changed()
    Public Event TitleChanged()

    Private _Message As String = ""
    Public MessageType As MessageTypes = MessageTypes.Normal
    Public ProgressCount As Integer
    Public Recordcount As Integer
    Public CurrentRecord As Integer
    Public ForeColor As Color = Color.Black
    Public BgColor As Color = Color.White
    Public GridColor As Color = Color.Gray
    Public XScaleColor As Color = Color.Black
    Public ChartPermission As ChartPermission
    Public doClick As Boolean
    Public RecTDisplayRight As Rectangle
    Public RectScaleType As Rectangle
    Private mousePoint As Point

    Public Property Message() As String
        Get
            Return _Message
        End Get
        Set(ByVal value As String)
            _Message = value
            RaiseEvent Changed()
        End Set
    End Property

    Public Sub OnMouseMove(ByVal e As MouseEventArgs)
        mousePoint = e.Location
    End Sub

    ''' <summary>Message on the left, then the scale type and the record position on the right.</summary>
    Public Sub OnPaint(ByVal g As Graphics, ByVal chart As StockChart, ByVal refreshing As Boolean)
        Dim bounds As Rectangle = Rectangle.Round(g.VisibleClipBounds)
        Dim font As Font = SystemFonts.DefaultFont
        Using back As New SolidBrush(BgColor), fore As New SolidBrush(If(MessageType = MessageTypes.Normal, ForeColor, Color.Red))
            g.FillRectangle(back, bounds)
            g.DrawString(If(refreshing, "Refreshing... ", "") & _Message, font, fore, 2, 2)
            Dim scaleText As String = ""
            If chart IsNot Nothing AndAlso chart.ActiveChart IsNot Nothing AndAlso chart.ActiveChart.Panels.Count > 0 Then scaleText = chart.ActiveChart.Panels(0).ScaleType.ToString
            Dim recText As String = If(Recordcount > 0, CurrentRecord & "/" & Recordcount, "")
            Dim w As Integer = CInt(g.MeasureString(recText, font).Width) + 4
            RecTDisplayRight = New Rectangle(bounds.Right - w, 0, w, bounds.Height)
            Dim ws As Integer = CInt(g.MeasureString(scaleText, font).Width) + 4
            RectScaleType = New Rectangle(RecTDisplayRight.Left - ws, 0, ws, bounds.Height)
            Using xs As New SolidBrush(XScaleColor)
                g.DrawString(scaleText, font, xs, RectScaleType.Left, 2)
                g.DrawString(recText, font, xs, RecTDisplayRight.Left, 2)
            End Using
        End Using
    End Sub
End Class
