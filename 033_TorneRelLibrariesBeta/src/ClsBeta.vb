''' <summary>
''' Regresses the percentage returns of one price series on those of another over a trailing window,
''' and reports the slope, intercept, correlation and squared correlation. InputData must run first.
''' It parses the period and two semicolon-separated price lists and turns each list into
''' period-over-period returns. It also stores the products and squares that the five private Sum
''' functions total over the last Period entries. Calculate then combines those totals with the
''' least-squares formulas, stores the results in the Beta, Alpha, CorrCoeff and CoeffDeter
''' properties, and raises CalculateCompleted with them as four-decimal strings.
''' </summary>
Public Class ClsBeta

    ''' <summary>
    ''' Raised only from Calculate. Each argument is a four-decimal string, or all four are empty
    ''' when the window check fails. It is not raised if Calculate throws before reaching
    ''' RaiseEvent.
    ''' </summary>
    Public Event CalculateCompleted(ByVal Beta As String, ByVal Alpha As String, ByVal CorrCoeff As String, ByVal CoeffDeter As String)
    ''' <summary>
    ''' Raw price strings split on semicolons. Calculate uses only the length of arrInput1, and
    ''' InputData empties it on any failure.
    ''' </summary>
    Private arrInput1() As String
    Private arrInput2() As String

    ''' <summary>
    ''' Percentage returns, one fewer than the prices. X comes from InputString1 and Y from
    ''' InputString2, so Beta is the slope of Y on X.
    ''' </summary>
    Private arrRetX() As Double
    Private arrRetY() As Double

    ''' <summary>
    ''' Per-period x*y, x squared and y squared, aligned by index with arrRetX.
    ''' </summary>
    Private arrXY() As Double
    Private arrX2() As Double
    Private arrY2() As Double

    Private m_Beta As Double = 0
    Private m_Alpha As Double = 0
    Private m_CorrCoeff As Double = 0
    Private m_CoeffDeter As Double = 0
    ''' <summary>
    ''' CInt turns this into the window length, rounding halves to even, so 2.5 becomes 2.
    ''' </summary>
    Private m_Period As Double


    Public Property Period() As Double
        Get
            Return m_Period
        End Get
        Set(ByVal value As Double)
            m_Period = value
        End Set
    End Property

    Public Property CoeffDeter() As Double
        Get
            Return m_CoeffDeter
        End Get
        Set(ByVal value As Double)
            m_CoeffDeter = value
        End Set
    End Property
    Public Property CorrCoeff() As Double
        Get
            Return m_CorrCoeff
        End Get
        Set(ByVal value As Double)
            m_CorrCoeff = value
        End Set
    End Property
    Public Property Alpha() As Double
        Get
            Return m_Alpha
        End Get
        Set(ByVal value As Double)
            m_Alpha = value
        End Set
    End Property

    Public Property Beta() As Double
        Get
            Return m_Beta
        End Get
        Set(ByVal value As Double)
            m_Beta = value
        End Set
    End Property

    Private Function SumarrXY() As Double
        Dim Sum As Double = 0
        Dim intCount As Integer = 0
        Try
            intCount = arrXY.Length - 1
            ' The loop runs Period times, summing backward from the last element, so only the
            ' most recent returns are counted.
            For i As Integer = 0 To CInt(m_Period) - 1
                Sum = arrXY(intCount) + Sum
                intCount = intCount - 1
            Next

            ' Formatting and assigning back to Double rounds the total to five decimals. If the
            ' index drops below zero, the catch returns the partial sum without rounding.
            Sum = Sum.ToString("#,##0.00000")
        Catch ex As Exception

        End Try

        Return Sum
    End Function
    ''' <summary>
    ''' Same trailing-window total as SumarrXY, taken over the X returns. The Y, X-squared and
    ''' Y-squared versions follow.
    ''' </summary>
    Private Function SumarrRetX() As Double
        Dim Sum As Double = 0
        Dim intCount As Integer = 0
        Try
            intCount = arrRetX.Length - 1
            For i As Integer = 0 To CInt(m_Period) - 1
                Sum = arrRetX(intCount) + Sum
                intCount = intCount - 1
            Next

            Sum = Sum.ToString("#,##0.00000")
        Catch ex As Exception

        End Try

        Return Sum
    End Function
    Private Function SumarrRetY() As Double
        Dim Sum As Double = 0
        Dim intCount As Integer = 0
        Try
            intCount = arrRetY.Length - 1
            For i As Integer = 0 To CInt(m_Period) - 1
                Sum = arrRetY(intCount) + Sum
                intCount = intCount - 1
            Next

            Sum = Sum.ToString("#,##0.00000")
        Catch ex As Exception

        End Try

        Return Sum
    End Function
    Private Function SumarrX2() As Double
        Dim Sum As Double = 0
        Dim intCount As Integer = 0
        Try
            intCount = arrX2.Length - 1
            For i As Integer = 0 To CInt(m_Period) - 1
                Sum = arrX2(intCount) + Sum
                intCount = intCount - 1
            Next

            Sum = Sum.ToString("#,##0.00000")
        Catch ex As Exception

        End Try

        Return Sum
    End Function
    Private Function SumarrY2() As Double
        Dim Sum As Double = 0
        Dim intCount As Integer = 0
        Try
            intCount = arrY2.Length - 1
            For i As Integer = 0 To CInt(m_Period) - 1
                Sum = arrY2(intCount) + Sum
                intCount = intCount - 1
            Next

            Sum = Sum.ToString("#,##0.00000")
        Catch ex As Exception

        End Try

        Return Sum
    End Function
    ''' <summary>
    ''' Pulls the five window totals, applies the least-squares formulas, and keeps the
    ''' full-precision results in the properties. Any exception is swallowed, and the event is then
    ''' not raised.
    ''' </summary>
    Public Sub Calculate()

        Dim n As Integer = 0

        Dim dblResult As Double
        Dim dblSxy As Double = 0.0
        Dim dblSrx As Double = 0.0
        Dim dblSry As Double = 0.0
        Dim dblSXX As Double = 0.0
        Dim dblSyy As Double = 0.0
        Dim dblR As Double = 0.0
        Dim dblBottom As Double = 0.0
        Dim dblTop As Double = 0.0
        Dim strBeta As String = ""
        Dim strAlpha As String = ""
        Dim strCoeffDeter As String = ""
        Dim strCorrCoeff As String = ""

        Dim dblX As Double = 0

        Try
            n = CInt(m_Period)

            ' Needs at least Period + 1 prices and a nonzero Period. Otherwise the event reports four
            ' empty strings.
            If (arrInput1.Length - n >= 1 And n <> 0) Then
                dblSxy = SumarrXY()
                dblSrx = SumarrRetX()
                dblSry = SumarrRetY()
                dblSXX = SumarrX2()
                dblSyy = SumarrY2()


                'calculate slope value
                If ((n * dblSXX - Math.Pow(dblSrx, 2)) <> 0) Then
                    ' Example with n = 2, x returns 1 and 3, y returns 2 and 6: Sxy = 20, Srx = 4,
                    ' Sry = 8, SXX = 10, so Beta = (40 - 32) / (20 - 16) = 2. A zero denominator,
                    ' which happens when all x returns are equal, gives 0.
                    Beta = ((n * dblSxy - dblSrx * dblSry) / (n * dblSXX - Math.Pow(dblSrx, 2)))
                Else
                    Beta = 0
                End If

                'calculate  alpha_jensen value
                Alpha = (dblSry - (Beta * dblSrx)) / n

                ' Alpha above is the regression intercept, (8 - 2*4) / 2 = 0 in the example. This
                ' numerator is the same one Beta uses.
                dblTop = n * dblSxy - dblSrx * dblSry

                ' Product of the X and Y spread terms. In the example it is 4 * (2*40 - 64) = 64,
                ' so the root is 8 and r = 8 / 8 = 1. A product of zero or less forces r to 0.
                dblX = (n * dblSXX - Math.Pow(dblSrx, 2)) * (n * dblSyy - Math.Pow(dblSry, 2))

                If dblX > 0 Then
                    dblBottom = Math.Sqrt(dblX)
                Else
                    dblBottom = 0
                End If

                If dblBottom <> 0 Then

                    dblResult = dblTop / dblBottom
                Else
                    dblResult = 0
                End If

                CorrCoeff = dblResult
                ' The coefficient of determination is r squared, which is 1 in the example.
                CoeffDeter = Math.Pow(dblResult, 2)

                strBeta = CStr(Beta)
                strAlpha = CStr(Alpha)
                strCorrCoeff = CStr(CorrCoeff)
                strCoeffDeter = CStr(CoeffDeter)

                ' The strings are reformatted to four decimals with group separators, while the
                ' properties keep unrounded values.
                strBeta = CDbl(strBeta).ToString("#,##0.0000")
                strAlpha = CDbl(strAlpha).ToString("#,##0.0000")
                strCorrCoeff = CDbl(strCorrCoeff).ToString("#,##0.0000")
                strCoeffDeter = CDbl(strCoeffDeter).ToString("#,##0.0000")
            Else

                strBeta = ""
                strAlpha = ""
                strCorrCoeff = ""
                strCoeffDeter = ""
            End If

            RaiseEvent CalculateCompleted(strBeta, strAlpha, strCorrCoeff, strCoeffDeter)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Replaces an empty string with "0" and passes any other value through unchanged.
    ''' </summary>
    Private Function ChkVal(ByVal value As String) As String
        Dim strResult As String
        Try
            strResult = value
            If value = "" Then
                strResult = "0"
            End If
        Catch ex As Exception

        End Try

        Return strResult
    End Function
    ''' <summary>
    ''' Each price list must be semicolon-separated and numeric. A parse failure, a zero price or a
    ''' mismatched length ends in the catch.
    ''' </summary>
    Public Sub InputData(ByVal InputPeriod As String, ByVal InputString1 As String, ByVal InputString2 As String)
        Dim dblReturnX As Double = 0.0
        Dim i, j, m, e, w As Integer

        Try
            m_Period = CDbl(InputPeriod)
            arrInput1 = InputString1.Split(";"c)
            arrInput2 = InputString2.Split(";"c)

            ' One price gives ReDim(-1), an empty array, and the loop below exits at once.
            ReDim arrRetX(arrInput1.Length - 2)

            For i = 0 To arrInput1.Length - 1

                If (i = arrInput1.Length - 1) Then
                    Exit For
                End If

                ' Example: prices 100 then 110 give ((110 - 100) / 100) * 100 = 10, stored rounded
                ' to five decimals.
                arrRetX(i) = (((CDbl(arrInput1(i + 1)) - CDbl(arrInput1(i))) / CDbl(arrInput1(i))) * 100).ToString("#,##0.00000")
            Next

            ReDim arrRetY(arrInput2.Length - 2)

            For j = 0 To arrInput2.Length - 1

                If (j = arrInput2.Length - 1) Then
                    Exit For
                End If

                arrRetY(j) = (((CDbl(arrInput2(j + 1)) - CDbl(arrInput2(j))) / CDbl(arrInput2(j))) * 100).ToString("#,##0.00000")
            Next

            ReDim arrXY(arrRetX.Length - 1)
            For m = 0 To arrInput1.Length - 1

                If (m = arrInput1.Length - 1) Then
                    Exit For
                End If

                ' Indexes arrRetY by the X position. If the second list has fewer prices, this
                ' throws, and the catch runs.
                arrXY(m) = (arrRetX(m) * arrRetY(m)).ToString("#,##0.00000")
            Next

            ReDim arrX2(arrRetX.Length - 1)

            For e = 0 To arrRetX.Length

                If e = arrRetX.Length Then
                    Exit For
                End If
                ' Squares each X return for SXX. The loop bound of Length plus the early exit
                ' visits every index once.
                arrX2(e) = (arrRetX(e) ^ 2).ToString("#,##0.00000")

            Next

            ReDim arrY2(arrRetY.Length - 1)
            For w = 0 To arrRetY.Length
                If w = arrRetY.Length Then
                    Exit For
                End If
                arrY2(w) = (arrRetY(w) ^ 2).ToString("#,##0.00000")
            Next

        Catch ex As Exception
            ' An empty arrInput1 makes Calculate's length check fail, so it reports empty strings.
            ' The other arrays keep whatever was built before the failure.
            arrInput1 = New String() {}
        End Try


    End Sub
End Class
