Imports System.Collections.ObjectModel
Imports System.ComponentModel

' Stand-in for the System.Windows.Forms.DataVisualization.Charting chart control of the .NET
' Framework, whose Mono build throws NotImplementedException (Chart.BeginInit), so that 002
' ucComparativeRelativeStrength (which keeps a hidden Chart1 beside its own drawn infographic)
' and 025 ucFundamantalRanking (which builds DataPoints) can be created. It keeps the chart areas
' and series that the callers set, with only the members they use, and draws no chart.

Public Enum ChartColorPalette
    None
End Enum

Public Enum SeriesChartType
    Bar
End Enum

Public Class Chart
    Inherits Control
    Implements ISupportInitialize

    Public ReadOnly Property ChartAreas As New Collection(Of ChartArea)
    Public ReadOnly Property Series As New Collection(Of Series)
    Public Property Palette As ChartColorPalette

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub
End Class

Public MustInherit Class ChartNamedElement
    Public Property Name As String = ""
End Class

Public Class ChartArea
    Inherits ChartNamedElement

    Public ReadOnly Property AxisX As New Axis
    Public ReadOnly Property AxisX2 As New Axis
    Public ReadOnly Property AxisY As New Axis
    Public ReadOnly Property AxisY2 As New Axis
    Public Property BackColor As Color
    Public Property IsSameFontSizeForAllAxes As Boolean
End Class

Public Class Axis
    Public Property Interval As Double
    Public ReadOnly Property ScrollBar As New AxisScrollBar
    Public Property TitleFont As Font
    Public Property InterlacedColor As Color
    Public Property IsLabelAutoFit As Boolean = True
    Public ReadOnly Property MajorTickMark As New TickMark
    Public ReadOnly Property MinorGrid As New Grid
    Public ReadOnly Property LabelStyle As New LabelStyle
End Class

Public Class AxisScrollBar
    Public Property BackColor As Color
End Class

Public Class Grid
    Public Property LineColor As Color
End Class

Public Class TickMark
    Inherits Grid
End Class

Public Class LabelStyle
    Public Property ForeColor As Color
End Class

Public Class Series
    Inherits ChartNamedElement

    Public Property ChartArea As String = ""
    Public Property ChartType As SeriesChartType
    Public Property Font As Font
    Public Property IsValueShownAsLabel As Boolean
    Public Property IsVisibleInLegend As Boolean = True
    Public Property LabelForeColor As Color
End Class

Public Class DataPoint
    Public Property XValue As Double
    Public Property YValues As Double()
    Public Property AxisLabel As String = ""
    Public Property Label As String = ""
    Public Property Color As Color

    Public Sub New(ByVal dblX As Double, ByVal dblY As Double)
        XValue = dblX
        YValues = {dblY}
    End Sub
End Class
