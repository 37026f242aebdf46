' Underlines or un-underlines a fixed set of twenty columns in the current row of the form's price
' grid, according to the form's TradingSet flag. The grid and the flag come from the form instance
' passed in, and the row index comes from this class's Row member.
Imports System.Web
Partial Public Class clsSymbol

#Region " Procedure "

    ''' <summary>
    ''' Both branches write the same twenty cells, so each call overwrites this row's earlier
    ''' underline state whatever it was. A column added to only one branch would keep its last value
    ''' when the flag changes.
    ''' </summary>
    Private Sub SetUnderlineTextMatrix(ByVal wcPriceAdvance As wcPriceSETAdvance)
        Try
            With wcPriceAdvance

                ' The columns fall in four runs: 19–21, then 107–113, then 25–27, then 114–120.
                If .TradingSet Then
                    ' Row is converted with CInt on every write. A value outside the Integer range
                    ' raises an overflow, which the Catch below rewraps.
                    .oGridList.TextUnderlineMatrix(CInt(Row), 19) = True
                    .oGridList.TextUnderlineMatrix(CInt(Row), 20) = True
                    .oGridList.TextUnderlineMatrix(CInt(Row), 21) = True
                    .oGridList.TextUnderlineMatrix(CInt(Row), 107) = True
                    .oGridList.TextUnderlineMatrix(CInt(Row), 108) = True
                    .oGridList.TextUnderlineMatrix(CInt(Row), 109) = True
                    .oGridList.TextUnderlineMatrix(CInt(Row), 110) = True
                    .oGridList.TextUnderlineMatrix(CInt(Row), 111) = True
                    .oGridList.TextUnderlineMatrix(CInt(Row), 112) = True
                    .oGridList.TextUnderlineMatrix(CInt(Row), 113) = True
                    .oGridList.TextUnderlineMatrix(CInt(Row), 25) = True
                    .oGridList.TextUnderlineMatrix(CInt(Row), 26) = True
                    .oGridList.TextUnderlineMatrix(CInt(Row), 27) = True
                    .oGridList.TextUnderlineMatrix(CInt(Row), 114) = True
                    .oGridList.TextUnderlineMatrix(CInt(Row), 115) = True
                    .oGridList.TextUnderlineMatrix(CInt(Row), 116) = True
                    .oGridList.TextUnderlineMatrix(CInt(Row), 117) = True
                    .oGridList.TextUnderlineMatrix(CInt(Row), 118) = True
                    .oGridList.TextUnderlineMatrix(CInt(Row), 119) = True
                    .oGridList.TextUnderlineMatrix(CInt(Row), 120) = True
                Else
                    .oGridList.TextUnderlineMatrix(CInt(Row), 19) = False
                    .oGridList.TextUnderlineMatrix(CInt(Row), 20) = False
                    .oGridList.TextUnderlineMatrix(CInt(Row), 21) = False
                    .oGridList.TextUnderlineMatrix(CInt(Row), 107) = False
                    .oGridList.TextUnderlineMatrix(CInt(Row), 108) = False
                    .oGridList.TextUnderlineMatrix(CInt(Row), 109) = False
                    .oGridList.TextUnderlineMatrix(CInt(Row), 110) = False
                    .oGridList.TextUnderlineMatrix(CInt(Row), 111) = False
                    .oGridList.TextUnderlineMatrix(CInt(Row), 112) = False
                    .oGridList.TextUnderlineMatrix(CInt(Row), 113) = False
                    .oGridList.TextUnderlineMatrix(CInt(Row), 25) = False
                    .oGridList.TextUnderlineMatrix(CInt(Row), 26) = False
                    .oGridList.TextUnderlineMatrix(CInt(Row), 27) = False
                    .oGridList.TextUnderlineMatrix(CInt(Row), 114) = False
                    .oGridList.TextUnderlineMatrix(CInt(Row), 115) = False
                    .oGridList.TextUnderlineMatrix(CInt(Row), 116) = False
                    .oGridList.TextUnderlineMatrix(CInt(Row), 117) = False
                    .oGridList.TextUnderlineMatrix(CInt(Row), 118) = False
                    .oGridList.TextUnderlineMatrix(CInt(Row), 119) = False
                    .oGridList.TextUnderlineMatrix(CInt(Row), 120) = False
                End If

            End With
        Catch ex As Exception
            ' The new exception's message is the method name followed by the original message.
            ' Callers can see where the failure happened, but they receive a plain Exception
            ' instead of the original exception type.
            Throw New Exception("Sub SetUnderlineTextMatrix " & ex.Message)
        End Try
    End Sub

#End Region

End Class
