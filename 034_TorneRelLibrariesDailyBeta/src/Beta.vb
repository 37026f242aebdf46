''' <summary>
''' Derives regression statistics between two price series. InitialBeta turns each list of prices
''' into percentage returns and builds the cross-product and squared-return lists. Every GetValue
''' method then sums the most recent intPeriod entries of those lists. InitialBeta must run first:
''' the five lists are the only state the calculations read, and each call clears and rebuilds them.
''' Comp1 supplies the X returns and Comp2 the Y returns, so beta and alpha are the slope and
''' intercept of Y on X. GetValue_R feeds both the correlation and its square, and each method
''' swallows its own exceptions and returns whatever text it held at that point.
''' </summary>
Public Class Beta
    Private listRetX As New List(Of String)
    Private listRetY As New List(Of String)

    Private listXY As New List(Of String)
    Private listX2 As New List(Of String)
    Private listY2 As New List(Of String)


    Public Sub InitialBeta(ByVal Comp1 As List(Of String), ByVal Comp2 As List(Of String))
        Try
            ' Clearing first makes each call start fresh; if a later step throws, the lists keep
            ' only what was added before the failure.
            listRetX.Clear()
            listRetY.Clear()
            listXY.Clear()
            listX2.Clear()
            listY2.Clear()

            For X As Integer = 0 To Comp1.Count - 1
                If X = Comp1.Count - 1 Then Exit For
                ' Each return is the percentage change between neighbouring prices, e.g. 100 then
                ' 105 gives (105 - 100) / 100 * 100 = 5.00000, so n prices yield n - 1 returns. A
                ' zero price makes the Decimal conversion throw, which ends the whole setup.
                listRetX.Add(CDec((CDbl(Comp1(X + 1)) - CDbl(Comp1(X))) / CDbl(Comp1(X)) * 100).ToString("#,##0.00000"))

            Next

            For Y As Integer = 0 To Comp2.Count - 1
                If Y = Comp2.Count - 1 Then Exit For
                listRetY.Add(CDec((CDbl(Comp2(Y + 1)) - CDbl(Comp2(Y))) / CDbl(Comp2(Y)) * 100).ToString("#,##0.00000"))
            Next

            For XY As Integer = 0 To Comp2.Count - 1
                If XY = Comp2.Count - 1 Then Exit For
                ' Pairs the two return series aligned at their newest entries, so Comp1 must hold at
                ' least as many prices as Comp2. Otherwise the exception is swallowed and listX2 and
                ' listY2 stay empty.
                listXY.Add((CDbl(listRetX(XY + listRetX.Count - listRetY.Count)) * CDbl(listRetY(XY))).ToString("#,##0.00000"))

            Next

            For X2 As Integer = 0 To listRetX.Count
                If X2 = listRetX.Count Then Exit For
                ' Squared X returns supply Sigma X^2 for both beta and the correlation.
                listX2.Add(Math.Pow(CDbl(listRetX(X2)), 2).ToString("#,##0.00000"))

            Next

            For Y2 As Integer = 0 To listRetY.Count
                If Y2 = listRetY.Count Then Exit For
                ' Squared Y returns are read only by GetValue_R.
                listY2.Add(Math.Pow(CDbl(listRetY(Y2)), 2).ToString("#,##0.00000"))

            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The Decimal total is returned as an Object, so callers convert it back with CDec or by
    ''' assignment.
    ''' </summary>
    Private Function Sum(ByVal intPeriod As Integer, ByVal listSum As List(Of String)) As Object
        Dim decValue As Decimal = 0.0
        Dim intCount As Integer = 0

        Try
            ' Takes intPeriod entries from the end of the list, or all of them if there are
            ' fewer. For example, period 2 over 1, 2, 3, 4 sums 3 + 4 = 7. An empty list gives
            ' 0.
            For i As Integer = listSum.Count - 1 To 0 Step -1
                intCount += 1
                decValue += CDbl(listSum.Item(i))
                If intCount = intPeriod Then
                    Exit For
                End If
            Next
            ' The string round-trip rounds the total to five decimals.
            decValue = CDec(decValue.ToString("#,##0.00000"))
        Catch ex As Exception
        End Try
        Return decValue
    End Function
    Public Function GetValueBeta(ByVal intPeriod As Integer) As String
        ' Sigma(n * x.y - Sigma(X) Sigma(Y) / n(Sigma x^2) - (Sigma(X)^2)
        Dim strCoeff As String = "0.00"
        Dim decSigmaDenominator As Decimal
        Dim decSigmaXY As Decimal = 0.0
        Dim decSigmaX As Decimal = 0.0
        Dim decSigmaY As Decimal = 0.0
        Dim decSigmaNumerator As Decimal = 0.0
        Dim decSigmaX2 As Decimal = 0.0
        Try
            ' Sum reads every list from its newest end, and the newest product pairs the newest X
            ' and Y returns, so all four sums cover the same recent window.
            decSigmaXY = CDec(Sum(intPeriod, listXY)).ToString("#,##0.00000")
            decSigmaX = CDec(Sum(intPeriod, listRetX)).ToString("#,##0.00000")
            decSigmaY = CDec(Sum(intPeriod, listRetY)).ToString("#,##0.00000")
            decSigmaX2 = CDec(Sum(intPeriod, listX2)).ToString("#,##0.00000")

            ' With X returns 1, 2, 3 and Y returns 2, 4, 6 over period 3: the numerator is 3 * 28
            ' - 6 * 12 = 12 and the denominator is 3 * 14 - 36 = 6, giving beta 2.
            decSigmaNumerator = ((intPeriod * decSigmaXY) - (decSigmaX * decSigmaY))
            decSigmaDenominator = ((intPeriod * decSigmaX2) - (Math.Pow(decSigmaX, 2)))
            ' A zero denominator occurs when the X returns in the window are all equal. In that
            ' case the text keeps its "0.00" start.
            If decSigmaDenominator <> 0 Then
                strCoeff = decSigmaNumerator / decSigmaDenominator
            End If
            strCoeff = CDec(strCoeff).ToString("###0.00000")
        Catch ex As Exception
        End Try
        Return strCoeff
    End Function
    Public Function GetValueAlpha(ByVal intPeriod As Integer) As String
        ' Formula
        ' (Sigma(Y) - Beta * Sigma(X)) / n
        Dim decBeta As Decimal = "0.00"
        Dim decSigmaNumerator As Decimal
        Dim decSigmaX As Decimal = 0.0
        Dim decSigmaY As Decimal = 0.0
        Dim strAlpha As String = "0.00"

        Try
            decSigmaX = Sum(intPeriod, listRetX)
            decSigmaY = Sum(intPeriod, listRetY)
            ' The five-decimal beta text is converted back to Decimal here.
            decBeta = GetValueBeta(intPeriod)
            decSigmaNumerator = (decSigmaY - (decBeta * decSigmaX))
            ' Any nonzero period counts as True; a zero period skips the division and leaves
            ' "0.00". The earlier example gives (12 - 2 * 6) / 3 = 0.
            If intPeriod Then
                strAlpha = decSigmaNumerator / intPeriod
            End If

            strAlpha = CDec(strAlpha).ToString("###0.00000")
        Catch ex As Exception
        End Try
        Return strAlpha
    End Function

    Private Function GetValue_R(ByVal intPeriod As Integer) As String
        Dim decSigmaXY As Decimal = 0.0
        Dim decSigmaX As Decimal = 0.0
        Dim decSigmaY As Decimal = 0.0
        Dim decSigmaX2 As Decimal = 0.0
        Dim decSigmaY2 As Decimal = 0.0
        Dim decSigmaNumerator As Decimal
        Dim decSigmaDenominator As Decimal
        Dim decSigmaDenominator2 As Decimal
        Dim decSigmaDenominatorIn As Double
        Dim decSigmaDenominatorOut As Double
        Dim strCoeff As String = "0.00"

        Try
            decSigmaXY = CDec(Sum(intPeriod, listXY)).ToString("#,##0.00000")
            decSigmaX = CDec(Sum(intPeriod, listRetX)).ToString("#,##0.00000")
            decSigmaY = CDec(Sum(intPeriod, listRetY))
            decSigmaX2 = CDec(Sum(intPeriod, listX2)).ToString("#,##0.00000")
            decSigmaY2 = CDec(Sum(intPeriod, listY2)).ToString("#,##0.00000")

            decSigmaNumerator = ((intPeriod * decSigmaXY) - (decSigmaX * decSigmaY))
            decSigmaDenominatorIn = ((intPeriod * decSigmaX2) - Math.Pow(decSigmaX, 2))
            ' Continuing the example, Sigma Y^2 = 56 gives 3 * 56 - 144 = 24.
            decSigmaDenominatorOut = ((intPeriod * decSigmaY2) - Math.Pow(decSigmaY, 2))
            decSigmaDenominator = (decSigmaDenominatorIn * decSigmaDenominatorOut)
            ' A non-positive product gives a coefficient of 0 instead of taking a square root. The
            ' example gives sqrt(6 * 24) = 12.
            If decSigmaDenominator > 0 Then
                decSigmaDenominator2 = Math.Sqrt(decSigmaDenominator)
            Else
                decSigmaDenominator2 = "0.00"
            End If

            If decSigmaDenominator2 <> 0 Then
                ' In the example this is 12 / 12 = 1, a perfect positive correlation.
                strCoeff = decSigmaNumerator / decSigmaDenominator2
            Else
                strCoeff = 0
            End If
            strCoeff = CDec(strCoeff).ToString("###0.00000")
        Catch ex As Exception
        End Try
        Return strCoeff
    End Function
    Public Function GetValueCorrCoeff(ByVal intPeriod As Integer)
        Dim strCorrCoeff As String = "0.00"
        Try
            strCorrCoeff = (GetValue_R(intPeriod))
            strCorrCoeff = CDec(strCorrCoeff).ToString("###0.00000")
        Catch ex As Exception
        End Try
        Return strCorrCoeff
    End Function
    Public Function GetValueCoeffDeter(ByVal intPeriod As Integer)
        Dim strCoeffDeter As String = "0.00"
        Try
            ' This squares the already rounded r, so an r of -0.5 gives 0.25000.
            strCoeffDeter = Math.Pow(CDec(GetValue_R(intPeriod)), 2)
            strCoeffDeter = CDec(strCoeffDeter).ToString("###0.00000")
        Catch ex As Exception
        End Try
        Return strCoeffDeter
    End Function
End Class
