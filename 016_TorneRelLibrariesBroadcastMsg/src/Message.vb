Imports System

Public Class Message
    Implements IDisposable

    ''' <summary>
    ''' Holds the fields of the last successfully parsed payload, indexed by the enum matching
    ''' MsgType. It is not cleared when a later line is marked "MOD" or "ERROR".
    ''' </summary>
    Public m_MsgData As String() = Nothing
    ''' <summary>
    ''' Holds the first comma-separated token of the line, or "MOD" or "ERROR" as set by DataInMsg.
    ''' GetUpdateMsgVolume branches on it.
    ''' </summary>
    Public MsgType As String = ""

    ''' <summary>
    ''' The default of 1 returns volumes exactly as received.
    ''' </summary>
    Private _Boardlot As Integer = 1
    ''' <summary>
    ''' ใช้สำหรับกำหนดจำนวน Boardlot ที่ต้องการใน Data เช่น ถ้าเป็น 100 ปริมาณใน Data ถูกกำหนดมาให้ 5 จะหมายถึง 500 หุ้น
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' <example>
    ''' This sample shows setting Boardlot.
    ''' <code>
    ''' Dim msgLE As New Message
    ''' msgLE.Boardlot = 100
    ''' </code>
    ''' </example>
    ''' </remarks>
    Public Property Boardlot() As Integer
        Get
            Return _Boardlot
        End Get
        Set(ByVal value As Integer)
            ' No range check is done. With 0, every scaled volume reads "0". The value is applied
            ' at each GetValue call, not stored into the fields.
            _Boardlot = value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the line from the parsed fields with volumes scaled. Example: after
    ''' DataInMsg("LE,BIS;10.5;3") with Boardlot = 100 this returns "LE,BIS;10.5;300". Only LE, TPB,
    ''' TPS, PD and DC add fields, and m_MsgData must hold at least one field.
    ''' </summary>
    Public Function GetUpdateMsgVolume() As String
        Dim strResult As String = ""
        Dim fieldLE As SET_LE
        Dim fieldTPB As SET_TPB
        Dim fieldTPS As SET_TPS
        Dim fieldPD As SET_PD
        Dim fieldDC As SET_DC

        Select Case MsgType
            Case "LE"
                ' The loop variable is typed as SET_LE so each call binds to GetValue(SET_LE),
                ' which multiplies volume fields by Boardlot. An Integer counter would bind to
                ' GetValue(Integer) and copy raw values instead. The same holds for the TPB, TPS,
                ' PD and DC loops.
                For fieldLE = 0 To m_MsgData.Length - 1
                    strResult = strResult & GetValue(fieldLE) & ";"
                Next
            Case "TPB"
                For fieldTPB = 0 To m_MsgData.Length - 1
                    strResult = strResult & GetValue(fieldTPB) & ";"
                Next
            Case "TPS"
                For fieldTPS = 0 To m_MsgData.Length - 1
                    strResult = strResult & GetValue(fieldTPS) & ";"
                Next
            Case "PD"
                For fieldPD = 0 To m_MsgData.Length - 1
                    strResult = strResult & GetValue(fieldPD) & ";"
                Next
            ' GetValue(SET_DC) applies no scaling, so a DC line is rebuilt with its field values
            ' unchanged.
            Case "DC"
                For fieldDC = 0 To m_MsgData.Length - 1
                    strResult = strResult & GetValue(fieldDC) & ";"
                Next
        End Select

        ' Mid drops the trailing ";" left by the loop. This relies on strResult not being empty.
        strResult = MsgType & "," & Mid(strResult, 1, strResult.Length - 1)
        Return strResult
    End Function

    Public Sub DataInMsg(ByVal strMsgText As String)
        Dim arrMsg As String()
        Dim intPos As Integer
        Dim sb As System.Text.StringBuilder

        Try
            arrMsg = Nothing
            arrMsg = strMsgText.Split(","c)
            ' A line counts as a typed message only when it has a comma, non-empty text after that
            ' comma, and a type token of at most 6 characters.
            If arrMsg.Length > 1 AndAlso arrMsg(1) <> "" AndAlso arrMsg(0).Length < 7 Then
                MsgType = arrMsg(0)
                ' NH takes everything after the first comma and splits it on "#", so commas inside
                ' news fields survive. It still has to pass the check above, so the text right
                ' after the first comma must not be empty.
                If MsgType = "NH" Then
                    intPos = strMsgText.IndexOf(",") + 1
                    Me.m_MsgData = strMsgText.Substring(intPos, strMsgText.Length - intPos).Split("#"c)
                    Exit Sub
                End If

                ' SS payloads may contain commas. Parts 1 to 5 of the comma split are joined back
                ' with "," before the ";" split. Example: "SS,a;b,c;d" yields a, "b,c" and d.
                ' Parts after the sixth are still dropped.
                If MsgType = "SS" Then
                    sb = New System.Text.StringBuilder()
                    sb.Append(arrMsg(1))
                    If arrMsg.Length >= 3 Then
                        sb.Append(",").Append(arrMsg(2))
                    End If
                    If arrMsg.Length >= 4 Then
                        sb.Append(",").Append(arrMsg(3))
                    End If
                    If arrMsg.Length >= 5 Then
                        sb.Append(",").Append(arrMsg(4))
                    End If
                    If arrMsg.Length >= 6 Then
                        sb.Append(",").Append(arrMsg(5))
                    End If
                    arrMsg(1) = sb.ToString()
                    sb.Clear()
                    sb = Nothing
                End If

                ' For every other type only the text between the first and second comma is kept.
                ' Example: "LE,x;y,z" yields x and y, and z is dropped.
                Me.m_MsgData = arrMsg(1).Split(";"c)
                Exit Sub
            End If
            ' A line failing that test is marked "MOD". m_MsgData is left untouched and still
            ' holds the previous message's fields.
            MsgType = "MOD"
        Catch ex As Exception
            ' Any exception, such as a Nothing strMsgText, ends as "ERROR". m_MsgData is assigned
            ' only as the last step, so it keeps the previous message's fields.
            MsgType = "ERROR"
        End Try
    End Sub

    Public Function GetFieldCount() As Integer
        ' m_MsgData is Nothing until DataInMsg has parsed one message, and this throws
        ' NullReferenceException before that.
        Return m_MsgData.GetLength(0)
    End Function

    Public Function GetValue(ByVal Index As Integer) As String
        ' Returns the raw value, never scaled. An index outside m_MsgData throws
        ' IndexOutOfRangeException, and the enum overloads without a guard behave the same way.
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As SET_AP) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As SET_DC) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As SET_IS) As String
        Return m_MsgData(Index)
    End Function

    ''' <summary>
    ''' The index of an IS line's group number (SectorNo, with MarketID "A") as the chart reads it,
    ''' the renamed ones under the host's names; "" for another group.
    ''' </summary>
    Public Shared Function IndexOfGroup(ByVal strGroup As String, Optional ByVal strSETTHSI As String = "SETTHSI", Optional ByVal strSET50FF As String = "SET50FF", Optional ByVal strSET100FF As String = "SET100FF") As String
        Select Case Val(strGroup)
            Case 95 : Return "SET50"
            Case 90 : Return "SET100"
            Case 88 : Return "SETHD"
            Case 87 : Return "SETCLMV"
            Case 86 : Return strSETTHSI
            Case 89 : Return "sSET"
            Case 85 : Return "SETWB"
            Case 81 : Return strSET50FF
            Case 80 : Return strSET100FF
        End Select
        Return ""
    End Function

    Public Function GetValue(ByVal Index As SET_IU) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As SET_MIU) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As SET_IV) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As SET_LE) As String
        Select Case Index
            Case SET_LE.AccVolume, SET_LE.ExcVolume, SET_LE.AvgVol5, SET_LE.AccBuyVol, SET_LE.AccSellVol
                ' Scaling happens on every read, not at parse time, so changing Boardlot changes
                ' the result for fields already parsed. CDbl throws InvalidCastException on an
                ' empty or non-numeric field. Example: "2.5" with Boardlot 100 gives "250".
                ' Results of 1E+15 or more come back in exponent form.
                Return CStr(CDbl(m_MsgData(Index)) * Boardlot)
            Case Else
                Return m_MsgData(Index)
        End Select
    End Function

    Public Function GetValue(ByVal Index As SET_LO) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As SET_OS) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As SET_PD) As String
        ' Vol is scaled with no numeric check, so an empty or non-numeric Vol throws
        ' InvalidCastException.
        If Index = SET_PD.Vol Then
            Return CStr(CDbl(m_MsgData(Index)) * Boardlot)
        End If
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As SET_PO) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As SET_SC) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As SET_SI) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As SET_SR) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As SET_SS) As String
        Dim strValue As String = ""
        Try
            ' An SS line may carry fewer fields than SET_SS has members. A field past the end, or
            ' a Nothing m_MsgData, reads as "".
            If Index <= m_MsgData.Length - 1 Then
                strValue = m_MsgData(Index)
            End If
        Catch ex As Exception
        End Try
        Return strValue
    End Function

    Public Function GetValue(ByVal Index As SET_SU) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As SET_TPB) As String
        Dim strValue As String = ""
        Select Case Index
            Case SET_TPB.LotVol1, SET_TPB.LotVol2, SET_TPB.LotVol3
                ' Only LotVol1 to LotVol3 are multiplied; LotVol4 to LotVol10 pass through as
                ' received. An empty or non-numeric level 1 to 3 volume returns "" instead of
                ' throwing.
                If m_MsgData(Index) <> "" AndAlso IsNumeric(m_MsgData(Index)) Then
                    strValue = CStr(CDbl(m_MsgData(Index)) * Boardlot)
                End If
            Case Else
                strValue = m_MsgData(Index)
        End Select
        Return strValue
    End Function

    Public Function GetValue(ByVal Index As SET_TPS) As String
        Dim strValue As String = ""
        Select Case Index
            Case SET_TPS.LotVol1, SET_TPS.LotVol2, SET_TPS.LotVol3
                ' Same rule as the TPB overload: levels 1 to 3 are scaled, empty or non-numeric
                ' values become "", and levels 4 to 10 are returned as received.
                If m_MsgData(Index) <> "" AndAlso IsNumeric(m_MsgData(Index)) Then
                    strValue = CStr(CDbl(m_MsgData(Index)) * Boardlot)
                End If
            Case Else
                strValue = m_MsgData(Index)
        End Select
        Return strValue
    End Function

    Public Function GetValue(ByVal Index As BOND_21) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As BOND_22) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As BOND_25) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As BOND_26) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As BOND_28) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As BOND_29) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As BOND_2E) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As BOND_2F) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As BOND_2G) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As BOND_2H) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As BOND_2I) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As BOND_2K) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As BOND_2L) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As BOND_2M) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As BOND_2N) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As BOND_2P) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As BOND_2S) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As TFEX_37) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As TFEX_38) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As TFEX_3H) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As TFEX_3I) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As TFEX_3M) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As TFEX_3N) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As TFEX_3P) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As TFEX_3S) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As TFEX_3X) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As TFEX_3Q) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As TFEX_3G) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As TFEX_36) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As TFEX_3C) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As NEWS_NH) As String
        Dim strValue As String
        ' Any failure reads as "", including an index past the end or no parsed data.
        Try
            strValue = m_MsgData(Index)
        Catch ex As Exception
            strValue = ""
        End Try
        Return strValue
    End Function

    Public Function GetValue(ByVal Index As FOREIGN_FRIDX) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As FOREIGN_FOREX) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As FOREIGN_COMMOD) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As AFET_AP) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As AFET_LE) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As AFET_SD) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As AFET_SLE) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As AFET_SU) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As AFET_TPB) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As AFET_TPS) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As AFET_ULE) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As SET_SIV) As String
        Return m_MsgData(Index)
    End Function

    Public Function GetValue(ByVal Index As SET_IVV) As String
        Return m_MsgData(Index)
    End Function

    Enum TEST
        [SecurityName] = 0
    End Enum

    ''' <summary>
    ''' Returns  Security Name which used in NV Message, example "SPI"
    ''' </summary>
    ''' <remarks></remarks>
    Enum SET_NV
        ''' <summary>
        ''' Members are numbered from 0 in declaration order and used directly as indices into
        ''' m_MsgData. This order must therefore match the field order of the message.
        ''' </summary>
        [Share]
        IndicativeNAV
        [Open]
        [High]
        [Low]
        [Change]
        [PercentChange]
        [Timestamp]
    End Enum

    Enum SET_IM
        [MarketIDX]
        [IDX_G_Level]
        [IDX_G_Amount]
        [IDX_Time]
        [IDX_Date]
        [IDX_G1]
        [IDX_G2]
        [IDX_G3]
        [IDX_G4]
        [IDX_G5]
        [IDX_G6]
        [IDX_G7]
        [IDX_G8]
    End Enum

    ''' <summary>
    ''' Returns Index Sector Name which used in SV Message, example "SET"
    ''' </summary>
    ''' <remarks></remarks>
    Enum SET_IV
        [MarketIDX]
        [IDX_G_Level]
        [IDX_G_Amount]
        [IDX_Time]
        [IDX_Date]
        [IDX_G1]
        [IDX_G2]
        [IDX_G3]
        [IDX_G4]
        [IDX_G5]
        [IDX_G6]
        [IDX_G7]
        [IDX_G8]
        ' Names that 056 (TorneRel.Windows.Forms.StockChart) uses
        FIELD_E = IDX_G1
        FIELD_F = IDX_G2
        FIELD_G = IDX_G3
        FIELD_H = IDX_G4
        FIELD_I = IDX_G5
        FIELD_J = IDX_G6
        FIELD_K = IDX_G7
        FIELD_L = IDX_G8
        FIELD_time = IDX_Time
        ' Names used by 002 ComparativeRelativeStrength
        NICB = IDX_G1
        PETRO = IDX_G2
        CEMENT = IDX_G3
        PROPCON = IDX_G4
        PAPRINT = IDX_G5
        AGRO = IDX_G6
        FOOD = IDX_G7
        TEXTILE = IDX_G8
        ' Names used by 069 clsIpdamons (the Excel RTD feed)
        IDX_IDUS_CLOSE = IDX_G1
    End Enum

    ''' <summary>
    ''' Returns Security Name which used in IU Message, example "SET"
    ''' </summary>
    ''' <remarks></remarks>
    Enum SET_IU
        [Index]
        [Change]
        [PercentChange]
        [VTotValTraded]
        [TotTrades]
        [TotSharesTraded]
        [UpVol]
        [DownVol]
        [NoChgVol]
        [Advances]
        [Declines]
        [NoChg]
        [IdxSET50]
        [MarketID]
        [Filler]
        [IdxTime]
        [IdxSET100]
        [High]
        [Low]
        ' Names that 056 (TorneRel.Windows.Forms.StockChart) uses
        FIELD_accvol = TotSharesTraded
        FIELD_accval = VTotValTraded
        FIELD_Index = [Index]
        FIELD_time = IdxTime
        ' Names used by 067 prjPriceHL
        VOL = TotSharesTraded
        NadirIN = Low
        ZenithIN = High
        CHG = Change
        PERCENT_CHG = PercentChange
        MARKET_TIME = IdxTime
        ' Names used by 037 BetaViewBySector
        [Symbol] = MarketID
        [LastPrice] = Index
        ' Names used by 069 clsIpdamons (the Excel RTD feed)
        VALUE = [Index]
        ACCVAL = VTotValTraded
        ACCVOL = TotSharesTraded
        NUMTRADE = TotTrades
        PCT_CHG = PercentChange
        S50_INDEX_VALUE = IdxSET50
        SECUP = Advances
        SECDOWN = Declines
        SECNOCHG = NoChg
        VOLUP = UpVol
        VOLDOWN = DownVol
        VOLNOCHG = NoChgVol
        TIME = IdxTime
    End Enum

    ''' <summary>
    ''' Returns MAI Security Name which used in MIU Message, example "MAI" 
    ''' </summary>
    ''' <remarks></remarks>
    Enum SET_MIU
        [Index]
        [Change]
        [PercentChange]
        [VTotValTraded]
        [TOtTrades]
        [TotSharesTraded]
        [UpVol]
        [DownVol]
        [NoChgVol]
        [Advances]
        [Declines]
        [NoChg]
        [IdxSET50]
        [MarketID]
        [Filler]
        [IdxTime]
        [High]
        [Low]
        ' Names that 056 (TorneRel.Windows.Forms.StockChart) uses
        FIELD_accvol = TotSharesTraded
        FIELD_accval = VTotValTraded
        FIELD_Index = [Index]
        FIELD_time = IdxTime
        ' Names used by 067 prjPriceHL
        VOL = TotSharesTraded
        NadirIN = Low
        ZenithIN = High
        CHG = Change
        PERCENT_CHG = PercentChange
        MARKET_TIME = IdxTime
        ' Names used by 069 clsIpdamons (the Excel RTD feed)
        VALUE = [Index]
        ACCVAL = VTotValTraded
        ACCVOL = TotSharesTraded
        NUMTRADE = TOtTrades
        PCT_CHG = PercentChange
        S50_INDEX_VALUE = IdxSET50
        SECUP = Advances
        SECDOWN = Declines
        SECNOCHG = NoChg
        VOLUP = UpVol
        VOLDOWN = DownVol
        VOLNOCHG = NoChgVol
        TIME = IdxTime
    End Enum

    ''' <summary>
    ''' Returns Index Name which used in SI Message, example "SET"
    ''' </summary>
    ''' <remarks></remarks>
    Enum SET_SI
        ' Security Name
        [IndexSec1]
        [IndexSec2]
        [IndexSec3]
        [IndexSec4]
        [IndexSec5]
        [IndexSec6]
        [IndexSec7]
        [IndexSec8]
        [IndexSec9]
        [IndexSec10]
        [IndexSec11]
        [IndexSec12]
        [IndexSec13]
        [IndexSec14]
        [IndexSec15]
        [IndexSec16]
        [IndexSec17]
        [IndexSec18]
        [IndexSec19]
        [IndexSec20]
        [IndexSec21]
        [IndexSec22]
        [IndexSec23]
        [IndexSec24]
        [IndexSec25]
        [IndexSec26]
        [IndexSec27]
        [IndexSec28]
        [IndexSec29]
        [IndexSec30]
        [IndexSec31]
        [IndexSec32]
        [IndexSec33]
        [IndexSec34]
        [IndexSecTime]
        [IndexSecDate]
    End Enum

    ''' <summary>
    ''' Returns Index Name which used in IS Message, example "SET" 
    ''' </summary>
    ''' <remarks></remarks>
    Enum SET_IS
        [MarketID]
        [idxTime]
        ''' <summary>
        ''' Filler members hold the place of unused fields so that later members still land on the
        ''' right index.
        ''' </summary>
        [Filler]
        [SectorNo]
        [Filler2]
        [Index]
        [Change]
        [PercentChange]
        [TotTrades]
        [TotSharesTraded]
        [VTotValTraded]
        [UpVol]
        [DownVol]
        [NoChgVol]
        [Advances]
        [Declines]
        [NoChg]
        [High]
        [Low]
        ' Names used by 067 prjPriceHL
        TYPE = Filler
        LAST = Index
        VOL = TotSharesTraded
        NadirIN = Low
        ZenithIN = High
        CHG = Change
        PERCENT_CHG = PercentChange
        MARKET_TIME = idxTime

        ' Other names used by 058
        [IndexCode] = SectorNo
        [IndexValue] = Index
        [LastPrice] = Index
        [PriceChg] = PercentChange
        [SecType] = MarketID
        [Status] = MarketID
        [Symbol] = SectorNo
        ' Other names used by 059
        [INSTRUMENT] = MarketID
        [INDICES_CODE] = SectorNo
        [PCHG] = PercentChange
        [StatusCodeIS] = MarketID
        [Maturity] = SectorNo
        [LastStockPrice] = Index
        ' Names used by 048 PriceSETAdvance
        [SectorCode] = MarketID
        [MaturityCode] = SectorNo
        ' Names that 056 (TorneRel.Windows.Forms.StockChart) uses
        FIELD_index_group = SectorNo
        FIELD_accvol = TotSharesTraded
        FIELD_accval = VTotValTraded
        FIELD_Index = [Index]
        FIELD_time = idxTime
        ' Names used by 002 ComparativeRelativeStrength
        ALTSRC = MarketID
        SECID = SectorNo
        LSTIDXVAL = Index
        ' Names used by 009 BetaView and 041 FuturesAnalysis
        [Market] = MarketID
        [MarketDomain] = MarketID
        [MarketRefCd] = SectorNo
        ' Names used by 069 clsIpdamons (the Excel RTD feed)
        SECURITY_ID = Filler
        INDEX_VAL = [Index]
        CHG_VAL = Change
        PCT_IDX_VAL = PercentChange
        HIGH_VAL = High
        LOW_VAL = Low
        VOL_TOTAL = TotSharesTraded
        AS_TOT_VAL = VTotValTraded
        TIME_STAMP = idxTime
    End Enum

    ''' <summary>
    ''' Returns Index Sector Name which use in SIV Message, example "SET"
    ''' </summary>
    ''' <remarks></remarks>
    Enum SET_SIV
        [SectorValues]
        [Date]
        [Time]
        ' Names that 056 (TorneRel.Windows.Forms.StockChart) uses
        FIELD_M = SectorValues
        FIELD_D = [Date]
        FIELD_E = [Time]
        ' Names used by 069 clsIpdamons (the Excel RTD feed)
        ALL_STOCK_VOL_VAL = SectorValues
    End Enum

    ''' <summary>
    ''' Returns Index Industry Name which used in IVM Message
    ''' </summary>
    ''' <remarks></remarks>
    Enum SET_IVM
        [IndustryValues]
        [Date]
        [Time]
    End Enum

    ''' <summary>
    ''' Returns Index Industry Name which used in IVV Message
    ''' </summary>
    ''' <remarks></remarks>
    Enum SET_IVV
        [IndustryValues]
        [Date]
        [Time]
        ' Names that 056 (TorneRel.Windows.Forms.StockChart) uses
        FIELD_msg = IndustryValues
        FIELD_date = [Date]
        FIELD_time = [Time]
        ' Names used by 069 clsIpdamons (the Excel RTD feed)
        ACCVAL = IndustryValues
        CUMM_VALUE = IndustryValues
    End Enum

    ''' <summary>
    ''' Returns Security Name which used in LE Message, example "BIS"
    ''' </summary>
    ''' <remarks></remarks>
    Enum SET_LE
        ''' <summary>
        ''' Each value is the field's position in the ";"-separated payload. Inserting or reordering
        ''' members shifts every later field, including which ones GetValue scales and the order
        ''' GetUpdateMsgVolume writes them.
        ''' </summary>
        [Share]
        [ExcPrice]
        [AccVolume]
        [Highest]
        [Lowest]
        [ExcVolume]
        [Timestamp]
        [AccValue]
        [Open]
        [Prev]
        [Change]
        [PChange]
        [PMkt]
        [Secnum]
        [CompVol]
        [AvgVol5]
        [PointChgSET]
        [AvgVal5]
        [Side]
        [AccBuyVol]
        [AccSellVol]
        [AccBuyVal]
        [AccSellVal]
        [AvgPrice]
        [OpenPrice1]
        [OpenVolume1]
        [OpenPrice2]
        [OpenVolume2]
        [CloseVolume]
        [High52W]
        [Low52W]
        [AvgVol3]
        [AvgVal3]
        [MarketCode]
        [Status]
        [TimestampNight]
        [OpenPrice0]
        [OpenVolume0]
        ' Other names used by 024
        [LastDealPrice] = ExcPrice
        [PrevPrice] = Prev
        ' Other names used by 058
        [SymbolID] = Share
        [pricechange] = PChange
        [Shortname] = Share
        [LastPrice] = ExcPrice
        [PercentChg] = PChange
        [Time] = Timestamp
        [PreviousClose] = Prev
        [Open0] = OpenPrice0
        [Open1] = OpenPrice1
        [Open2] = OpenPrice2
        [OpenVol0] = OpenVolume0
        [OpenVol1] = OpenVolume1
        [OpenVol2] = OpenVolume2
        ' Names used by 048 PriceSETAdvance (with Symbol below)
        [StockLastSalePrice] = ExcPrice
        [StockPriceChange] = Change
        [PercentageChange] = PChange
        [StockMarketOpenPrice] = Open
        [StockHighestSalePrice] = Highest
        [StockLowestSalePrice] = Lowest
        [StockMarketClosePrice] = Prev
        [StockVolumeOfBuyQuote] = AccBuyVol
        [StockVolumeOfSellQuote] = AccSellVol
        [StockTotalTradeValue] = AccValue
        [StockTotalTradeVolume] = AccVolume
        [Percentage1] = PMkt
        [Percentage2] = CompVol
        [StockLastSaleTime] = Timestamp
        [ImpactCost] = PointChgSET
        ' Names that 056 (TorneRel.Windows.Forms.StockChart) uses
        FIELD_symbol = [Share]
        FIELD_lprice = ExcPrice
        LP = ExcPrice
        FIELD_vol = ExcVolume
        FIELD_accvol = AccVolume
        FIELD_accval = AccValue
        FIELD_high = Highest
        FIELD_low = Lowest
        FIELD_oprice = [Open]
        FIELD_time = [Timestamp]
        FIELD_change = Change
        SET_CHG = Change
        FIELD_pchange = PChange
        SET_PCHG = PChange
        FIELD_side = [Side]
        ' Names used by 012 ImpactStock, 049 PriceSetMultiPage, 060 Tickers and 067 prjPriceHL (their
        ' Symbol, Last, Chg, PChg, HIGH and LOW stand with 019's and 055's)
        Symbol_0 = Share
        Sym = Share
        Last_1 = ExcPrice
        Volume_2 = AccVolume
        AccVol = AccVolume
        Acc_Vol = ExcVolume  ' 060's ticker: the trade's volume, each row a trade
        High_3 = Highest
        Low_4 = Lowest
        Trade_Time = Timestamp
        Value_7 = AccValue
        AccVal = AccValue
        Open_8 = Open
        Prev_9 = Prev
        PrevCp = Prev
        Closed_Price = Prev
        Chg_10 = Change
        Percent_12 = PMkt
        Impact_16 = PointChgSET
        Buy_Sell = Side
        ' Name used by 001 AccumulateNvdrRanking (with Symbol and Last)
        LASTQTY = ExcVolume
        ' Name used by 002 ComparativeRelativeStrength
        BBYPRC = ExcPrice
        ' Names used by 020 prjMostActiveByPeriod
        LE_SYMBOL = Share
        LE_LAST = ExcPrice
        LE_PREVIOUS_CLOSE = Prev
        LE_CHANGE = Change
        LE_VOLUME = ExcVolume
        ' Names used by 019 prjRanking
        CHG = Change
        PCHG = PChange
        VOL = AccVolume
        VAL = AccValue
        VOLUME = AccVolume
        VALUE = AccValue
        PERCENT_MKT = PMkt
        EOD = PMkt
        HIGH = Highest
        LOW = Lowest
        HIGH_PRICE = Highest
        LOW_PRICE = Lowest
        OPEN_PRICE = Open
        PREV_CLOSE = Prev
        AvgValue5 = AvgVal5
        AVERAGE_VAL_5 = AvgVal5
        IMPACT = PointChgSET
        SET_LE = ExcPrice
        ' Other names used by 054, 061, 066 (with CHG, PCHG, AccVol, AccVal above and Symbol, Last below)
        TradeVol = AccVolume
        Prior = Prev
        TVOLMA1M = AvgVal5
        BuyVol = AccBuyVol
        SellVol = AccSellVol
        PCMPR = CompVol
        ' 055 ScanTopFundamental
        Symbol = Share
        Last = ExcPrice
        Chge = Change
        Previous = Prev
        ' Names used by 009 BetaView, 037 BetaViewBySector and 041 FuturesAnalysis
        [IndexValue] = ExcPrice
        ' Other names of 004 AlertSettings and 031 TradeLog
        SideOfTrade = Side
        ' Name used by 026 prjPortfolioSet
        YesterdayClsPrice = Prev
        ' Names used by 069 clsIpdamons (the Excel RTD feed)
        BUY_VOL = AccBuyVol
        SELL_VOL = AccSellVol
        PCT_CHANGE = PChange
    End Enum

    ''' <summary>
    ''' Returns Security Name which used in SS Message
    ''' </summary>
    ''' <remarks></remarks>
    Enum SET_SS
        [Secnum]
        [IndusNum]
        [SectorNum]
        [SubSectorNum]
        [HaltFlag]
        [SysCtrlCode]
        [Stabilization]
        [Suspension]
        [Delist]
        [ClientID]
        [Ceiling]
        [Floor]
        [SecType]
        [PriorClosePrice]
        [IPOPrice]
        [Split]
        [Benefit]
        [Meeting]
        [Notice]
        [BoardLot]
        [OtherFlag]
        [NPGFlag]
        [NetSettleMarginProhibitFlag]
        [FullHalt]
        [Expired]
        [OrderBookState]
        ' Other names used by 024
        [Symbol] = Secnum
        [StateCode] = OrderBookState
        ' Other names used by 058
        [IpoFlag] = IPOPrice
        [C_IE_Flag] = Suspension
        [Caf_Cash_flag] = Notice
        [Market] = Meeting
        [OptionFlag] = Benefit
        [C_Delta_Flag] = Split
        [AltFlag] = HaltFlag
        [FutureFlag] = Delist
        [TradingPhase] = SysCtrlCode
        [Match_Status] = OrderBookState
        [C_Reset_line] = Ceiling
        [F_Reset_Line] = Floor
        ' Other names used by 059
        [IPO] = IPOPrice
        [SpecialStatus] = Suspension
        [Other] = Notice
        [OrderBookType] = Meeting
        [Precaution] = Benefit
        [ETFName] = Split
        [Halt] = HaltFlag
        [NVDR] = Delist
        [STWarning] = SysCtrlCode
        [OrderBookStateCode] = OrderBookState
        ' Names used by 048 PriceSETAdvance
        [InitialPublicOffer] = IPOPrice
        [Forceatc] = Suspension
        [BestBidAskflags] = Notice
        [StopOrderMarketStatus] = Meeting
        [StopOrderType] = Benefit
        [StopOrderSplit] = Split
        [TradingFlag] = HaltFlag
        [OddlotMarketStatus] = OtherFlag
        [Oddlot] = Stabilization
        ' Names used by 012 ImpactStock, 049 PriceSetMultiPage and 067 prjPriceHL
        QU_0 = Secnum
        SYM = Secnum
        Ceil_10 = Ceiling
        Ceil = Ceiling
        Floor_11 = Floor
        ' Names used by 026 prjPortfolioSet
        CeilingPrice = Ceiling
        FloorPrice = Floor
    End Enum

    ''' <summary>
    ''' Returns Security Name which used in SU Message
    ''' </summary>
    ''' <remarks></remarks>
    Enum SET_SU
        [Secnum]
        [SecNumNew]
        [Industry]
        [Sector]
        [SubSector]
        [StockName]
        [ShareType]
        [Ceiling]
        [Floor]
        [Excprice]
        [MarketID]
        [OptionsType]
        [Filler]
        [OtherFlag]
        [ShareName]
        [Stabilization]
        [Suspension]
        [Delist]
        [HaltFlag]
        [Split]
        [Benefit]
        [Meeting]
        [Notice]
        [ClientID]
        [ParValue]
        [SDCFlag]
        [PriorClosePrice]
        [PriorCloseDate]
        [OpenPrice]
        [HighestPrice]
        [LowestPrice]
        [TotalShare]
        [TotalValues]
        [BoardLot]
        [OtherHaltFlag]
        [IPOPrice]
        [NPGFlag]
        [NetSettleMarginProhibitFlag]
        [LastTradeDay]
        [LastUpdated]
        [FullHalt]
        [Expired]

    End Enum

    ''' <summary>
    ''' Returns Security Name which used in AP Message
    ''' </summary>
    ''' <remarks></remarks>
    Enum SET_AP
        [Secnum]
        [AVGPrice]
        [Timestamp]
        ' Other names used by 058
        [Average] = AVGPrice
        ' Names used by 048 PriceSETAdvance
        [StockVolumeWeightedAveragePrice] = AVGPrice
        ' Names used by 069 clsIpdamons (the Excel RTD feed)
        ACCVAL = AVGPrice
    End Enum

    ''' <summary>
    ''' Returns Security Name which used in DC Message, example "SET"
    ''' </summary>
    ''' <remarks></remarks>
    Enum SET_DC
        [ConfirmNum]
        [Secnum]
        [Volume]
        [Price]
        [Board]
        [Timestamp]
        ' Other names used by 058
        [Side] = Board
        ' Other names used by 059
        [Vol] = Volume
        ' Names used by 048 PriceSETAdvance
        [BuySell] = Board
    End Enum

    ''' <summary>
    ''' Returns Security Name which used in SC Message,  "MOD"
    ''' </summary>
    ''' <remarks></remarks>
    Enum SET_SC
        [SystemControlCode]
        [Timestamp]
        [MarketCode]
        ' Other names used by 024
        [SC] = SystemControlCode
        [mktstatus] = SystemControlCode
        ' Other names used by 058
        [State] = SystemControlCode
        ' Other names used by 059
        [StockMarketStatus] = SystemControlCode
        ' Names used by 048 PriceSETAdvance
        [Symbol] = SystemControlCode
        ' Name used by 049 PriceSetMultiPage
    End Enum

    ''' <summary>
    ''' Returns Security Name which used in SR Message, example "CPALL"
    ''' </summary>
    ''' <remarks></remarks>
    Enum SET_SR
        [Secnum]
        [MDeal]
        [MAccVolume]
        [MAccValue]
        [BDeal]
        [BAccVolume]
        [BAccValue]
        [ODeal]
        [OAccVolume]
        [OAccValue]
        [LastUpdated]
    End Enum

    ''' <summary>
    ''' Returns Security Name which used in TPS Message, example "HUMAN"
    ''' </summary>
    ''' <remarks></remarks>
    Enum SET_TPS
        [Share]
        [Price1]
        [LotVol1]
        [Price2]
        [LotVol2]
        [Price3]
        [LotVol3]
        [Secnum]
        [Timestamp]
        [Price4]
        [LotVol4]
        [Price5]
        [LotVol5]
        [Price6]
        [LotVol6]
        [Price7]
        [LotVol7]
        [Price8]
        [LotVol8]
        [Price9]
        [LotVol9]
        [Price10]
        [LotVol10]
        ' Other names used by 024
        [Symbol] = Share
        [TimeOfServer] = Timestamp
        [Off1] = Price1
        [OffVol1] = LotVol1
        [Off2] = Price2
        [OffVol2] = LotVol2
        [Off3] = Price3
        [OffVol3] = LotVol3
        [Off4] = Price4
        [OffVol4] = LotVol4
        [Off5] = Price5
        [OffVol5] = LotVol5
        [Off6] = Price6
        [OffVol6] = LotVol6
        [Off7] = Price7
        [OffVol7] = LotVol7
        [Off8] = Price8
        [OffVol8] = LotVol8
        [Off9] = Price9
        [OffVol9] = LotVol9
        [Off10] = Price10
        [OffVol10] = LotVol10
        ' Other names used by 058
        [Shortname] = Share
        [Time] = Timestamp
        [Off_VOL1] = LotVol1
        [Off_VOL2] = LotVol2
        [Off_VOL3] = LotVol3
        [Off_VOL4] = LotVol4
        [Off_VOL5] = LotVol5
        ' Other names used by 059
        [Off1Vol] = LotVol1
        [Off2Vol] = LotVol2
        [Off3Vol] = LotVol3
        [Off4Vol] = LotVol4
        [Off5Vol] = LotVol5
        [Off6Vol] = LotVol6
        [Off7Vol] = LotVol7
        [Off8Vol] = LotVol8
        [Off9Vol] = LotVol9
        [Off10Vol] = LotVol10
        ' Names used by 048 PriceSETAdvance
        [InstrumentID] = Share
        [PriceIndicator] = Timestamp
        [Sell1] = Price1
        [Sell2] = Price2
        [Sell3] = Price3
        [Sell4] = Price4
        [Sell5] = Price5
        [Sell6] = Price6
        [Sell7] = Price7
        [Sell8] = Price8
        [Sell9] = Price9
        [Sell10] = Price10
        [SellQty1] = LotVol1
        [SellQty2] = LotVol2
        [SellQty3] = LotVol3
        [SellQty4] = LotVol4
        [SellQty5] = LotVol5
        [SellQty6] = LotVol6
        [SellQty7] = LotVol7
        [SellQty8] = LotVol8
        [SellQty9] = LotVol9
        [SellQty10] = LotVol10
        ' Names that 056 (TorneRel.Windows.Forms.StockChart) uses
        FIELD_symbol = [Share]
        FIELD_pri = Price1
        FIELD_vol = LotVol1
        ' Names used by 049 PriceSetMultiPage
        Vol = LotVol1
        ' Names used by 069 clsIpdamons (the Excel RTD feed)
        P1 = Price1
        V1 = LotVol1
        P2 = Price2
        V2 = LotVol2
        P3 = Price3
        V3 = LotVol3
        P4 = Price4
        V4 = LotVol4
        P5 = Price5
        V5 = LotVol5
    End Enum

    ''' <summary>
    ''' Returns Security Name which used in TPB Message, example "CPALL"
    ''' </summary>
    ''' <remarks></remarks>
    Enum SET_TPB
        [Share]
        [Price1]
        ''' <summary>
        ''' Only LotVol1 to LotVol3 of this enum are multiplied by Boardlot in GetValue.
        ''' </summary>
        [LotVol1]
        [Price2]
        [LotVol2]
        [Price3]
        [LotVol3]
        [Secnum]
        [Timestamp]
        [Price4]
        [LotVol4]
        [Price5]
        [LotVol5]
        [Price6]
        [LotVol6]
        [Price7]
        [LotVol7]
        [Price8]
        [LotVol8]
        [Price9]
        [LotVol9]
        [Price10]
        [LotVol10]
        ' Other names used by 024
        [Symbol] = Share
        [TimeOfServer] = Timestamp
        [Bid1] = Price1
        [BidVol1] = LotVol1
        [Bid2] = Price2
        [BidVol2] = LotVol2
        [Bid3] = Price3
        [BidVol3] = LotVol3
        [Bid4] = Price4
        [BidVol4] = LotVol4
        [Bid5] = Price5
        [BidVol5] = LotVol5
        [Bid6] = Price6
        [BidVol6] = LotVol6
        [Bid7] = Price7
        [BidVol7] = LotVol7
        [Bid8] = Price8
        [BidVol8] = LotVol8
        [Bid9] = Price9
        [BidVol9] = LotVol9
        [Bid10] = Price10
        [BidVol10] = LotVol10
        ' Other names used by 058
        [Shortname] = Share
        [Time] = Timestamp
        [Bid_VOL1] = LotVol1
        [Bid_VOL2] = LotVol2
        [Bid_VOL3] = LotVol3
        [Bid_VOL4] = LotVol4
        [Bid_VOL5] = LotVol5
        ' Other names used by 059
        [Bid1Vol] = LotVol1
        [Bid2Vol] = LotVol2
        [Bid3Vol] = LotVol3
        [Bid4Vol] = LotVol4
        [Bid5Vol] = LotVol5
        [Bid6Vol] = LotVol6
        [Bid7Vol] = LotVol7
        [Bid8Vol] = LotVol8
        [Bid9Vol] = LotVol9
        [Bid10Vol] = LotVol10
        ' Names used by 048 PriceSETAdvance
        [InstrumentID] = Share
        [PriceIndicator] = Timestamp
        [Buy1] = Price1
        [Buy2] = Price2
        [Buy3] = Price3
        [Buy4] = Price4
        [Buy5] = Price5
        [Buy6] = Price6
        [Buy7] = Price7
        [Buy8] = Price8
        [Buy9] = Price9
        [Buy10] = Price10
        [BuyQty1] = LotVol1
        [BuyQty2] = LotVol2
        [BuyQty3] = LotVol3
        [BuyQty4] = LotVol4
        [BuyQty5] = LotVol5
        [BuyQty6] = LotVol6
        [BuyQty7] = LotVol7
        [BuyQty8] = LotVol8
        [BuyQty9] = LotVol9
        [BuyQty10] = LotVol10
        ' Names that 056 (TorneRel.Windows.Forms.StockChart) uses
        FIELD_symbol = [Share]
        FIELD_pri = Price1
        FIELD_vol = LotVol1
        ' Names used by 049 PriceSetMultiPage
        Sym = Share
        Vol = LotVol1
        NBPrice = Price1
        OFPrice = Price1
        ' Names used by 069 clsIpdamons (the Excel RTD feed)
        P1 = Price1
        V1 = LotVol1
        P2 = Price2
        V2 = LotVol2
        P3 = Price3
        V3 = LotVol3
        P4 = Price4
        V4 = LotVol4
        P5 = Price5
        V5 = LotVol5
    End Enum

    Enum SET_PD
        [ConfirmNum]
        [Secnum]
        [Vol]
        [Price]
        [Board]
        [LastUpdated]
        ' Other names used by 058
        [Side] = Board
        [Volume] = Vol
        ' Names used by 048 PriceSETAdvance
        [BuySell] = Board
        ' Other names of 004 AlertSettings and 064 TradeReportSummary
        LD_TYPE = Board
        TIMESTAMP = LastUpdated
        LAST_DPRICE = Price
        PDVALUE = Vol
        SymbolKey = Board
        ConfirmNo = ConfirmNum
    End Enum

    Enum SET_LO
        [ConfirmNum]
        [Secnum]
        [OddLotVol]
        [Price]
        [RefNum]
        [LastUpdated]
    End Enum

    Enum SET_OS
        [Secnum]
        [Price]
    End Enum

    Enum SET_PO
        [Secnum]
        [Price]
        [LastUpdated]
        [Flag]
        [Prev]
        [HighPO]
        [LowPO]
        [PChg]
        [POVol]
        ' Other names used by 058
        [BasePrice] = Prev
        [Vol] = POVol
        ' Other names used by 059
        [PO] = Price
        [RcvTime] = LastUpdated
        ' Names used by 048 PriceSETAdvance
        [TimeOfPrice] = LastUpdated
        [StockPriceIndicative] = Price
        [BuySell] = POVol
        [MarketStockPreviousClosingPrice] = Prev
        ' Names used by 049 PriceSetMultiPage (Time stands with 019's)
        PRIOR = Prev
        ' Names used by 019 prjRanking
        FIELD0 = Secnum
        PoPrice = Price
        Time = LastUpdated
        FIELD4 = Prev
        HIGH = HighPO
        LOW = LowPO
        Density = PChg

        ' Names used by 069 clsIpdamons (the Excel RTD feed)

        POC_PRICE = Price

        POC_TIME = LastUpdated

        POC_VOL = POVol
    End Enum


    Enum SET_TP

        [SecID]
        [Share]
        [Side]
        [Level]
        [Price]
        [Volume]
        [NumberOfOrder]
    End Enum

    ''' <summary>
    ''' Returns Security Name which used in 21 Message, example "EB10102F "
    ''' </summary>
    ''' <remarks></remarks>
    Enum BOND_21
        [Secnum]
        [Volume]
        [Price]
        [Yield]
        [Firm]
        [TraderID]
        [Side]
        [Board]
        [Timestamp]
        [AddCancelFlag]
        [TelNO]

    End Enum


    ''' <summary>
    ''' Returns Security Name which used in 22 Message, example "EB10102F 
    ''' </summary>
    ''' <remarks></remarks>
    Enum BOND_22
        [Secnum]
        [AvgPrice]
        [Timestamp]

    End Enum

    ''' <summary>
    ''' Returns Security Name which used in 25 Message, example "EB10102F 
    ''' </summary>
    ''' <remarks></remarks>
    Enum BOND_25
        [ReferenceNo]
        [Timestamp]

    End Enum


    ''' <summary>
    '''  Returns Security Name which used in 26 Message, example "EB10102F 
    ''' </summary>
    ''' <remarks></remarks>
    Enum BOND_26
        [ConfirmNum]
        [Secnum]
        [Volume]
        [Price]
        [Yield]
        [Board]
        [Timestamp]

    End Enum

    ''' <summary>
    ''' Returns Index Name which used in  Message, example "SET" 
    ''' </summary>
    ''' <remarks></remarks>
    Enum BOND_28
        [Index]
        [TotTrades]
        [TotSharesTraded]
        [TotValueTraded]
        [UpVol]
        [DownVol]
        [NoChgVol]
        [Advances]
        [Declines]
        [NoChg]
        [IdxSET50]
        [MarketID]
        [Filler]
        [IdxTime]
    End Enum

    ''' <summary>
    '''  Returns Security Name which used in 29 Message, example "EB10102F 
    ''' </summary>
    ''' <remarks></remarks>
    Enum BOND_29
        [ConfirmNum]
        [Secnum]
        [OddLotVol]
        [Price]
        [Yield]
        [RefNum]
        [Timestamp]

    End Enum


    ''' <summary>
    '''  Returns Security Name which used in 2E Message, example "EB10102F 
    ''' </summary>
    ''' <remarks></remarks>
    Enum BOND_2E
        [Secnum]
        [OddLotVol]
        [Price]
        [Yield]
        [Side]
        [RefNum]
        [Timestamp]

    End Enum


    ''' <summary>
    '''  Returns Security Name which used in 2F Message, example "EB10102F 
    ''' </summary>
    ''' <remarks></remarks>
    Enum BOND_2F
        [Secnum]
        [Price]
        [Yield]
        [Timestamp]

    End Enum
    ''' <summary>
    '''  Returns Security Name which used in 2G Message, example "EB10102F 
    ''' </summary>
    ''' <remarks></remarks>
    Enum BOND_2G
        [ConfirmNum]
        [Secnum]
        [Volume]
        [Price]
        [Yield]
        [Board]
        [Timestamp]

    End Enum

    ''' <summary>
    '''  Returns Security Name which used in 2H Message, example "EB10102F 
    ''' </summary>
    ''' <remarks></remarks>
    Enum BOND_2H
        [Secnum]
        [POPrice]
        [Yield]
        [Timestamp]

    End Enum

    ''' <summary>
    '''  Returns Security Name which used in 2I Message, example "EB10102F 
    ''' </summary>
    ''' <remarks></remarks>
    Enum BOND_2I
        [SysControlCode]
        [Timestamp]

    End Enum

    ''' <summary>
    '''  Returns Security Name which used in 2K Message, example "EB10102F 
    ''' </summary>
    ''' <remarks></remarks>
    Enum BOND_2K
        [Secnum]
        [MDeal]
        [MAccVolume]
        [MAccValue]
        [BDeal]
        [BAccVolume]
        [BAccValue]
        [ODeal]
        [OAccVolume]
        [OAccValue]
        [Timestamp]

    End Enum

    ''' <summary>
    '''  Returns Security Name which used in 2L Message, example "EB10102F 
    ''' </summary>
    ''' <remarks></remarks>
    Enum BOND_2L
        [Secnum]
        [IndusNum]
        [SectorNum]
        [SubSectorNum]
        [HaltResumeFlag]
        [SysCtrlCode]
        [Designated]
        [Suspension]
        [Delist]
        [ClientID]
        [Ceiling]
        [Floor]
        [SecType]
        [PriorClosePRice]
        [YieldPriorClosePrice]
        [Split]
        [Benefit]
        [Meeting]
        [Notice]
        [BoardLot]
        [OtherHaltFlag]
        [Timestamp]

    End Enum

    ''' <summary>
    '''  Returns Security Name which used in 2M Message, example "EB10102F 
    ''' </summary>
    ''' <remarks></remarks>
    Enum BOND_2M
        [Secnum]
        [SecNumNew]
        [Industry]
        [Sector]
        [SubSector]
        [Share]
        [ShareType]
        [Ceiling]
        [Floor]
        [LastSalePrice]
        [MarketID]
        [OptionType]
        [Filler]
        [OtherFlag]
        [ShareName]
        [Designated]
        [Suspension]
        [Delist]
        [HaltResumeFlag]
        [Split]
        [Benefit]
        [Meeting]
        [Notice]
        [ClientID]
        [ParValue]
        [SDCFlag]
        [PriorClosePrice]
        [PriorCloseDate]
        [OpenPrice]
        [HighestPrice]
        [LowestPrice]
        [TotalShareTraded]
        [TotalValuesTraded]
        [BoardLot]
        [OtherHaltFlag]
        [Timestamp]

    End Enum

    ''' <summary>
    '''  Returns Security Name which used in 2N Message, example "EB10102F 
    ''' </summary>
    ''' <remarks></remarks>
    Enum BOND_2N
        [SHare]
        [YieldLastSalePrice]
        [YieldPriorClosePrice]
        [PriorCloseDate]
        [YieldOpenPrice]
        [YieldHighestPrice]
        [YieldLowestPrice]
        [CurrentPar]
        [AccruedInterest]
        [Timestamp]

    End Enum

    ''' <summary>
    '''  Returns Security Name which used in 2P Message, example "EB10102F 
    ''' </summary>
    ''' <remarks></remarks>
    Enum BOND_2P
        [Share]
        [Side]
        [Price1]
        [YieldPrice1]
        [LotVol1]
        [Price2]
        [YieldPrice2]
        [LotVol2]
        [Price3]
        [YieldPrice3]
        [LotVol3]
        [Secnum]
        [Timestamp]

    End Enum

    ''' <summary>
    '''  Returns Security Name which used in 2S Message, example "EB10102F 
    ''' </summary>
    ''' <remarks></remarks>
    Enum BOND_2S
        [Secnum]
        [Share]
        [Excprice]
        [YieldExcprice]
        [AccVol]
        [AccVal]
        [Highest]
        [YieldHighest]
        [Lowest]
        [YieldLowest]
        [ExcVolume]
        [Change]
        [PChg]
        [LastUpdated]

    End Enum

    Enum TFEX_36
        [Symbol]
        [Timestamp]
        [Price]
        [Volume]
        [Type]
        ' Other names used by 058
        [vol] = Volume
        ' Other names used by 059
        [QUANTITY] = Volume
        ' Names used by 048 PriceSETAdvance
        [BlockTradeVol] = Volume
        ' Other names of 018 BlockTradeSummary
        BLKTRD_DEAL_SYMBOL = Symbol
        BLKTRD_DEAL_TIME = Timestamp
        BLKTRD_DEAL_PRICE = Price
        BLKTRD_DEAL_VOLUME = Volume
    End Enum
    Enum TFEX_37
        [InstrumentClassID]
        [OpenInterest]
        [Timestamp]
    End Enum
    Enum TFEX_38
        [InstrumentClassID]
        [Timestamp]
        [TotalDeal]
        [TotalVolume]
        ' Names used by 069 clsIpdamons (the Excel RTD feed)
        SYMBOL = InstrumentClassID
        CON_TIME = Timestamp
        CON_VOLUME = TotalVolume
    End Enum
    Enum TFEX_3C
        [Symbol]
        [MarketCode]
        [InstrumentTypeID]
        [Underlying]
        [ExpiredMonth]
        [ExpiredYear]
        [PriceDecimal]
        [Itemnumber]
        [Series1]
        [Series2]
        [TimeStamp]
    End Enum

    Enum TFEX_3G
        [Symbol]
        [Timestamp]
        [Price]
        [Volume]
        ' Other names used by 058
        [vol] = Volume
        ' Other names used by 059
        [QUANTITY] = Volume
        ' Names used by 048 PriceSETAdvance
        [BlockTradeVol] = Volume
        ' Other names of 018 BlockTradeSummary and 004 AlertSettings
        BLKTRD_DEAL_SYMBOL = Symbol
        BLKTRD_DEAL_TIME = Timestamp
        BLKTRD_DEAL_PRICE = Price
        BLKTRD_DEAL_VOLUME = Volume
        LAST = Price
    End Enum
    Enum TFEX_3H
        [Symbol]
        [Price]
        [Timestamp]
        ' Other names used by 058
        [PO] = Price
        [Time] = Timestamp
        ' Other names used by 059
        [POFIELD] = Price
        ' Names used by 048 PriceSETAdvance
        [IndicativePrice] = Price
        ' Names used by 050 PriceTfexMultiPages
        MaxPOTime = Timestamp
        ' Names used by 069 clsIpdamons (the Excel RTD feed)
        VP = Price
    End Enum
    Enum TFEX_3I
        [MarketCode]
        [MarketStatus]
        [Timestamp]
        ' Names used by 069 clsIpdamons (the Excel RTD feed)
        MARKETID = MarketCode
    End Enum

    Enum TFEX_3M
        [Symbol]
        [SeriesName]
        [MarketCode]
        [InstrumentGroupType]
        [InstrumentTypeID]
        [InstrumentClassID]
        [Underlying]
        [Filler]
        [Filler2]
        [ExpiredMonth]
        [ExpiredYear]
        [FirstTradingDate]
        [LastTradingDate]
        [ContractSize]
        [Multiplier]
        [Status]
        [CurrencyType]
        [PriceDecimal]
        [Timestamp]
        ' Other names used by 059
        [MARKETSTATUS] = Status
    End Enum
    Enum TFEX_3N
        [Symbol]
        [PriorClose]
        [PriorSettle]
        [OpenPrice]
        [High]
        [Low]
        [ClosePrice]
        [Settle]
        [TotalDeal]
        [TotalVolume]
        [TotalValue]
        [OpenInterest]
        [Timestampe]
        [SettlePriceType]
        [TradingDate]
        [Ceiling]
        [Floor]
        [Status3N]
        ' Other names used by 068
        [UnderlyingSymbolSeries] = Symbol
        [UnderlyingSettlementPrice] = Settle
        [UnderlyingSessionId] = SettlePriceType
        [UnderlyingNearTermStrikePrice] = Ceiling
        [UnderlyingNearTermStrikePrice1] = Floor
        ' Other names used by 024
        [Reference] = PriorSettle
        ' Other names used by 058
        [ChangeType] = SettlePriceType
        [Last] = Settle
        [OpenInt] = OpenInterest
        ' Other names used by 059
        [SPECTYPE] = SettlePriceType
        ' Names used by 048 PriceSETAdvance
        [OpenIntrest] = OpenInterest
        [ContractStatus] = Status3N
        ' Names that 056 (TorneRel.Windows.Forms.StockChart) uses
        FIELD_date = TradingDate
        FIELD_ID = [Symbol]
        FIELD_S = Settle
        FIELD_IP = OpenInterest
        FIELD_time = Timestampe
        ' Names used by 050 PriceTfexMultiPages
        OInt = OpenInterest
        SymbolStatus = Status3N
        ' Names used by 019 prjRanking
        PrevSellPrice = PriorSettle
        PriceChg = Settle
        DayVolume = TotalVolume
        OpenInterestVol = OpenInterest
        TradingSign = SettlePriceType
        CeilingPrice = Ceiling
        FloorPrice = Floor
        ' Names used by 041 FuturesAnalysis
        [MaxLimit] = Ceiling
        [MinLimit] = Floor
        ' Other names of 031 TradeLog
        Chartist = Ceiling
        Chartose = Floor
        ' Names used by 069 clsIpdamons (the Excel RTD feed)
        TOTAL = TotalVolume
        ASK = ClosePrice
        BID = PriorClose
        VOLUME = OpenInterest
    End Enum
    Enum TFEX_3P
        [Symbol]
        [Side]
        [Price1]
        [Volume1]
        [Price2]
        [Volume2]
        [Price3]
        [Volume3]
        [Timestamp]
        [Price4]
        [Volume4]
        [Price5]
        [Volume5]
        ' Other names used by 068
        [UnderlyingSymbolSeries] = Symbol
        [Price] = Price1
        [Quantity] = Volume1
        [Time] = Timestamp
        ' Other names used by 024
        [BidOff] = Side
        [TimeOfServer] = Timestamp
        [BidPri1] = Price1
        [BidVol1] = Volume1
        [OffPri1] = Price1
        [OffVol1] = Volume1
        [BidPri2] = Price2
        [BidVol2] = Volume2
        [OffPri2] = Price2
        [OffVol2] = Volume2
        [BidPri3] = Price3
        [BidVol3] = Volume3
        [OffPri3] = Price3
        [OffVol3] = Volume3
        [BidPri4] = Price4
        [BidVol4] = Volume4
        [OffPri4] = Price4
        [OffVol4] = Volume4
        [BidPri5] = Price5
        [BidVol5] = Volume5
        [OffPri5] = Price5
        [OffVol5] = Volume5
        ' Other names used by 058
        [OfferBid] = Side
        [Vol1] = Volume1
        [Vol2] = Volume2
        [Vol3] = Volume3
        [Vol4] = Volume4
        [Vol5] = Volume5
        ' Names that 056 (TorneRel.Windows.Forms.StockChart) uses
        FIELD_ID = [Symbol]
        FIELD_SB = [Side]
        FIELD_P = Price1
        FIELD_V = Volume1
        ' Names used by 050 PriceTfexMultiPages
        BidOffVol = Volume1
        BestBidOffer = Price1
        ' Names used by 069 clsIpdamons (the Excel RTD feed)
        BASE_ASK_INDEX = Side
        P1 = Price1
        V1 = Volume1
        P2 = Price2
        V2 = Volume2
        P3 = Price3
        V3 = Volume3
        P4 = Price4
        V4 = Volume4
        P5 = Price5
        V5 = Volume5
    End Enum
    Enum TFEX_3Q
        [Symbol]
        [Side]
        [Price1]
        [Volume1]
        [Price2]
        [Volume2]
        [Price3]
        [Volume3]
        [Price4]
        [Volume4]
        [Price5]
        [Volume5]
        [TimeStamp]
        ' Other names used by 023
        [Offer_Bid_Side] = Side
        [Time] = TimeStamp
        [Bid_Volume1] = Volume1
        [Bid_Volume2] = Volume2
        [Bid_Volume3] = Volume3
        [Bid_Volume4] = Volume4
        [Bid_Volume5] = Volume5
        [Bid_Price1] = Price1
        [Bid_Price2] = Price2
        [Bid_Price3] = Price3
        [Bid_Price4] = Price4
        [Bid_Price5] = Price5
    End Enum
    Enum TFEX_3S
        [Symbol]
        [Timestamp]
        [OpenPrice]
        [High]
        [Low]
        [Last]
        [LastVolume]
        [LastValue]
        [AccumVolume]
        [AccumValue]
        [Change]
        [Side]
        [BuyVol]
        [SellVol]
        [BuyValue]
        [SellValue]
        [Avg]
        ' Other names used by 068
        [UnderlyingSymbolSeries] = Symbol
        [LastPrice] = Last
        [NetChange] = Change
        [AccVolume] = AccumVolume
        ' Other names used by 058
        [AccVal] = AccumValue
        [AccVol] = AccumVolume
        [Chg] = Change
        [Open] = OpenPrice
        [Time] = Timestamp
        ' Other names used by 059
        [HI] = High
        [VALUE] = AccumValue
        [VOLUME] = AccumVolume
        ' Names that 056 (TorneRel.Windows.Forms.StockChart) uses
        FIELD_ID = [Symbol]
        FIELD_S = [Last]
        FIELD_VOL = LastVolume
        FIELD_ACCVOL = AccumVolume
        FIELD_VAL = AccumValue
        FIELD_BVR = LastValue
        FIELD_DATE = [Timestamp]
        FIELD_SB = [Side]
        ' Names used by 050 PriceTfexMultiPages and 060 Tickers
        Accu_Value = AccumValue
        Trade_Time = Timestamp
        Buy_Sell = Side
        Trade_Vol = LastVolume
        Last_Price = Last
        ' Names used by 019 prjRanking
        LastTradePrice = Last
        PriceChg = Change
        HighPrice = High
        LowPrice = Low
        OpenIntVol = AccumVolume
        TradingValue = AccumValue
        ' Names used by 041 FuturesAnalysis and 046 PortfolioTFEX
        [AccSameMonVol] = AccumVolume
        ' Other names of 004 AlertSettings and 031 TradeLog
        [DateTime] = Timestamp
        Price = Last
        ' Names used by 069 clsIpdamons (the Excel RTD feed)
        SESSION_OPEN = OpenPrice
        SESSION_HIGH = High
        SESSION_LOW = Low
        BUY_VOL = BuyVol
        SELL_VOL = SellVol
        Open_Interest = AccumVolume
        MULTIPLIER = Change
    End Enum
    Enum TFEX_3X
        [Symbol]
        [MsrketID]
        [InstrumentGroupTypeID]
        [InstrumentTypeID]
        [InstrumentClassID]
        [UnderlyingID]
        [OptionType]
        [StrikePrice]
        [ExpiredDate]
        [FirstDayTrade]
        [FirstTimeTrade]
        [LastDayTrade]
        [LastTimeTrade]
        [PriceQuotationFact]
        [Status]
        [Currency]
        [PriceDecimal]
        [MarketListID]
        [SegmentID]
        [UpperpriceLimit]
        [LowerpriceLimit]
        [Beneficialsigns]
        [IsnewSeries]
        [Referenceprice]
        [Contractsize]
        [SendDate]
        ' Other names used by 023
        [Series1_Status] = Status
        ' Other names used by 068
        [UnderlyingSymbolSeries] = Symbol
        [NearTermStrikePrice] = UpperpriceLimit
        [NearTermStrikePrice1] = LowerpriceLimit
        ' Other names used by 024
        [Ceiling] = UpperpriceLimit
        [Floor] = LowerpriceLimit
        ' Other names used by 059
        [MARKETSTATUS] = Status
        ' Names used by 019 prjRanking
        CeilingPrice = UpperpriceLimit
        FloorPrice = LowerpriceLimit
        ' Names used by 041 FuturesAnalysis and 046 PortfolioTFEX
        [percentCeiling] = UpperpriceLimit
        [percentFloor] = LowerpriceLimit
        ' Other names of 031 TradeLog
        Chartist = UpperpriceLimit
        Chartose = LowerpriceLimit
    End Enum

    Enum TFEX_5P
        [Symbol]
        [Side]
        [Level]
        [Price]
        [Volume]
        [NumberOfOrder]
    End Enum
    ''' <summary>
    ''' Returns Security Name which used in News message, example "EB10102F "
    ''' </summary>
    ''' <remarks></remarks>

    Enum NEWS_NH
        [Security]
        [Title]
        [PostDate]
        [NewsID]
        [SourceID]
        [CategoryID]
        [Sector]
        [Language]
        [Status]
        [StaffID]
        [NewsOption]
        [IRShow]
        [UserID]
        [Alert]
        [ServiceID]
        [PostTo]
        [efinColumnFile]
        ' Other names of 045 NewsBar, 011 NewsBCS and 004 AlertSettings
        Editor = SourceID
        SymbolList = Security
        Headline = Title
        Category = CategoryID
        SubTypeNews = NewsID
        Time = PostDate
        ByteContent = Language
        NewsCode = NewsOption
        news_time = PostDate
        head_line = Title
        service_id = PostTo
        id = NewsID
        lang = Language
        service_symbol = ServiceID
        KEY = SourceID
        SYMBOL = Security
        SUMMARY = Language
        ' Names that 056 (TorneRel.Windows.Forms.StockChart) uses
        FIELD_context = NewsOption
    End Enum

    Enum FOREIGN_FRIDX
        [Symbol]
        [Prev]
        [OpenPrice]
        [High]
        [Low]
        [Trade]
        [Chg]
        [PChg]
        [Time]
        [DateTime]
        ' Names that 056 (TorneRel.Windows.Forms.StockChart) uses
        FIELD_S = [Symbol]
        FIELD_M = Trade
        FIELD_time2 = [Time]
        ' Names used by 067 prjPriceHL
        SYM = Symbol
        OPEN = OpenPrice
        LAST = Trade

        ' Names used by 069 clsIpdamons (the Excel RTD feed)

        SECURITY_ID = Symbol

        PREVIOUS = Prev

        CLOSE = Trade

        CHANGE = Chg

        CHANGE_PERCENT = PChg

        EVENING = DateTime
    End Enum
    Enum FOREIGN_FOREX
        [Symbol]
        [Prev]
        [OpenPrice]
        [High]
        [Low]
        [Trade]
        [Chg]
        [PChg]
        [Time]
        [DateTime]
        ' Names that 056 (TorneRel.Windows.Forms.StockChart) uses
        FIELD_C = [Symbol]
        FIELD_A = Trade
        FIELD_time = [Time]
        ' Names used by 067 prjPriceHL
        SYM = Symbol
        OPEN = OpenPrice
        LAST = Trade
        ' Names used by 069 clsIpdamons (the Excel RTD feed)
        SECURITY_ID = Symbol
        PREVIOUS = Prev
        CLOSE = Trade
        CHANGE = Chg
        CHANGE_PERCENT = PChg
        EVENING = DateTime
    End Enum
    Enum FOREIGN_COMMOD
        [Symbol]
        [Prev]
        [OpenPrice]
        [High]
        [Low]
        [Trade]
        [Chg]
        [PChg]
        [Time]
        [DateTime]
        ' Other names used by 058
        [Commodity] = Symbol
        [LastPrice] = Trade
        [PreviousClose] = Prev
        [PriceChg] = PChg
        ' Other names used by 059
        [LAST] = Trade
        [PRIOR] = Prev
        ' Names that 056 (TorneRel.Windows.Forms.StockChart) uses
        FIELD_DS = [Symbol]
        FIELD_CP = Trade
        FIELD_time = [Time]
        ' Names used by 067 prjPriceHL
        SYM = Symbol
        OPEN = OpenPrice
        ' Names used by 069 clsIpdamons (the Excel RTD feed)
        SECURITY_ID = Symbol
        PREVIOUS = Prev
        CLOSE = Trade
        CHANGE = Chg
        CHANGE_PERCENT = PChg
        EVENING = DateTime
    End Enum

    ''' <summary>
    ''' Returns Security Name which used on AP Message
    ''' </summary>
    ''' <remarks></remarks>

    Enum AFET_AP
        [SecurityName]
        [AveragePrice]
        [Timestamp]

    End Enum

    ''' <summary>
    ''' Returns Security Name which used on LE Message
    ''' </summary>
    ''' <remarks></remarks>
    Enum AFET_LE
        [SecurityName]
        [TradePrice]
        [TradeVol]
        [AccVol]
        [OpenPrice]
        [ClosePrice]
        [SettlementPrice]
        [HighPrice]
        [LowPrice]
        [DateTime]
        [OpenInterest]
        [MatchContract]
        [NewContract]
        [Chg]
        [TradeVal]
        [AccVal]
        [Floor]
        [Ceiling]
        [RunningNo]
        [NewSettlementPrice]
    End Enum

    ''' <summary>
    ''' Returns  Security Name which used in SD message
    ''' </summary>
    ''' <remarks></remarks>
    Enum AFET_SD
        [SecurityName]
        [TradePrice]
        [TradeVol]
        [AccVol]
        [OpenPrice]
        [ClosePrice]
        [SettlementPrice]
        [HighPrice]
        [LowPrice]
        [DateTime]
        [OpenInterest]
        [MatchContract]
        [NewContract]
        [Chg]
        [TradeVal]
        [AccVal]
        [Floor]
        [Ceiling]
        [RunningNo]
        [NewSettlementPrice]
    End Enum

    ''' <summary>
    '''  Returns  Security Name which used in SLE message
    ''' </summary>
    ''' <remarks></remarks>
    Enum AFET_SLE
        [SecurityName]
        [TradePrice]
        [TradeVol]
        [AccVol]
        [OpenPrice]
        [ClosePrice]
        [SettlementPrice]
        [HighPrice]
        [LowPrice]
        [DateTime]
        [OpenInterest]
        [MatchContract]
        [NewContract]
        [Chg]
        [TradeVal]
        [AccVal]
        [Floor]
        [Ceiling]
        [RunningNo]
        [NewSettlementPrice]
    End Enum

    ''' <summary>
    ''' Returns  Security Name which used in TPS Message
    ''' </summary>
    ''' <remarks></remarks>
    Enum AFET_TPS
        [SecurityName]
        [Price1]
        [Vol1]
        [Price2]
        [Vol2]
        [Price3]
        [Vol3]
        [Price4]
        [Vol4]
        [Price5]
        [Vol5]
        [Price6]
        [Vol6]
        [Price7]
        [Vol7]
        [Price8]
        [Vol8]
        [Price9]
        [Vol9]
        [Price10]
        [Vol10]
        [Timestamp]
        [RunningMsg]
    End Enum

    ''' <summary>
    ''' Returns  Security Name which used in TPB Message
    ''' </summary>
    ''' <remarks></remarks>
    Enum AFET_TPB
        [SecurityName]
        [Price1]
        [Vol1]
        [Price2]
        [Vol2]
        [Price3]
        [Vol3]
        [Price4]
        [Vol4]
        [Price5]
        [Vol5]
        [Price6]
        [Vol6]
        [Price7]
        [Vol7]
        [Price8]
        [Vol8]
        [Price9]
        [Vol9]
        [Price10]
        [Vol10]
        [Timestamp]
        [RunningMsg]
    End Enum

    ''' <summary>
    '''  Returns Security Name which used in SU Message
    ''' </summary>
    ''' <remarks></remarks>
    Enum AFET_SU
        [SecurityName]
        [LastPrice]
        [ContractName]
        [LastTradingDate]
    End Enum

    ''' <summary>
    ''' Returns  Security Name which used in ULE Message
    ''' </summary>
    ''' <remarks></remarks>
    Enum AFET_ULE
        [SecurityName]
        [TradePrice]
        [TradeVol]
        [AccVol]
        [OpenPrice]
        [ClosePrice]
        [SettlementPrice]
        [HighPrice]
        [LowPrice]
        [DateTime]
        [OpenInterest]
        [MatchContract]
        [NewContract]
        [Chg]
        [TradeVal]
        [AccVal]
        [Floor]
        [Ceiling]
        [RunningNo]
        [NewSettlementPrice]
    End Enum

#Region " IDisposable Support "

    ' To detect redundant calls
    Private disposedValue As Boolean = False

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then

        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region
End Class
