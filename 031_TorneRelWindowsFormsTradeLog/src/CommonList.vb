Imports System.Diagnostics.Process
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.Web.Services.Protocols

''' <summary>
''' เก็บ state ที่ใช้ในการลดขนาด table เก็บเฉพาะ page ที่ต้องการ
''' </summary>
''' <remarks></remarks>
Public Enum enumDisplayMode
    Waterfall = 0
    Replace = 1
End Enum
''' <summary>
''' TradeLogSET picks the SET or DRx default times; any other value picks TFEX.
''' </summary>
Public Enum enumTradeLogType
    TradeLogSET
    TradeLogTFEX
    ' Other names of the callers: 069 TradeLog
    [SET] = TradeLogSET
    TFEX = TradeLogTFEX
End Enum
