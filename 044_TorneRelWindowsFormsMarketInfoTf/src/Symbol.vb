''' <summary>
''' Symbol
''' </summary>
Public Class Symbol
    Private strSymbol As String = ""
    ''' <summary>
    ''' Child symbols keyed by string; CalculateValues rolls their Deals, Vol, OpenInt and TimeStamp
    ''' up into this symbol.
    ''' </summary>
    Private oSymbols As New System.Collections.Generic.Dictionary(Of String, Symbol)
    Private lngDeals As Long = 0
    Private lngVol As Long = 0
    Private lngOInt As Long = 0
    Private strStatus As String = ""
    Private strTimeStamp As String = ""

    Private intRow As Integer = 0
    Private strInstrumentClassId As String = ""
    Private bSpecial As Boolean = False
    Public oParent As Symbol = Nothing
    Private strRefMarketStatus As String = ""
    Private bTimestampIsEmpty As Boolean = True

    Public Property TimestampIsEmpty() As Boolean
        Get
            Return (bTimestampIsEmpty)
        End Get
        Set(ByVal value As Boolean)
            bTimestampIsEmpty = value
        End Set
    End Property

    Public Property RefMarketStatus() As String
        Get
            Return (strRefMarketStatus)
        End Get
        Set(ByVal value As String)
            strRefMarketStatus = value
        End Set
    End Property

    Public Property Parent() As Symbol
        Get
            Return oParent
        End Get
        Set(ByVal value As Symbol)
            oParent = value
        End Set
    End Property
    Public Property Special() As Boolean
        Get
            Return (bSpecial)
        End Get
        Set(ByVal value As Boolean)
            bSpecial = value
        End Set
    End Property

    Public Property InstrumentClassId() As String
        Get
            Return (strInstrumentClassId)
        End Get
        Set(ByVal value As String)
            strInstrumentClassId = value
        End Set
    End Property
    Public Property Row() As Integer
        Get
            Return (intRow)
        End Get
        Set(ByVal value As Integer)
            intRow = value
        End Set
    End Property
    Public Property TimeStamp() As String
        Get
            ' An empty timestamp is replaced, and stored, as today's date plus 04:30:00, so once
            ' read this getter does not return an empty string.
            If strTimeStamp = "" Then
                strTimeStamp = Now.ToString("yyyy-MM-dd") & " 04:30:00"
            End If

            Return (strTimeStamp)
        End Get
        Set(ByVal value As String)
            strTimeStamp = value
        End Set
    End Property

    Public Property Status() As String
        Get
            Return (strStatus)
        End Get
        Set(ByVal value As String)
            strStatus = value
        End Set
    End Property

    Public Property Deals() As Long
        Get
            Return (lngDeals)
        End Get
        Set(ByVal value As Long)
            lngDeals = value
        End Set
    End Property

    Public Property Vol() As Long
        Get
            Return (lngVol)
        End Get
        Set(ByVal value As Long)
            lngVol = value
        End Set
    End Property

    Public Property OpenInt() As Long
        Get
            Return (lngOInt)
        End Get
        Set(ByVal value As Long)
            lngOInt = value
        End Set
    End Property

    ''' <summary>
    ''' Resets the three totals to zero and then sums them over every child in Symbols.
    ''' </summary>
    Public Sub CalculateValues()
        Try

            Me.Deals = 0
            Me.Vol = 0
            Me.OpenInt = 0
            Dim strLastTime As String = ""

            ' The first child's timestamp seeds the latest time; later children replace it only if
            ' their time of day is later.
            For Each oSymbol As Symbol In Me.Symbols.Values
                Me.Deals += oSymbol.Deals
                Me.OpenInt += oSymbol.OpenInt
                Me.Vol += oSymbol.Vol

                If strLastTime = "" Then
                    strLastTime = oSymbol.TimeStamp
                ElseIf oSymbol.TimeStamp = "" Then
                    'Nothing
                Else
                    ' Only the time of day is compared; the date part is dropped. For example,
                    ' 09:15:00 and 14:02:30 become 91500 and 140230, so the 14:02:30 child wins
                    ' whatever the dates are.
                    Dim lngLast As Long = CDate(strLastTime).ToString("HHmmss")
                    ' If a timestamp cannot be parsed by CDate, the exception is swallowed by the
                    ' empty Catch. The sums collected so far stay, and the loop and the TimeStamp
                    ' update below are skipped.
                    If CLng(CDate(oSymbol.TimeStamp).ToString("HHmmss")) > lngLast Then
                        strLastTime = oSymbol.TimeStamp
                    End If
                End If

            Next
            ' With no children, an empty string is stored here, so the next read of TimeStamp
            ' yields today at 04:30:00.
            Me.TimeStamp = strLastTime

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    '''     Symbol 
    ''' </summary>
    ''' <remarks>รับค่าเป็น String</remarks>
    Public Property Symbol() As String
        Get
            Return (strSymbol)
        End Get
        Set(ByVal value As String)
            strSymbol = value
        End Set
    End Property

    ''' <summary>
    '''     Symbols
    ''' </summary>
    Public Property Symbols() As Dictionary(Of String, Symbol)
        Get
            Return (oSymbols)
        End Get
        Set(ByVal value As Dictionary(Of String, Symbol))
            oSymbols = value
        End Set
    End Property

End Class
