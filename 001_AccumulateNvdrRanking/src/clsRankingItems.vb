''' <summary>
''' Items of the period, ranking-mode and mode-type combos; each shows its name.
''' </summary>
Public Class clsRankingPeriod
    Public Property PeriodName As String = ""
    Public Property PeriodValue As String = ""
    Public Overrides Function ToString() As String
        ' A ComboBox with no DisplayMember draws an item's ToString, so PeriodName is what is
        ' listed and PeriodValue travels unseen.
        Return PeriodName
    End Function
End Class

Public Class clsRankingMode
    ''' <summary>
    ''' Until set, RankingMode is 0, which no enumRankingMode member has.
    ''' </summary>
    Public Property RankingMode As enumRankingMode
    Public Property RankingModeName As String = ""
    Public Overrides Function ToString() As String
        Return RankingModeName
    End Function
End Class

Public Class clsModeType
    Public Property ModeType As enumModeType
    Public Property ModeTypeName As String = ""
    Public Overrides Function ToString() As String
        Return ModeTypeName
    End Function
End Class
