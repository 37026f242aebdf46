''' <summary>
''' A ranked stock of the main board, foreign board, MAI, derivative warrant, DR or ETF lists.
''' Chg and PercentChg keep the text of the reply (a "-" row is dropped by the callers).
''' </summary>
Public Class clsMainboard
    Public Property Symbol As String = ""
    Public Property Last As Double
    Public Property Chg As String = ""
    Public Property PercentChg As String = ""
    Public Property PercentMkt As Double
    Public Property Open As Double
    Public Property High As Double
    Public Property Low As Double
    Public Property Prev As Double
    Public Property Volume As Double
    Public Property Value As Double
    Public Property Ceiling As Double
    Public Property Floor As Double
    Public Property BoardLot As Double
End Class

''' <summary>
''' A ranked TFEX series; StringFormat is the number format taken from its last price.
''' </summary>
Public Class clsTfex
    Public Property StringFormat As String = "#,##0.00"
    Public Property Symbol As String = ""
    Public Property Last As Double
    Public Property Chg As String = ""
    Public Property PercentChg As String = ""
    Public Property Open As Double
    Public Property High As Double
    Public Property Low As Double
    Public Property Prev As Double
    Public Property Volume As Double
    Public Property Value As Double
    Public Property OpenInt As Double
    Public Property Ceiling As Double
    Public Property Floor As Double
End Class

''' <summary>
''' A ranked projected-open (ATO/ATC) price.
''' </summary>
Public Class clsPO
    Public Property Symbol As String = ""
    Public Property Secnum As String = ""
    Public Property PoPrice As Double
    Public Property Chg As String = ""
    Public Property PercentChg As String = ""
    Public Property High As Double
    Public Property Low As Double
    Public Property Time As String = ""
    Public Property MaxTimePO As String = ""
    Public Property Prev As Double
    Public Property POVol As Double
    Public Property BoardLot As Integer
End Class

Partial Public Class clsList
    ''' <summary>
    ''' Which of the lists a ranking type reads.
    ''' </summary>
    Public Enum enumList As Byte
        Mainboard = 0
        Foreign = 1
        MAI = 2
        Derivative = 3
        DR = 4
        ETF = 5
    End Enum
End Class

Partial Public Class wcRanking
    ''' <summary>
    ''' Grid columns by content, as laid out by DrawTableMainBoard (Symbol, Last, Chg, %Chg, %Mkt,
    ''' Open, High, Low, Prev, AccVol, AccVal); OpenInt as in DrawTableTfex. The names that none of
    ''' the tables has stand at column 0, which no cell holds, so setting them does nothing.
    ''' </summary>
    Private Enum enumColumn As Byte
        None = 0
        Symbol = 1
        Price = 2
        ChgPrev = 3
        UpDownPercent = 4
        PercentMkt = 5
        Open = 6
        High = 7
        Low = 8
        Prev = 9
        Close = 9
        Volume = 10
        Value = 11
        OpenInt = 11
        BidingPrice = None
        Sharevolume = None
        ValueUSD = None
    End Enum
End Class
