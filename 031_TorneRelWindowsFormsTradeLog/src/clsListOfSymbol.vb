''' <summary>
''' Keeps the symbols already loaded for a wcTradeLog form and tracks which one is active.
''' FindOldSymbol scans the list in order and makes the first symbol whose NameSymbol matches
''' exactly the active one, returning True. When nothing matches it returns False and leaves the
''' previous active symbol in place. CheckChgTime passes the form's start and end pickers, formatted
''' as HH:mm:ss, to DiffDateTime along with the form's TradeLogType. On a negative result it resets
''' both pickers to the active symbol's dates, or to the form's SET or TFEX defaults when no symbol
''' is active, and returns False. Calling FindOldSymbol first therefore decides which range gets
''' restored, and both functions rethrow any error prefixed with the function name.
''' </summary>
Public Class clsListOfSymbol


    Private wcTrade As wcTradeLog
    Private _ListOfSymbol As List(Of clsSymbol)
    Public Property ListOfSymbol() As List(Of clsSymbol)
        Get
            Return _ListOfSymbol
        End Get
        Set(ByVal value As List(Of clsSymbol))
            _ListOfSymbol = value
        End Set
    End Property

    Private _ActiveSymbol As clsSymbol
    Public Property ActiveSymbol() As clsSymbol
        Get
            Return _ActiveSymbol
        End Get
        Set(ByVal value As clsSymbol)
            _ActiveSymbol = value
        End Set
    End Property

    Sub New(ByVal _wcTrade As wcTradeLog)
        ListOfSymbol = New List(Of clsSymbol)
        wcTrade = _wcTrade
    End Sub

    Public Function FindOldSymbol(ByVal Symbol As String) As Boolean
        Try

            For Each itemSymbol As clsSymbol In ListOfSymbol
                If itemSymbol.NameSymbol = Symbol Then
                    ActiveSymbol = itemSymbol
                    Return True
                End If
            Next
        Catch ex As Exception
            Throw New Exception("Function FindOldSymbol  : " & ex.Message)
        End Try
        Return False
    End Function


    Public Function CheckChgTime() As Boolean
        Try
            With Me.wcTrade
                If DiffDateTime(Format(.dtpStart.Value, "HH:mm:ss"), Format(.dtpEnd.Value, "HH:mm:ss"), wcTrade.TradeLogType) < 0 Then
                    If Not _ActiveSymbol Is Nothing Then
                        .dtpStart.Text = _ActiveSymbol.StartDate
                        .dtpEnd.Text = _ActiveSymbol.EndDate
                    Else
                        If wcTrade.TradeLogType = enumTradeLogType.TradeLogSET Then
                            .dtpStart.Text = .START_TIME_SET
                            .dtpEnd.Text = .END_TIME_SET
                        Else
                            .dtpStart.Text = .START_TIME_TFEX
                            .dtpEnd.Text = .END_TIME_TFEX
                        End If
                    End If
                    Return False
                End If
            End With
        Catch ex As Exception
            Throw New Exception("Function CheckChgTime  : " & ex.Message)
        End Try

        Return True
    End Function


End Class
