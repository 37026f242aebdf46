' Parses one pipe-delimited reference-data string into the form's shared symbol lists,
' dictionaries and market objects (m_SET, m_MAI, m_TFEX, m_FOREIGN). Each "|" section has the form
' KEY=value. A Select on the upper-cased key picks a parser, which splits the value on ";", ",",
' "#" or ":" and fills the matching collections. Sections are handled in the order they appear,
' and later sections read what earlier ones built: SECTOR_DATA and SYMBOL_SET look up industries
' loaded by INDUSTRY_DATA, and SYMBOL_SET checks warrant types loaded by SET_SHARETYPE. Errors are
' logged and skipped per entry, per section or for the whole call, and the method finishes by
' building the autocomplete collection.
Imports TorneRel.Libraries.WebService
Imports System.Reflection
Imports System.Drawing.Printing
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.EncryptCharacter
Imports TorneRel.Libraries.Utillities.Serialization
Imports nsoftware.IPWorks
Imports TorneRel.Libraries.Common
Imports TorneRel.Windows.Forms.TradeLineOrder.EnumManager
Imports TorneRel.Libraries.WebServiceTemplate
Imports System.Reflection.Assembly


Partial Public Class mdiPortal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' TempData must not be Nothing. A Nothing string makes the Split below throw into the outer
    ''' catch, which skips every section but still runs the Finally block, the fund check and
    ''' CreateAutoCompleteCollection.
    ''' </summary>
    Private Sub InitialTempData(ByVal TempData As String)
        Dim Result() As String = Nothing
        Dim StockData() As String
        Dim Market_Symbol() As String = Nothing
        StockData = Nothing
        ' StockData and SETShareType are scratch arrays reused by many sections. SETShareType
        ' holds the split fields of whatever section is being parsed, not only share types.
        Dim SETShareType() As String = Nothing
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim bIsHaveFund As Boolean = False

        ' The decoder is created on first use because SYMBOL_SET decodes the first field of every
        ' symbol record with it.
        If mdlMain.oEncryptDecrypt Is Nothing Then mdlMain.oEncryptDecrypt = New EncryptCharacter

        Try
            ' This runs before any section is read. Most sections below append with Add or
            ' AddRange instead of replacing, so whatever this call resets is what keeps a second
            ' load from doubling the entries.
            ClearListSymbols()
            ' Each part is expected to be KEY=value. Empty parts, such as the one after a trailing
            ' "|", are skipped by the check at the top of the loop.
            Market_Symbol = TempData.Split("|")

            ' The flag starts False and nothing else in this method assigns it. The fund-factsheet
            ' request at the end therefore depends only on what this call leaves in it.
            InitialFundDataInfo(bIsHaveFund)

            ' Sections are processed in input order, so a section that depends on another must
            ' come after it in TempData. For example, SECTOR_DATA must follow INDUSTRY_DATA, and
            ' SYMBOL_SET must follow both of them and SET_SHARETYPE.
            For i = 0 To UBound(Market_Symbol)
                If Market_Symbol(i) <> "" Then
                    ' Result(1) holds the text after the first "=" up to any next "=". If a part
                    ' has no "=", reading Result(1) throws; the section's own Try catches it, or
                    ' the catch at the end of this loop does.
                    Result = Market_Symbol(i).Split("=")
                    Try
                        ' Each Case label such as "MARKET_SYMBOL".Trim.ToUpper evaluates to the
                        ' same uppercase text. Matching is therefore case-insensitive on the
                        ' trimmed key. The value is not trimmed.
                        Select Case Result(0).Trim.ToUpper
                            Case "MARKET_SYMBOL".Trim.ToUpper
                                Try
                                    ' An empty value only logs. The Clear on the list happens only
                                    ' in the other branch, so an empty MARKET_SYMBOL leaves the
                                    ' previous market list as it was.
                                    If Result(1).Trim = "" Then
                                        mdlFunctions.AddErrorToLog("MARKET_SYMBOL=ดึงข้อมูลได้ค่าว่างๆ")
                                    Else
                                        StockData = Result(1).Split(";")
                                        strListMarket_Symbol.Clear()
                                        ' Unlike the other symbol sections, blank entries are
                                        ' dropped here. For example, "SET;;MAI;" yields two items.
                                        For k As Integer = 0 To UBound(StockData)
                                            If StockData(k).Trim <> "" Then
                                                strListMarket_Symbol.Add(StockData(k))
                                            End If
                                        Next
                                        ' When the rename flag is on, the entry "SETTHSI" is
                                        ' overwritten in place with strSETTHSIUseName, so it keeps
                                        ' its position in the list. Nothing changes if the new
                                        ' name is already present or "SETTHSI" is absent.
                                        If bSupportSETTHSIChangeNewName = True Then
                                            If strListMarket_Symbol.Contains(strSETTHSIUseName) = False Then
                                                If strListMarket_Symbol.Contains("SETTHSI") = True Then
                                                    strListMarket_Symbol(strListMarket_Symbol.IndexOf("SETTHSI")) = strSETTHSIUseName
                                                End If
                                            End If
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
                            Case "SET_SHARETYPE".Trim.ToUpper
                                Try
                                    If Result(1).Trim = "" Then
                                        mdlFunctions.AddErrorToLog("SET_SHARETYPE=ดึงข้อมูลได้ค่าว่างๆ")
                                    Else
                                        StockData = Result(1).Split(",")
                                        For k As Integer = 0 To UBound(StockData)
                                            SETShareType = StockData(k).Split(";")
                                            ' Each entry is "code;name;flag". A repeated code or a
                                            ' missing field is logged and only that entry is
                                            ' skipped, so later share types still load. A "Y" in
                                            ' the third field marks a warrant type for the check
                                            ' in SYMBOL_SET.
                                            Try
                                                dictShareType.Add(SETShareType(0), SETShareType(1))

                                                If SETShareType(2) = "Y" Then
                                                    dictShareTypeIsWarrant.Add(SETShareType(0))
                                                End If
                                            Catch ex As Exception
                                                mdlFunctions.AddErrorToLog("SET_SHARETYPE " & ex.Message & " --> " & StockData(k))
                                            End Try

                                        Next
                                    End If
                                Catch ex As Exception

                                End Try
                            Case "SET_MARKET_STATUS".Trim.ToUpper
                                ' The market status is stored raw, with no empty check and no
                                ' trimming. A missing "=" here is caught only by the per-section
                                ' catch at the end of the loop.
                                m_SET.CurMarketStatus = Result(1)

                            Case "SYMBOL_SETHD".Trim.ToUpper
                                Try
                                    If Result(1).Trim = "" Then
                                        mdlFunctions.AddErrorToLog("SYMBOL_SETHD=ดึงข้อมูลได้ค่าว่างๆ")
                                    Else
                                        ' Entries are appended without trimming or filtering. For
                                        ' example, "A;B;" adds three items, the last one empty.
                                        ' The Length check passes for any Split result.
                                        StockData = Result(1).Split(";")
                                        If StockData.Length > 0 Then
                                            strListSETHD.AddRange(StockData)
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
                            Case "SYMBOL_SSET".Trim.ToUpper
                                Try
                                    If Result(1).Trim = "" Then
                                        mdlFunctions.AddErrorToLog("SYMBOL_SSET=ดึงข้อมูลได้ค่าว่างๆ")
                                    Else
                                        ' Same handling as SYMBOL_SETHD, into strListsSET.
                                        StockData = Result(1).Split(";")
                                        If StockData.Length > 0 Then
                                            strListsSET.AddRange(StockData)
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
                            Case "SYMBOL_SETCLMV".Trim.ToUpper
                                Try
                                    If Result(1).Trim = "" Then
                                        mdlFunctions.AddErrorToLog("SYMBOL_SETCLMV=ดึงข้อมูลได้ค่าว่างๆ")
                                    Else
                                        ' Same handling as SYMBOL_SETHD, into strListSETCLMV.
                                        StockData = Result(1).Split(";")
                                        If StockData.Length > 0 Then
                                            strListSETCLMV.AddRange(StockData)
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try

                            ' Both keys fill the same strListSETTHSI list. Only the log text for
                            ' an empty value differs. It is chosen by bIsSupportSETTHSIChangeName,
                            ' a different flag from the one MARKET_SYMBOL checks.
                            Case "SYMBOL_SETTHSI".Trim.ToUpper, "SYMBOL_SETESG"
                                Try
                                    If Result(1).Trim = "" Then
                                        If bIsSupportSETTHSIChangeName = False Then
                                            mdlFunctions.AddErrorToLog("SYMBOL_SETTHSI=ดึงข้อมูลได้ค่าว่างๆ")
                                        Else
                                            mdlFunctions.AddErrorToLog("SYMBOL_SETTHSI(SETESG)=ดึงข้อมูลได้ค่าว่างๆ")
                                        End If
                                    Else
                                        StockData = Result(1).Split(";")
                                        If StockData.Length > 0 Then
                                            strListSETTHSI.AddRange(StockData)
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
                            Case "SYMBOL_SET50FF"
                                'SET (50 FF)
                                Try
                                    If Result(1).Trim = "" Then
                                        mdlFunctions.AddErrorToLog("SYMBOL_SET50FF=ดึงข้อมูลได้ค่าว่างๆ")
                                    Else
                                        ' Same append-without-filtering handling as the other
                                        ' index lists, into strListSET50FF.
                                        StockData = Result(1).Split(";")
                                        If StockData.Length > 0 Then
                                            strListSET50FF.AddRange(StockData)
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
                            Case "SYMBOL_SET100FF"
                                'SET (100 FF)
                                Try
                                    If Result(1).Trim = "" Then
                                        mdlFunctions.AddErrorToLog("SYMBOL_SET100FF=ดึงข้อมูลได้ค่าว่างๆ")
                                    Else
                                        ' Same append-without-filtering handling, into
                                        ' strListSET100FF.
                                        StockData = Result(1).Split(";")
                                        If StockData.Length > 0 Then
                                            strListSET100FF.AddRange(StockData)
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
                            Case "SYMBOL_SETWB".Trim.ToUpper
                                Try
                                    If Result(1).Trim = "" Then
                                        mdlFunctions.AddErrorToLog("SYMBOL_SETWB=ดึงข้อมูลได้ค่าว่างๆ")
                                    Else
                                        ' supportSETWB becomes True only when this section carries
                                        ' a non-empty value. An empty or absent section leaves it
                                        ' as it was.
                                        supportSETWB = True
                                        StockData = Result(1).Split(";")
                                        If StockData.Length > 0 Then
                                            strListSETWB.AddRange(StockData)
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
                            Case "INDUSTRY_DATA".Trim.ToUpper
                                Try
                                    If Result(1).Trim = "" Then
                                        mdlFunctions.AddErrorToLog("INDUSTRY_DATA=ดึงข้อมูลได้ค่าว่างๆ")
                                    Else
                                        ' Records are separated by ";" and fields by ",": field 0
                                        ' is Id, 2 is TitleEng, 3 is Name, 4 is Prev, and field 1
                                        ' is not read. For example, "10,x,Agro,AGRO,95.5" gives Id
                                        ' "10", TitleEng "Agro", Name "AGRO" and Prev 95.5.
                                        StockData = Result(1).Split(";")
                                        Dim SetIndustries As clsIndustry
                                        For j = 0 To UBound(StockData)
                                            SETShareType = StockData(j).Split(",")
                                            SetIndustries = New clsIndustry

                                            SetIndustries.Id = SETShareType(0)
                                            SetIndustries.Name = SETShareType(3)
                                            SetIndustries.TitleEng = SETShareType(2)
                                            Try
                                                ' Prev is optional. A missing or unparsable field 4
                                                ' leaves Prev at its default, and the industry is
                                                ' still stored.
                                                SetIndustries.Prev = CDbl(SETShareType(4))
                                            Catch ex As Exception

                                            End Try

                                            ' The industry goes into three maps: m_SET.Industries
                                            ' keyed by Id, plus the name list and dicIndustry
                                            ' keyed by Name. A repeated Id or Name makes Add
                                            ' throw, which ends the whole section; records already
                                            ' added stay.
                                            m_SET.Industries.Add(SetIndustries.Id, SetIndustries)
                                            arrSymbolListIndustry.Add(SetIndustries.Name)
                                            dicIndustry.Add(SetIndustries.Name, SetIndustries)
                                        Next
                                    End If
                                Catch ex As Exception

                                End Try
                            Case "INDUSTRY_MAI_DATA".Trim.ToUpper
                                Try
                                    If Result(1).Trim = "" Then
                                        mdlFunctions.AddErrorToLog("INDUSTRY_MAI_DATA=ดึงข้อมูลได้ค่าว่างๆ")
                                    Else
                                        ' Same record format as INDUSTRY_DATA. These industries
                                        ' are not added to m_SET.Industries, so SECTOR_DATA and
                                        ' SYMBOL_SET never attach sectors or symbols to them.
                                        StockData = Result(1).Split(";")
                                        Dim MAIIndustry As clsIndustry
                                        For j = 0 To UBound(StockData)
                                            SETShareType = StockData(j).Split(",")
                                            MAIIndustry = New clsIndustry

                                            MAIIndustry.Id = SETShareType(0)
                                            MAIIndustry.Name = SETShareType(3)
                                            MAIIndustry.TitleEng = SETShareType(2)
                                            Try
                                                MAIIndustry.Prev = CDbl(SETShareType(4))
                                            Catch ex As Exception

                                            End Try
                                            arrSymbolListIndustryMAI.Add(MAIIndustry.Name)
                                            dicIndustryMAI.Add(MAIIndustry.Name, MAIIndustry)
                                        Next
                                    End If
                                Catch ex As Exception

                                End Try
                            Case "SECTOR_DATA".Trim.ToUpper
                                ' Sector records are ";"-separated with ":"-separated fields: 0
                                ' Id, 2 Name, 4 parent industry Id, 5 Title, 6 Prev. An empty
                                ' value is logged by the check below before any record is read.
                                StockData = Result(1).Split(";")
                                Try
                                    If Result(1).Trim = "" Then
                                        mdlFunctions.AddErrorToLog("SECTOR_DATA=ดึงข้อมูลได้ค่าว่างๆ")
                                    Else
                                        Dim objSector As clsSector
                                        For j = 0 To UBound(StockData)
                                            SETShareType = StockData(j).Split(":")
                                            objSector = New clsSector

                                            objSector.Id = SETShareType(0)
                                            objSector.Name = SETShareType(2)

                                            Try
                                                ' Title and Prev are optional. Each has its own Try,
                                                ' so a short record still loads with the fields it
                                                ' has.
                                                objSector.Title = SETShareType(5)
                                            Catch ex As Exception

                                            End Try
                                            Try
                                                objSector.Prev = CDbl(SETShareType(6))
                                            Catch ex As Exception

                                            End Try
                                            ' A sector is kept only if its industry Id was already
                                            ' loaded by INDUSTRY_DATA. Other sectors are dropped
                                            ' without a log. Kept sectors become searchable by
                                            ' SYMBOL_SET through the industry's Sectors list.
                                            If m_SET.Industries.ContainsKey(SETShareType(4)) Then
                                                ' m_Industry is a shared field, not a local. After
                                                ' this loop it points at the last industry that
                                                ' received a sector.
                                                m_Industry = m_SET.Industries.Item(SETShareType(4))
                                                objSector.IndustryName = m_Industry.Name
                                                m_Industry.Sectors.Add(objSector)
                                                dicSector.Add(objSector.Name, objSector)
                                                arrSymbolListSector.Add(objSector.Name)
                                            End If
                                        Next
                                    End If
                                Catch ex As Exception

                                End Try
                            Case "SYMBOL_TORU".Trim.ToUpper
                                Try
                                    If Result(1) <> "" Then
                                        ' Unlike most sections, this list is replaced rather than
                                        ' appended to. An empty value is skipped without logging
                                        ' and keeps the earlier list.
                                        If oListOfSymbolToru Is Nothing Then oListOfSymbolToru = New List(Of String)
                                        oListOfSymbolToru.Clear()
                                        StockData = Result(1).Split(";")
                                        oListOfSymbolToru.AddRange(StockData)
                                    End If

                                Catch ex As Exception

                                End Try
                            Case "SYMBOL_SET".Trim.ToUpper
                                ' Records are ";"-separated with "#"-separated fields: 0 encoded
                                ' name, 1 title, 2 industry Id, 3 sector Id, 4 ceiling, 5 floor, 6
                                ' symbol type, 7 market ID, 8 SET50 flag, 9 SET100 flag, 10 board
                                ' lot, 11 Secnum, 12 last, 13 change, 14 percent change, then
                                ' optional 15 prev, 16 IPO, 17 market code and 18 ETF type.
                                arrSETData = Result(1).Split(";")
                                Try
                                    If Result(1).Trim = "" Then
                                        mdlFunctions.AddErrorToLog("SYMBOL_SET=ดึงข้อมูลได้ค่าว่างๆ")
                                    Else
                                        Dim objSymbol As clsSymbol
                                        For j = 0 To arrSETData.Length - 1
                                            ' arrDataSETTemp and arrSETData are class fields
                                            ' rather than locals, which is why the Finally block
                                            ' below resets them.
                                            arrDataSETTemp = arrSETData(j).Split("#")
                                            objSymbol = New clsSymbol

                                            Try
                                                objSymbol.Name = mdlMain.oEncryptDecrypt.Decode(arrDataSETTemp(0))
                                                ' "#" separates the fields, so a "#" inside the
                                                ' title arrives as Chr(7) and is restored here.
                                                objSymbol.Title = Replace(arrDataSETTemp(1), Chr(7), "#")

                                                ' Fields 4 to 14 are required. A missing field or a
                                                ' failed CDbl/CInt jumps to the per-symbol catch,
                                                ' which logs the error and skips only this symbol.
                                                ' Any map updated before the failure keeps its
                                                ' entry.
                                                objSymbol.Ceiling = CDbl(arrDataSETTemp(4))
                                                objSymbol.Floor = CDbl(arrDataSETTemp(5))
                                                objSymbol.SymbolType = arrDataSETTemp(6)
                                                objSymbol.MarketID = (arrDataSETTemp(7))
                                                objSymbol.Boardlot = (arrDataSETTemp(10))

                                                objSymbol.Secnum = CInt(arrDataSETTemp(11))
                                                objSymbol.Last = CDbl(arrDataSETTemp(12))
                                                objSymbol.Chg = CDbl(arrDataSETTemp(13))
                                                objSymbol.PerChg = CDbl(arrDataSETTemp(14))

                                                ' The first name seen for a Secnum wins. Later
                                                ' symbols with the same Secnum do not overwrite it
                                                ' here.
                                                If Not dictSymbolSecnum.ContainsKey(objSymbol.Secnum) Then
                                                    dictSymbolSecnum.Add(objSymbol.Secnum, objSymbol.Name)
                                                End If

                                                ' dictShareTypeSymbol groups symbol names by their
                                                ' type code, creating the list on the first symbol
                                                ' of each type. For example, two "W" records give
                                                ' one key "W" with two names.
                                                If Not dictShareTypeSymbol.ContainsKey(objSymbol.SymbolType) Then

                                                    Dim lstSymbolOfShareType As New List(Of String)
                                                    lstSymbolOfShareType.Add(objSymbol.Name)

                                                    dictShareTypeSymbol.Add(objSymbol.SymbolType, lstSymbolOfShareType)
                                                Else
                                                    dictShareTypeSymbol(objSymbol.SymbolType).Add(objSymbol.Name)

                                                End If

                                                Try
                                                    ' Prev and IPO are optional. If field 15 or 16 is
                                                    ' missing or unparsable, IPO stays at its default
                                                    ' and the symbol still loads. Only a positive IPO is
                                                    ' recorded, and a repeated name in dictIPO is
                                                    ' swallowed by this Try.
                                                    objSymbol.Prev = CDbl(arrDataSETTemp(15))
                                                    objSymbol.IPO = CDbl(arrDataSETTemp(16))
                                                    If objSymbol.IPO > 0 Then dictIPO.Add(objSymbol.Name, objSymbol.IPO)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    ' Field 17 exists only when the record has at least
                                                    ' 18 fields. A market code of "EQIN" adds the name
                                                    ' to arrListOfSymbolDRx once.
                                                    If arrDataSETTemp.Length >= 18 Then
                                                        objSymbol.MarketCode = arrDataSETTemp(17)
                                                        If objSymbol.MarketCode = "EQIN" Then
                                                            If Not arrListOfSymbolDRx.Contains(objSymbol.Name) Then arrListOfSymbolDRx.Add(objSymbol.Name)
                                                        End If
                                                    End If
                                                Catch ex As Exception

                                                End Try

                                                'ETF Type
                                                Try
                                                    ' A non-blank field 18 marks the symbol as having an
                                                    ' ETF type. It is always added to
                                                    ' arrListOfSymbolLIETF, and the ETF branch of the
                                                    ' type Select below skips it.
                                                    If arrDataSETTemp.Length >= 19 Then
                                                        If arrDataSETTemp(18).Trim <> "" Then
                                                            objSymbol.ETFType = arrDataSETTemp(18).Trim
                                                            If objSymbol.ETFType <> "" Then
                                                                If Not arrListOfSymbolLIETF.Contains(objSymbol.Name) Then arrListOfSymbolLIETF.Add(objSymbol.Name)

                                                                ' Two codes map to each sublist: 2L/2X go to
                                                                ' leveraged, 2R/2I go to leveraged inverse, and
                                                                ' 1R/1I go to inverse. Any other code appears only
                                                                ' in arrListOfSymbolLIETF.
                                                                Select Case objSymbol.ETFType.Trim.ToUpper
                                                                    Case "2L", "2X"
                                                                        If Not arrListOfSymbol2L_LeveragedETFs.Contains(objSymbol.Name) Then arrListOfSymbol2L_LeveragedETFs.Add(objSymbol.Name)
                                                                    Case "2R", "2I"
                                                                        If Not arrListOfSymbol2R_LeveragedInverseETFs.Contains(objSymbol.Name) Then arrListOfSymbol2R_LeveragedInverseETFs.Add(objSymbol.Name)
                                                                    Case "1R", "1I"
                                                                        If Not arrListOfSymbol1R_InverseETFs.Contains(objSymbol.Name) Then arrListOfSymbol1R_InverseETFs.Add(objSymbol.Name)
                                                                End Select
                                                            End If
                                                        End If
                                                    End If
                                                Catch ex As Exception

                                                End Try
                                                ' Every symbol whose type is not V, DWC or DWP joins
                                                ' this list, whatever its market. The list is
                                                ' created on first use.
                                                If (objSymbol.SymbolType <> "V" And objSymbol.SymbolType <> "DWC" And objSymbol.SymbolType <> "DWP") Then
                                                    If arrSymbolListSetMaiExcludeDW Is Nothing Then arrSymbolListSetMaiExcludeDW = New List(Of String)
                                                    If Not arrSymbolListSetMaiExcludeDW.Contains(objSymbol.Name) Then arrSymbolListSetMaiExcludeDW.Add(objSymbol.Name)
                                                End If

                                                Select Case objSymbol.SymbolType
                                                    ' For S and CS with market "A", the symbol is
                                                    ' attached to its sector only when both the industry
                                                    ' (field 2) and the sector (field 3) were loaded
                                                    ' earlier. Otherwise it is missing from the sector
                                                    ' tree but still kept in the lists below.
                                                    Case "S", "CS"

                                                        If arrDataSETTemp(7) = "A" Then
                                                            If m_SET.Industries.ContainsKey(arrDataSETTemp(2)) Then
                                                                'Industry
                                                                Dim objIndustry As clsIndustry = m_SET.Industries.Item(arrDataSETTemp(2))
                                                                ' GetIndexSectorFormID returns -1 when the industry
                                                                ' has no sector with that Id, and the symbol is then
                                                                ' not attached.
                                                                Dim idxSector As Integer = objIndustry.GetIndexSectorFormID(arrDataSETTemp(3))
                                                                If idxSector <> -1 Then
                                                                    'Sector
                                                                    m_Sector = objIndustry.Sectors.Item(idxSector)
                                                                    objSymbol.SectorName = m_Sector.Name
                                                                    objSymbol.IndustryName = objIndustry.Name
                                                                    objSymbol.IndustryID = objIndustry.Id

                                                                    m_Sector.Symbols.Add(objSymbol)
                                                                End If
                                                            End If
                                                        ElseIf arrDataSETTemp(7) = "S" Then
                                                            ' Market "S" sends the symbol to m_MAI instead, with
                                                            ' no industry or sector link.
                                                            m_MAI.Symbols.Add(objSymbol)
                                                        End If

                                                        ' Every S or CS symbol becomes an underlying,
                                                        ' whatever its market ID.
                                                        arrSymbolListSetUnderlying.Add(objSymbol.Name)
                                                    ' "X".Trim.ToUpper is just "X". DR and X symbols are
                                                    ' listed only for market "A", once each.
                                                    Case "DR", "X".Trim.ToUpper
                                                        If arrDataSETTemp(7).Trim.ToUpper = "A" Then
                                                            If Not arrListOfSymbolDR.Contains(objSymbol.Name) Then arrListOfSymbolDR.Add(objSymbol.Name)
                                                        End If
                                                    ' Warrants from market "A" go to the SET warrant
                                                    ' group. Those from market "S" go to both the SET
                                                    ' and MAI warrant groups. All of them are added to
                                                    ' arrListOfSymbolW.
                                                    Case "W"
                                                        If arrDataSETTemp(7) = "A" Then
                                                            m_SET.Warrant.Symbols.Add(objSymbol)
                                                            arrSymbolListSetOnly.Add(objSymbol.Name)
                                                        ElseIf arrDataSETTemp(7) = "S" Then
                                                            m_SET.Warrant.Symbols.Add(objSymbol)
                                                            m_MAI.Warrant.Symbols.Add(objSymbol)
                                                        End If
                                                        arrListOfSymbolW.Add(objSymbol.Name)
                                                    ' Types V, DWC and DWP share the same split as
                                                    ' warrants, into the CoverWarrant groups.
                                                    Case "V", "DWC", "DWP"
                                                        If arrDataSETTemp(7) = "A" Then
                                                            m_SET.CoverWarrant.Symbols.Add(objSymbol)
                                                            arrSymbolListSetOnly.Add(objSymbol.Name)
                                                        ElseIf arrDataSETTemp(7) = "S" Then
                                                            m_SET.CoverWarrant.Symbols.Add(objSymbol)
                                                            m_MAI.CoverWarrant.Symbols.Add(objSymbol)
                                                        End If
                                                    Case "L", "ETF", "EFT"
                                                        ' An L, ETF or EFT symbol that carries an ETF type
                                                        ' in field 18 is kept out of every plain ETF
                                                        ' collection here. It is reachable only through the
                                                        ' LIETF lists filled above.
                                                        If objSymbol.ETFType = "" Then
                                                            If arrDataSETTemp(7) = "A" Then
                                                                m_SET.ETF.Symbols.Add(objSymbol)
                                                                arrSymbolListSetOnly.Add(objSymbol.Name)
                                                            ElseIf arrDataSETTemp(7) = "S" Then
                                                                m_MAI.ETF.Symbols.Add(objSymbol)
                                                            End If

                                                            If Not arrListOfSymbolETF.Contains(objSymbol.Name) Then arrListOfSymbolETF.Add(objSymbol.Name)
                                                        End If
                                                End Select

                                                ' Every market "A" symbol ends up once in
                                                ' arrSymbolListSetOnly; the Contains guard covers
                                                ' those already added in the type branches. Market
                                                ' "S" names are appended to arrListMaiSymbol without
                                                ' a duplicate check.
                                                If arrDataSETTemp(7) = "A" Then
                                                    If Not arrSymbolListSetOnly.Contains(objSymbol.Name) Then arrSymbolListSetOnly.Add(objSymbol.Name)

                                                ElseIf arrDataSETTemp(7) = "S" Then
                                                    arrListMaiSymbol.Add(objSymbol.Name)

                                                End If

                                                ' A "Y" in field 8 or field 9 adds the symbol to the
                                                ' SET50 or SET100 group. Both flags may be set.
                                                If arrDataSETTemp(8) = "Y" Then
                                                    m_SET.SET50.Symbols.Add(objSymbol)
                                                    arrListSet50Symbol.Add(objSymbol.Name)
                                                End If
                                                If arrDataSETTemp(9) = "Y" Then
                                                    m_SET.SET100.Symbols.Add(objSymbol)
                                                    arrListSet100Symbol.Add(objSymbol.Name)
                                                End If

                                                ' Only type codes that SET_SHARETYPE loaded with a
                                                ' "Y" flag count as warrants. If that section came
                                                ' later or was absent, no symbol passes this check.
                                                If dictShareTypeIsWarrant.Contains(objSymbol.SymbolType) Then 'แก้ไขให้ ใน การตรวจสอบ ShareType = W, CW
                                                    arrListWarrantSymbol.Add(objSymbol.Name)

                                                    'ต้องยกเว้น CoverWarrant เช่น BAM-C08
                                                    'สำหรับ Warrant เช่น 2S-W1
                                                    If InStr(objSymbol.Name, "-") > 0 Then

                                                        ' The key is the text before the first "-". For
                                                        ' example, "ABC-W2" is filed under "ABC", and each
                                                        ' base name collects all its warrants in one list.
                                                        Dim strKey_ As String = objSymbol.Name.Split("-")(0)
                                                        If dictWarrant.ContainsKey(strKey_) Then
                                                            dictWarrant(strKey_).Add(objSymbol.Name)
                                                        Else
                                                            Dim lstWarrant_ As New List(Of String)
                                                            lstWarrant_.Add(objSymbol.Name)
                                                            dictWarrant.Add(strKey_, lstWarrant_)
                                                        End If
                                                    Else 'เป็น CoverWarrant
                                                        arrListCoverWarrantSymbol.Add(objSymbol.Name)

                                                    End If




                                                End If

                                                ' Only the first record for a name enters dicSET,
                                                ' dicSecnumSET and arrSymbolListSet. The guard
                                                ' checks only the name, so a repeated Secnum makes
                                                ' dicSecnumSET.Add throw into the per-symbol catch.
                                                If Not dicSET.ContainsKey(objSymbol.Name) Then
                                                    dicSET.Add(objSymbol.Name, objSymbol)
                                                    dicSecnumSET.Add(objSymbol.Secnum, objSymbol)
                                                    arrSymbolListSet.Add(objSymbol.Name)
                                                End If

                                            Catch ex As Exception
                                                ' The log carries the symbol's name, so a malformed
                                                ' record can be found in the source data.
                                                mdlFunctions.AddErrorToLog("InitialTempldata 3 " & ex.Message & " --> " & objSymbol.Name)
                                            End Try

                                        Next
                                    End If
                                Catch ex As Exception
                                    mdlFunctions.AddErrorToLog("InitialTempldata 4 " & ex.Message)
                                Finally
                                    ' Runs whether or not parsing succeeded, so the shared field
                                    ' arrays never keep a previous payload.
                                    arrDataSETTemp = Nothing
                                    arrSETData = Nothing
                                End Try
                            Case "SYMBOL_TFEX".Trim.ToUpper
                                ' TFEX records are ";"-separated with "#"-separated fields: 0
                                ' symbol, 1 series name, 2 instrument ID, 3 ceiling, 4 floor, 5
                                ' instrument type, 6 underlying, 7 prior settle, then optional 8
                                ' open interest, 9 instrument type ID and 10 multiplier.
                                arrTFEXData = Result(1).Split(";")
                                Try
                                    If Result(1).Trim = "" Then
                                        mdlFunctions.AddErrorToLog("SYMBOL_TFEX=ดึงข้อมูลได้ค่าว่างๆ")
                                    Else
                                        Dim objSymbolTfex As clsSymbolTFEX
                                        For j = 0 To UBound(arrTFEXData)
                                            arrDataTFEXTemp = arrTFEXData(j).Split("#")
                                            objSymbolTfex = New clsSymbolTFEX

                                            objSymbolTfex.Symbol = arrDataTFEXTemp(0)
                                            objSymbolTfex.SerieName = arrDataTFEXTemp(1)
                                            objSymbolTfex.InstrumentID = arrDataTFEXTemp(2)
                                            ' There is no per-record Try around the required
                                            ' fields. A failed CDbl here ends the whole TFEX
                                            ' section at the catch below, and records already
                                            ' loaded stay.
                                            objSymbolTfex.Ceiling = CDbl(arrDataTFEXTemp(3))
                                            objSymbolTfex.Floor = CDbl(arrDataTFEXTemp(4))
                                            objSymbolTfex.InStucmentType = arrDataTFEXTemp(5)
                                            objSymbolTfex.UnderLying = arrDataTFEXTemp(6)
                                            objSymbolTfex.Priorsettle = arrDataTFEXTemp(7)
                                            ' The three optional fields each have their own Try. A
                                            ' record with only eight fields still loads, without
                                            ' multiplier, open interest or type ID.
                                            Try
                                                objSymbolTfex.Multiplier = arrDataTFEXTemp(10)
                                            Catch ex As Exception

                                            End Try
                                            Try
                                                objSymbolTfex.OpenInt = arrDataTFEXTemp(8)
                                            Catch ex As Exception

                                            End Try
                                            Try
                                                objSymbolTfex.InStrumentTypeID = arrDataTFEXTemp(9)
                                                ' Only instrument type ID "SF" adds the symbol to
                                                ' the single-stock futures list.
                                                If objSymbolTfex.InStrumentTypeID = "SF" Then
                                                    arrListTfexSingle.Add(objSymbolTfex.Symbol)
                                                End If
                                            Catch ex As Exception

                                            End Try
                                            ' Only type "F" counts as a future. Every other
                                            ' instrument type, including an empty one, is filed as
                                            ' an option.
                                            If objSymbolTfex.InStucmentType = "F" Then
                                                m_TFEX.SymbolFuture.Add(objSymbolTfex)
                                                arrListTfexFutureSymbol.Add(arrDataTFEXTemp(0))
                                            Else
                                                m_TFEX.SymbolOption.Add(objSymbolTfex)
                                                arrListTfexOptionSymbol.Add(arrDataTFEXTemp(0))
                                            End If

                                            arrSymbolListTfex.Add(objSymbolTfex.Symbol)

                                            ' dicTFEXALL.Add throws on a repeated symbol, which
                                            ' ends the section like any other error here.
                                            dicTFEXALL.Add(objSymbolTfex.Symbol, objSymbolTfex)
                                            ' dicGroupTFEX groups series by instrument ID. For
                                            ' example, two series with ID "S50" end up in one list
                                            ' under "S50".
                                            If dicGroupTFEX.ContainsKey(objSymbolTfex.InstrumentID) Then
                                                dicGroupTFEX(objSymbolTfex.InstrumentID).Add(objSymbolTfex.Symbol)
                                            Else
                                                dicGroupTFEX.Add(objSymbolTfex.InstrumentID, New List(Of String))
                                                dicGroupTFEX(objSymbolTfex.InstrumentID).Add(objSymbolTfex.Symbol)
                                            End If
                                            Try
                                                If objSymbolTfex.UnderLying <> "" Then
                                                    ' Only when the SupportTfexOnly permission is
                                                    ' present are underlyings copied into
                                                    ' arrSymbolListSet, once each. Under that permission
                                                    ' the SET symbol list therefore also contains each
                                                    ' TFEX underlying.
                                                    If dictPermission.ContainsKey(FeatureType.SupportTfexOnly) Then
                                                        If Not arrSymbolListSet.Contains(objSymbolTfex.UnderLying) Then
                                                            arrSymbolListSet.Add(objSymbolTfex.UnderLying)
                                                        End If
                                                    End If
                                                End If
                                            Catch ex As Exception

                                            End Try

                                        Next
                                    End If
                                Catch ex As Exception
                                    mdlFunctions.AddErrorToLog("InitialTempdata TFEX " & ex.Message)
                                Finally
                                    arrDataTFEXTemp = Nothing
                                    arrTFEXData = Nothing
                                End Try
                            Case "SYMBOL_FOREIGN_INDEX".Trim.ToUpper
                                Try
                                    If Result(1).Trim = "" Then
                                        mdlFunctions.AddErrorToLog("SYMBOL_FOREIGN_INDEX=ดึงข้อมูลได้ค่าว่างๆ")
                                    Else
                                        StockData = Result(1).Split(";")
                                        Dim objSymbolForeign As clsSymbolForeign
                                        For j = 0 To UBound(StockData)
                                            SETShareType = StockData(j).Split("#")

                                            objSymbolForeign = New clsSymbolForeign

                                            ' Foreign records are ";"-separated with "#"-separated
                                            ' fields 0 symbol and 1 full name. A record without
                                            ' field 1 ends the section silently, keeping earlier
                                            ' records.
                                            objSymbolForeign.Symbol = SETShareType(0)
                                            objSymbolForeign.FullName = SETShareType(1)


                                            m_FOREIGN.ForeignIndex.Add(objSymbolForeign)

                                            arrSymbolListForeign.Add(objSymbolForeign.Symbol)
                                        Next
                                    End If
                                Catch ex As Exception

                                End Try
                            Case "SYMBOL_FOREIGN_EXCHANGE".Trim.ToUpper
                                Try
                                    If Result(1).Trim = "" Then
                                        mdlFunctions.AddErrorToLog("SYMBOL_FOREIGN_EXCHANGE=ดึงข้อมูลได้ค่าว่างๆ")
                                    Else
                                        StockData = Result(1).Split(";")
                                        Dim objSymbolForeign As clsSymbolForeign
                                        For j = 0 To UBound(StockData)
                                            SETShareType = StockData(j).Split("#")

                                            objSymbolForeign = New clsSymbolForeign

                                            objSymbolForeign.Symbol = SETShareType(0)
                                            objSymbolForeign.FullName = SETShareType(1)

                                            ' Same record format as the foreign index section,
                                            ' stored as exchange entries. Every foreign kind also
                                            ' joins the one shared arrSymbolListForeign.
                                            m_FOREIGN.ForeignExchange.Add(objSymbolForeign)

                                            arrSymbolListForeign.Add(objSymbolForeign.Symbol)
                                        Next
                                    End If
                                Catch ex As Exception

                                End Try
                            Case "SYMBOL_FOREIGN_COMMODITIES".Trim.ToUpper
                                Try
                                    If Result(1).Trim = "" Then
                                        mdlFunctions.AddErrorToLog("SYMBOL_FOREIGN_COMMODITIES=ดึงข้อมูลได้ค่าว่างๆ")
                                    Else
                                        StockData = Result(1).Split(";")
                                        Dim objSymbolForeign As clsSymbolForeign
                                        For j = 0 To UBound(StockData)
                                            SETShareType = StockData(j).Split("#")

                                            objSymbolForeign = New clsSymbolForeign

                                            objSymbolForeign.Symbol = SETShareType(0)
                                            objSymbolForeign.FullName = SETShareType(1)

                                            ' Same format again, stored as commodities entries.
                                            m_FOREIGN.ForeignComodities.Add(objSymbolForeign)
                                            arrSymbolListForeign.Add(objSymbolForeign.Symbol)
                                        Next
                                    End If
                                Catch ex As Exception

                                End Try
                            Case "SYMBOL_TFEX_TRADING".Trim.ToUpper
                                Try
                                    ' Entries are ","-separated and only the first "#" field is
                                    ' used. There is no empty check, so an empty value adds one
                                    ' empty symbol. A repeated symbol makes the dictionary Add
                                    ' throw, which ends the section with log "InitialTempldata 2".
                                    StockData = Result(1).Split(",")
                                    Dim objSymbolTfexTrading As clsSymbolTFEXTrading
                                    For j = 0 To UBound(StockData)
                                        SETShareType = StockData(j).Split("#")

                                        objSymbolTfexTrading = New clsSymbolTFEXTrading

                                        objSymbolTfexTrading.Symbol = SETShareType(0)

                                        m_TFEX.SymbolTrading.Add(objSymbolTfexTrading)
                                        arrListTfexTradingSymbol.Add(SETShareType(0))
                                        dicTFEXTRADING.Add(objSymbolTfexTrading.Symbol, objSymbolTfexTrading)
                                    Next
                                Catch ex As Exception
                                    mdlFunctions.AddErrorToLog("InitialTempldata 2 " & ex.Message)
                                End Try
                            Case "SYMBOL_TFEX_OPTION".Trim.ToUpper
                                ' This section and the next two add their ","-separated values as
                                ' they are, blanks included. They have no Try of their own, so a
                                ' missing "=" is caught by the per-section catch.
                                StockData = Result(1).Split(",")
                                For j = 0 To UBound(StockData)
                                    arrListTfexOptionQuoteSymbol.Add(StockData(j))
                                Next
                            Case "SYMBOL_SET_VI".Trim.ToUpper
                                StockData = Result(1).Split(",")
                                For j = 0 To UBound(StockData)
                                    arrListSETVISymbol.Add(StockData(j))
                                Next

                            Case "SYMBOL_TFEX_CONTINUOUS".Trim.ToUpper
                                StockData = Result(1).Split(",")
                                For j = 0 To UBound(StockData)
                                    arrListTfexContinuousSymbol.Add(StockData(j))
                                Next
                            Case "SYMBOL_TFEX_COMBINATION_SERIES".Trim.ToUpper
                                StockData = Nothing
                                SETShareType = Nothing
                                ' An empty value leaves the section with both scratch arrays set
                                ' to Nothing.
                                If (Result(1) = "") Then Exit Select

                                Dim objCombinationSeries As clsTFEXCombinationSeries = Nothing
                                StockData = Result(1).Split(";")
                                For j = 0 To UBound(StockData)
                                    ' Blank entries, such as the one after a trailing ";", are
                                    ' skipped. Each remaining entry is "symbol#series1#series2"
                                    ' and has its own Try, so one short entry does not stop the
                                    ' rest.
                                    If (StockData(j) = "") Then Continue For
                                    SETShareType = Split(StockData(j), "#")
                                    Try
                                        objCombinationSeries = New clsTFEXCombinationSeries
                                        objCombinationSeries.Symbol = SETShareType(0)
                                        objCombinationSeries.Series1 = SETShareType(1)
                                        objCombinationSeries.Series2 = SETShareType(2)
                                        ' The name joins the list before the dictionary check, so
                                        ' a repeated symbol appears twice in the list while the
                                        ' dictionary keeps the first object.
                                        arrListTFEXCombinationSeries.Add(objCombinationSeries.Symbol)
                                        If Not dictTFEXCombinationSeries.ContainsKey(objCombinationSeries.Symbol) Then
                                            dictTFEXCombinationSeries.Add(objCombinationSeries.Symbol, objCombinationSeries)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                Next
                            Case "REPLACE_SYMBOL".Trim.ToUpper
                                Try

                                    ' The dictionary is created on first use and never cleared
                                    ' here, so entries from an earlier call remain.
                                    If dictReplaceSymbol Is Nothing Then dictReplaceSymbol = New Dictionary(Of String, String)
                                    StockData = Result(1).Split(",")
                                    Dim ReplaceSymbol() As String
                                    For k As Integer = 0 To StockData.Length - 1
                                        ReplaceSymbol = StockData(k).Split(";")
                                        ' Entries are ","-separated pairs "key;value". A repeated
                                        ' key or an entry without ";" throws and ends the section,
                                        ' and earlier pairs stay.
                                        dictReplaceSymbol.Add(ReplaceSymbol(0), ReplaceSymbol(1))
                                    Next
                                Catch ex As Exception

                                End Try

                            ' Unknown keys are ignored without a log.
                            Case Else
                        End Select
                    Catch ex As Exception
                        ' Any error not handled inside a section is logged with the declaring
                        ' type, method, message and line number. The loop then continues with the
                        ' next section.
                        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
                    End Try
                End If

            Next
        Catch ex As Exception
            ' A message that mentions "Double" is treated as a number-conversion failure tied to
            ' regional format settings, and the user is warned before the error is logged.
            If InStr(ex.Message, "Double") > 0 Then
                MsgBox("Please Check Regional and Language Options." & ControlChars.NewLine & ControlChars.NewLine & "Standard format must English or Thai" _
                       , MsgBoxStyle.Exclamation, "Warning !!")
            End If
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        Finally
            ' Runs even after an error. A fund dictionary that exists but is empty sets the
            ' default fund symbol to "SET"; a Nothing dictionary leaves the default unchanged.
            If dictSymbolFund IsNot Nothing Then
                If dictSymbolFund.Count <= 0 Then
                    strDefaultFundSymbol = "SET"
                End If
            End If
        End Try

        ' The factsheet URL is requested only when the fund flag was set and at least one fund was
        ' loaded.
        If bIsHaveFund = True Then
            If dictSymbolFund IsNot Nothing Then
                If dictSymbolFund.Count > 0 Then
                    'Call ส่ง Request เพื่อ ขอ Url Fundfact
                    GetWebServiceFundFactSheetUrl()
                End If
            End If
        End If

        ' This runs last, after every list has been filled, so the autocomplete sources reflect
        ' whatever sections loaded, even after partial failures.
        CreateAutoCompleteCollection()

    End Sub

End Class
