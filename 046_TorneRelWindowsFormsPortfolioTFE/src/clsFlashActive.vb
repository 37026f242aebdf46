''' <summary>
''' Timer Elapsed handlers that blink column Col of the grid for two row lists: main rows, whose
''' resting colour is BgColor, and offset rows, whose resting colour is HighLightColor. A row
''' flashes only when its cell still shows the resting colour, grid columns 1 and 6 hold text, and
''' CheckDataIn finds that row in the active page's mains or offsets. On the next tick the cell no
''' longer shows the resting colour, so it is repainted and the timer is stopped through late-bound
''' sender.Stop, while the loop carries on through the remaining rows. Errors also stop the timer
''' and are rethrown, and FlashBgActive always clears FlagDataIn when it finishes.
''' </summary>
Public Class clsFlashActive
    Public Row As Integer
    Dim Col As Integer
    Private wcPortTFEX As wcPortfolioTFEX
    Private oGrid As clsGridList.clsGridList
    Private _arrRow As ArrayList
    Private _arrRowOffSet As ArrayList

    Public Sub New(ByRef wcPrice As wcPortfolioTFEX, ByVal COl_ As Integer, ByVal gridmain As clsGridList.clsGridList, ByVal arrRow_ As ArrayList, ByVal arrRowOffSet_ As ArrayList)
        wcPortTFEX = wcPrice
        Col = COl_
        oGrid = gridmain
        _arrRow = arrRow_
        _arrRowOffSet = arrRowOffSet_
    End Sub

    Sub FlashBgActive(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs)

        Try
            For Index As Integer = 0 To _arrRow.Count - 1
                Row = _arrRow(Index)
                If oGrid.BackColorMatrix(Row, Col) = wcPortTFEX.BgColor Then
                    If oGrid.TextMatrix(Row, 1) <> "" AndAlso oGrid.TextMatrix(Row, 6) <> "" Then
                        If CheckDataIn(Row, False) = True Then
                            oGrid.BackColorMatrix(Row, Col) = wcPortTFEX.FlashColor
                            oGrid.DrawCell(Row, Col, Nothing)
                        Else
                            If oGrid.BackColorMatrix(Row, Col) = wcPortTFEX.HighLightColor Then
                                oGrid.BackColorMatrix(Row, Col) = wcPortTFEX.HighLightColor
                            Else
                                oGrid.BackColorMatrix(Row, Col) = wcPortTFEX.BgColor
                            End If
                            oGrid.DrawCell(Row, Col, Nothing)
                        End If
                    End If
                Else
                    If oGrid.BackColorMatrix(Row, Col) = wcPortTFEX.HighLightColor Then
                        oGrid.BackColorMatrix(Row, Col) = wcPortTFEX.HighLightColor
                    Else
                        oGrid.BackColorMatrix(Row, Col) = wcPortTFEX.BgColor
                    End If
                    oGrid.DrawCell(Row, Col, Nothing)
                    sender.stop()
                End If
            Next

            For Index As Integer = 0 To _arrRowOffSet.Count - 1
                Row = _arrRowOffSet(Index)
                If oGrid.BackColorMatrix(Row, Col) = wcPortTFEX.HighLightColor Then
                    If oGrid.TextMatrix(Row, 1) <> "" AndAlso oGrid.TextMatrix(Row, 6) <> "" Then
                        If CheckDataIn(Row, True) = True Then
                            oGrid.BackColorMatrix(Row, Col) = wcPortTFEX.FlashColor
                            oGrid.DrawCell(Row, Col, Nothing)
                        Else
                            If oGrid.BackColorMatrix(Row, Col) = wcPortTFEX.BgColor Then
                                oGrid.BackColorMatrix(Row, Col) = wcPortTFEX.BgColor
                            Else
                                oGrid.BackColorMatrix(Row, Col) = wcPortTFEX.HighLightColor
                            End If
                            oGrid.DrawCell(Row, Col, Nothing)
                        End If
                    End If
                Else
                    If oGrid.BackColorMatrix(Row, Col) = wcPortTFEX.BgColor Then
                        oGrid.BackColorMatrix(Row, Col) = wcPortTFEX.BgColor
                    Else
                        oGrid.BackColorMatrix(Row, Col) = wcPortTFEX.HighLightColor
                    End If
                    oGrid.DrawCell(Row, Col, Nothing)
                    sender.stop()
                End If
            Next
        Catch ex As Exception
            sender.stop()
            Throw New Exception("Sub FlashBgActive(" & ex.Message)
        Finally
            wcPortTFEX.FlagDataIn = False
        End Try
    End Sub


    Private Function CheckDataIn(ByVal targetRow As Integer, ByVal statusOffSet As Boolean) As Boolean
        Try
            If statusOffSet = False Then
                For Each item In wcPortTFEX.oPages.ActivePage.ListOfMains.Mains
                    If item.Row = targetRow Then
                        Return True
                    End If
                Next
            Else
                For Each item In wcPortTFEX.oPages.ActivePage.ListOfOffSets.OffSet
                    If item.Row = targetRow Then
                        Return True
                    End If
                Next
            End If

        Catch ex As Exception
            Throw New Exception("Sub CheckDataIn(" & ex.Message)
        End Try
        Return False
    End Function

    Sub FlashHiLightActive(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs)
        Try
            For Index As Integer = 0 To _arrRowOffSet.Count - 1
                Row = _arrRowOffSet(Index)
                If oGrid.BackColorMatrix(Row, Col) = wcPortTFEX.HighLightColor Then
                    If oGrid.TextMatrix(Row, 1) <> "" AndAlso oGrid.TextMatrix(Row, 6) <> "" Then
                        If CheckDataIn(Row, True) = True Then
                            oGrid.BackColorMatrix(Row, Col) = wcPortTFEX.FlashColor
                            oGrid.DrawCell(Row, Col, Nothing)
                        Else
                            oGrid.BackColorMatrix(Row, Col) = wcPortTFEX.HighLightColor
                            oGrid.DrawCell(Row, Col, Nothing)
                        End If
                    End If
                Else
                    oGrid.BackColorMatrix(Row, Col) = wcPortTFEX.HighLightColor
                    oGrid.DrawCell(Row, Col, Nothing)
                    sender.stop()
                End If
            Next
        Catch ex As Exception
            sender.stop()
            Throw
        End Try

    End Sub
End Class
