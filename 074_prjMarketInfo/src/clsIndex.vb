''' <summary>One index block of the market summary.</summary>
Public Class clsIndex
    Public Name As String = ""
    Public Index, Chg, PChg, High, Low, Volume, Value As Double
    Public Trades, Advances, Declines, NoChg As Long
    Public Time As String = ""
    ''' <summary>The grid row of the block's name; the block takes 13 rows from it.</summary>
    Public Row As Integer

    ''' <summary>The previous close, from which a new level's change is worked out.</summary>
    Public ReadOnly Property Prev As Double
        Get
            Return Index - Chg
        End Get
    End Property

    ''' <summary>Sets a new level, its change against the previous close and the day's high and low it passes (0 before the first).</summary>
    Public Sub SetLevel(ByVal dblIndex As Double)
        Dim dblPrev As Double = Prev
        Index = dblIndex
        Chg = dblIndex - dblPrev
        PChg = If(dblPrev = 0, 0, Chg * 100 / dblPrev)
        If High = 0 OrElse dblIndex > High Then High = dblIndex
        If Low = 0 OrElse dblIndex < Low Then Low = dblIndex
    End Sub
End Class
