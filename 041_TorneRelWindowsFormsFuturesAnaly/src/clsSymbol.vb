' Holds one futures quote row as text fields, derives fair-value figures from them, and paints the
' results into a grid row of a wcFuturesAnalysis control. Callers fill the raw inputs (SET50Index,
' Last, DaysDelivery, FundRate, DividendYield, volumes) and call CalFutureAnalysis to fill the
' derived fields. They then call RefreshTextData to paint the row numbered by Row.
' SetFormatValueLast sets the decimal pattern that painting reuses for price-like columns; if it
' is not called, two decimals apply. The arithmetic relies on implicit text-to-number conversion,
' so non-numeric input raises an exception that is rethrown with the method signature prefixed.
Imports TorneRel.Libraries.StockGridView

Public Class clsSymbol

    Private m_Symbol As String
    Private m_Last As String
    Private m_FairValue As String
    Private m_FairBasis As String
    Private m_Basis As String
    Private m_Premium As String
    Private m_ImpliedRate As String
    Private m_VolChg As String
    Private m_FundRate As String
    Private m_DividendYield As String
    Private m_DaysDelivery As String
    ''' <summary>
    ''' Grid row index that RefreshTextData writes this symbol into.
    ''' </summary>
    Private m_Row As Integer
    Private m_PriorSettle As String
    ''' <summary>
    ''' Unlike most fields, Ceiling and Floor are numbers. RefreshTextData compares them with Last
    ''' to pick the limit colours.
    ''' </summary>
    Private m_Ceiling As Double
    Private m_Floor As Double
    Private m_SET50Index As String
    Private m_NowVolume As String
    Private m_PrevVolume As String
    Private m_Underly As String

    ''' <summary>
    ''' The default shows two decimals until SetFormatValueLast replaces it.
    ''' </summary>
    Private strFormatStringLast As String = "#,##0.00"
    Property FormatStringLast() As String
        Get
            Return strFormatStringLast
        End Get

        Set(ByVal Value As String)
            strFormatStringLast = Value

        End Set
    End Property

    Property Underly() As String
        Get
            Return (m_Underly)
        End Get

        Set(ByVal Value As String)

            m_Underly = Value

        End Set

    End Property

    Property PrevVolume() As String
        Get
            Return (m_PrevVolume)
        End Get

        Set(ByVal Value As String)

            m_PrevVolume = Value

        End Set

    End Property

    Property NowVolume() As String
        Get
            Return (m_NowVolume)
        End Get

        Set(ByVal Value As String)

            m_NowVolume = Value

        End Set

    End Property

    Property SET50Index() As String
        Get
            Return (m_SET50Index)
        End Get

        Set(ByVal Value As String)

            m_SET50Index = Value

        End Set

    End Property

    Property Floor() As Double
        Get
            Return (m_Floor)
        End Get

        Set(ByVal Value As Double)

            m_Floor = Value

        End Set

    End Property

    Property Ceiling() As Double
        Get
            Return (m_Ceiling)
        End Get

        Set(ByVal Value As Double)

            m_Ceiling = Value

        End Set

    End Property

    Property PriorSettle() As String
        Get
            Return (m_PriorSettle)
        End Get

        Set(ByVal Value As String)

            m_PriorSettle = Value

        End Set

    End Property

    Property Row() As Integer
        Get

            Return (m_Row)
        End Get

        Set(ByVal Value As Integer)

            m_Row = Value

        End Set

    End Property

    Property DaysDelivery() As String
        Get
            Return (m_DaysDelivery)
        End Get

        Set(ByVal Value As String)

            m_DaysDelivery = Value

        End Set

    End Property
    Property DividendYield() As String
        Get
            Return (m_DividendYield)
        End Get

        Set(ByVal Value As String)

            m_DividendYield = Value

        End Set

    End Property

    Property FundRate() As String
        Get
            Return (m_FundRate)
        End Get

        Set(ByVal Value As String)

            m_FundRate = Value

        End Set

    End Property

    Property VolChg() As String
        Get
            Return (m_VolChg)
        End Get

        Set(ByVal Value As String)

            m_VolChg = Value

        End Set

    End Property


    Property ImpliedRate() As String
        Get
            Return (m_ImpliedRate)
        End Get

        Set(ByVal Value As String)

            m_ImpliedRate = Value

        End Set

    End Property


    Property Premium() As String
        Get
            Return (m_Premium)
        End Get

        Set(ByVal Value As String)

            m_Premium = Value

        End Set

    End Property


    Property Basis() As String
        Get
            Return (m_Basis)
        End Get

        Set(ByVal Value As String)

            m_Basis = Value

        End Set

    End Property

    Property FairBasis() As String
        Get
            Return (m_FairBasis)
        End Get

        Set(ByVal Value As String)

            m_FairBasis = Value

        End Set

    End Property


    Property FairValue() As String
        Get
            Return (m_FairValue)
        End Get

        Set(ByVal Value As String)

            m_FairValue = Value

        End Set

    End Property

    Property Last() As String
        Get
            Return (m_Last)
        End Get
        Set(ByVal Value As String)
            m_Last = Value
        End Set
    End Property

    Property Symbol() As String

        Get
            Return (m_Symbol)

        End Get

        Set(ByVal Value As String)
            m_Symbol = Value
        End Set

    End Property

    ''' <summary>
    ''' Builds a number pattern whose decimal places match those in the given price text. For
    ''' example, "1002.5" gives "#,##0.0", "1002.125" gives "#,##0.000", and "1002" keeps
    ''' "#,##0.00".
    ''' </summary>
    Public Sub SetFormatValueLast(ByVal strLast As String)

        Dim strDefFormatLast As String = "#,##0."
        Dim strAppendFormatLast As String = "00"

        Dim strSeparationValues() As String

        Dim ix As Integer

        Try

            strSeparationValues = strLast.Split(".")

            ' A second element exists only if the text contained a dot. One "0" is added per
            ' fractional digit, so "1002." yields an empty suffix and the pattern "#,##0.".
            If UBound(strSeparationValues) > 0 Then

                strAppendFormatLast = ""
                For ix = 1 To strSeparationValues(1).Length()

                    strAppendFormatLast = strAppendFormatLast & "0"

                Next 'ix

            End If

            strDefFormatLast = strDefFormatLast & strAppendFormatLast

            Me.FormatStringLast = strDefFormatLast

        Catch errExBad As Exception

            Throw New Exception(System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & errExBad.Message)

        End Try


    End Sub

    ''' <summary>
    ''' Recomputes every derived field from the raw inputs and stores the results as text.
    ''' </summary>
    Public Sub CalFutureAnalysis()

        Dim DblDivider As Double

        Dim DblNumerator As Double

        Try

            ' Resets the derived fields first, so a zero index or price leaves zeros rather than
            ' stale figures from an earlier call.
            Me.FairValue = "0.00"
            Me.FairBasis = "0.00"
            Me.Basis = "0.00"
            Me.Premium = "0.00"
            Me.ImpliedRate = "0.00"
            Me.VolChg = "0"

            ' Comparing text with 0 converts it to a number, so non-numeric text throws here.
            If Me.SET50Index <> 0 AndAlso Me.Last <> 0 Then

                ' Carry model: index × (1 + days/365 × (fund rate − dividend yield)/100). For
                ' example, index 1000, 73 days, rate 3 and yield 2 give 1000 × (1 + 0.2 × 0.01) =
                ' 1002, so FairBasis is 2. With Last 1005, Basis is 5 and Premium is 3.
                Me.FairValue = CDbl(Me.SET50Index) * (1 + ((CDbl(Me.DaysDelivery) / 365) * ((CDbl(Me.FundRate) - Me.DividendYield) / 100)))
                Me.FairBasis = CDbl(Me.FairValue) - Me.SET50Index
                Me.Basis = CDbl(Me.Last) - Me.SET50Index
                Me.Premium = CDbl(Me.Last) - CDbl(Me.FairValue)

                ' Solves the same model for the funding rate implied by Last. With the example
                ' above, the numerator is (1005 − 1000 × (1 − 0.02 × 73/365)) × 100 = 900 and the
                ' divider is 1000 × 73/365 = 200, giving 4.5.
                DblNumerator = ((CDbl(Me.Last) - (CDbl(Me.SET50Index) * (1 - ((Me.DividendYield / 100) * Me.DaysDelivery / 365)))) * 100)
                DblDivider = (CDbl(Me.SET50Index) * Me.DaysDelivery / 365)
                ' The index is already known to be non-zero here, so the divider is zero only when
                ' DaysDelivery is 0.
                If DblDivider <> 0 Then
                    Me.ImpliedRate = DblNumerator / DblDivider
                Else
                    Me.ImpliedRate = "0.00"
                End If
                
                ' Change in volume between the previous and current readings.
                Me.VolChg = CDbl(Me.NowVolume) - CDbl(Me.PrevVolume)

            End If

        Catch errExBad As Exception

            Throw New Exception(System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & errExBad.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Paints this symbol into its grid row: it chooses colours first and then writes the formatted
    ''' text of columns 1 to 11.
    ''' </summary>
    Public Sub RefreshTextData(ByVal wcFuture As wcFuturesAnalysis)

        Dim oColor As System.Drawing.Color

        Try

            With wcFuture

                ' Without both a price and a prior settlement there is nothing to compare, so the
                ' neutral colour is used. Otherwise a price exactly at the ceiling or floor takes
                ' priority over the up/down colour from GetCompareColor.
                If Me.Last <> 0 AndAlso Me.PriorSettle <> 0 Then

                    If Me.Last = Me.Ceiling Then

                        oColor = .CeilingColor

                    Else

                        If Me.Last = Me.Floor Then

                            oColor = .FloorColor

                        Else

                            oColor = .GetCompareColor(Me.PriorSettle, Me.Last)

                        End If

                    End If
                Else

                    oColor = .NoChgColor

                End If

                ' Symbol and last price share the price-movement colour.
                .oGridlist.ForeColorMatrix(Me.Row, 1) = oColor
                .oGridlist.ForeColorMatrix(Me.Row, 2) = oColor

                ' The derived and input figures in columns 3 to 10 all take the value colour.
                .oGridlist.ForeColorMatrix(Me.Row, 3) = .ValueColor
                .oGridlist.ForeColorMatrix(Me.Row, 4) = .ValueColor
                .oGridlist.ForeColorMatrix(Me.Row, 5) = .ValueColor
                .oGridlist.ForeColorMatrix(Me.Row, 6) = .ValueColor
                .oGridlist.ForeColorMatrix(Me.Row, 7) = .ValueColor
                .oGridlist.ForeColorMatrix(Me.Row, 8) = .ValueColor
                .oGridlist.ForeColorMatrix(Me.Row, 9) = .ValueColor
                .oGridlist.ForeColorMatrix(Me.Row, 10) = .ValueColor

                .oGridlist.ForeColorMatrix(Me.Row, 11) = .DateTimeColor

                .oGridlist.TextMatrix(Me.Row, 1) = Me.Symbol
                ' ChkVal turns empty or non-numeric text into "0" before conversion, so blank
                ' fields show as zero instead of throwing. Columns 2 to 7 share FormatStringLast,
                ' so they use the last price's decimals.
                .oGridlist.TextMatrix(Me.Row, 2) = CDbl(mdlMain.ChkVal(Me.Last)).ToString(Me.FormatStringLast)
                .oGridlist.TextMatrix(Me.Row, 3) = CDbl(mdlMain.ChkVal(Me.FairValue)).ToString(Me.FormatStringLast)
                .oGridlist.TextMatrix(Me.Row, 4) = CDbl(mdlMain.ChkVal(Me.FairBasis)).ToString(Me.FormatStringLast)
                .oGridlist.TextMatrix(Me.Row, 5) = CDbl(mdlMain.ChkVal(Me.Basis)).ToString(Me.FormatStringLast)
                .oGridlist.TextMatrix(Me.Row, 6) = CDbl(mdlMain.ChkVal(Me.Premium)).ToString(Me.FormatStringLast)
                .oGridlist.TextMatrix(Me.Row, 7) = CDbl(mdlMain.ChkVal(Me.ImpliedRate)).ToString(Me.FormatStringLast)
                ' Volume change and days to delivery show as whole numbers. Fund rate and dividend
                ' yield always show two decimals.
                .oGridlist.TextMatrix(Me.Row, 8) = CDbl(mdlMain.ChkVal(Me.VolChg)).ToString("#,###0")
                .oGridlist.TextMatrix(Me.Row, 9) = CDbl(mdlMain.ChkVal(Me.FundRate)).ToString("#,###0.00")
                .oGridlist.TextMatrix(Me.Row, 10) = CDbl(mdlMain.ChkVal(Me.DividendYield)).ToString("#,###0.00")
                .oGridlist.TextMatrix(Me.Row, 11) = CDbl(mdlMain.ChkVal(Me.DaysDelivery)).ToString("#,###0")

                ' Underlines the last-price cell whenever it holds text.
                If .oGridlist.TextMatrix(Me.Row, 2) <> "" Then

                    .oGridlist. _
                        TextUnderlineMatrix(Me.Row, 2) = True

                End If
               
            End With


        Catch errExBad As Exception

            Throw New Exception(System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & errExBad.Message)

        End Try

    End Sub
End Class
