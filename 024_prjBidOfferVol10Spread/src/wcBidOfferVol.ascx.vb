' Keeps a five-level TFEX bid/offer depth panel in step with broadcast messages. DataInTFEX reads
' the current message from oMsg, picks a branch by message type, and writes prices, volumes, last,
' reference, ceiling and floor into the shared oBidOfferVol object. Single-level updates (5P) and
' whole-side snapshots (3P) both save each level's volume before overwriting it. That lets the
' level's flasher fire with a colour chosen by GetCompareBidOffVolColor from the old and new
' values. Each branch that changes the book then redraws through RefreshTextMatrix(Me) before
' calling CalculatePBidOffVol, so the recalculation sees the values just written. Depth and price
' updates apply only when the message symbol matches the symbol this control shows.
Imports TorneRel.Libraries.BroadcastMsg

Partial Public Class wcBidOfferVol
    Inherits System.Windows.Forms.UserControl

#Region "Data EGX"
#Region "Format Data"

#Region "TFEX"

    ''' <summary>
    ''' Message content comes from the oMsg field, so oMsg must already hold the parsed message when
    ''' this is called. Message types other than SC, 5P, 3P, 3S, 3N and 3X match no Case and change
    ''' nothing.
    ''' </summary>
    Private Sub DataInTFEX(ByVal text As String)
        ' Symbol is filled from a different field position depending on the message type, so each
        ' branch reads it itself.
        Dim Symbol As String = ""

        ' One Try wraps every branch. If a conversion fails part way through, the fields written
        ' before it stay in place, and the redraw and recalculation for that message are skipped.
        Try
            Select Case oMsg.MsgType
                Case "SC"
                    ' Market status is stored for every SC message, with no symbol check.
                    CurMarketStatus = oMsg.GetValue(Message.SET_SC.mktstatus)
                Case "5P"  'Bid Offer สำหรับ TFEX เนื่องจาก โครงสร้าง 10 สปริดเพื่อลดความผิดพลาดจาก 10 เหลือ 5 Matrix
                    ' Field 0 carries the symbol, and the fields read below are taken by fixed
                    ' position rather than by named index.
                    Symbol = oMsg.GetValue(0)
                    ' Three guards apply: the depth object must exist, and the symbol must match
                    ' both the object's own Symbol and SymbolList. Otherwise the message is
                    ' ignored.
                    If Not oBidOfferVol Is Nothing Then
                        If oBidOfferVol.Symbol = Symbol Then
                            If SymbolList = Symbol Then
                                ' Field positions within a 5P message: 1 is the side, 2 the level,
                                ' 3 the price and 4 the volume.
                                Dim FIELD_INDEX_BS As Integer = 1
                                Dim FIELD_INDEX_LEVEL As Integer = 2
                                Dim FIELD_INDEX_PRICE As Integer = 3
                                Dim FIELD_INDEX_VOLUME As Integer = 4

                                ' A side code of B updates the bid column and S the offer column.
                                ' Any other code changes no level, but the panel still redraws and
                                ' recalculates.
                                Dim BidOffLV As String = oMsg.GetValue(FIELD_INDEX_BS)
                                Dim Level As String = ChkVal(oMsg.GetValue(FIELD_INDEX_LEVEL))
                                Dim Price As String = ChkVal(oMsg.GetValue(FIELD_INDEX_PRICE))
                                Dim Volume As String = ChkVal(oMsg.GetValue(FIELD_INDEX_VOLUME))
                                ' PrevVal keeps the volume from before this update, so the flash
                                ' check compares old with new rather than new with itself.
                                Dim PrevVal As String = ""
                                With oBidOfferVol
                                    Select Case BidOffLV
                                        Case "B"
                                            ' Level is expected to be 1 to 5. Other numbers match
                                            ' no Case and leave the book as it was, while a
                                            ' non-numeric level makes CInt throw into the outer
                                            ' Catch.
                                            Select Case CInt(Level)
                                                Case 1
                                                    PrevVal = .BidVol1
                                                    .Bid1 = Price
                                                    ' CInt rounds a fractional volume to the nearest
                                                    ' integer with ties going to even, so "12.5" is
                                                    ' stored as 12.
                                                    .BidVol1 = CInt(Volume)

                                                    ' A flash needs three things: the level lies within
                                                    ' the count set by Parameter, flashing is switched
                                                    ' on, and the volume as shown with thousands
                                                    ' separators has changed. For example, 1200 to 1200
                                                    ' does nothing, while 1200 to 1500 flashes. With
                                                    ' Parameter at 3, levels 4 and 5 still update but
                                                    ' never flash.
                                                    If Parameter >= 1 AndAlso FlashBidOffVol AndAlso Format(CType(PrevVal, Double), "#,##0") <> Format(CType(oBidOfferVol.BidVol1, Double), "#,##0") Then
                                                        Dim oC As Color
                                                        ' The flash colour comes from comparing the old and
                                                        ' new volume, and it is handed to the level's
                                                        ' flasher together with BgColor.
                                                        oC = GetCompareBidOffVolColor(PrevVal, oBidOfferVol.BidVol1)
                                                        oFlashBidVolTFEX1.Flash(BgColor, oC)
                                                    End If

                                                Case 2
                                                    PrevVal = .BidVol2
                                                    .Bid2 = Price
                                                    .BidVol2 = CInt(Volume)

                                                    If Parameter >= 2 AndAlso FlashBidOffVol AndAlso Format(CType(PrevVal, Double), "#,##0") <> Format(CType(oBidOfferVol.BidVol2, Double), "#,##0") Then
                                                        Dim oC As Color
                                                        oC = GetCompareBidOffVolColor(PrevVal, oBidOfferVol.BidVol2)
                                                        oFlashBidVolTFEX2.Flash(BgColor, oC)
                                                    End If

                                                Case 3
                                                    PrevVal = .BidVol3
                                                    .Bid3 = Price
                                                    .BidVol3 = CInt(Volume)

                                                    If Parameter >= 3 AndAlso FlashBidOffVol AndAlso Format(CType(PrevVal, Double), "#,##0") <> Format(CType(oBidOfferVol.BidVol3, Double), "#,##0") Then
                                                        Dim oC As Color
                                                        oC = GetCompareBidOffVolColor(PrevVal, oBidOfferVol.BidVol3)
                                                        oFlashBidVolTFEX3.Flash(BgColor, oC)
                                                    End If

                                                Case 4
                                                    PrevVal = .BidVol4
                                                    .Bid4 = Price
                                                    .BidVol4 = CInt(Volume)

                                                    If Parameter >= 4 AndAlso FlashBidOffVol AndAlso Format(CType(PrevVal, Double), "#,##0") <> Format(CType(oBidOfferVol.BidVol4, Double), "#,##0") Then
                                                        Dim oC As Color
                                                        oC = GetCompareBidOffVolColor(PrevVal, oBidOfferVol.BidVol4)
                                                        oFlashBidVolTFEX4.Flash(BgColor, oC)
                                                    End If

                                                Case 5
                                                    PrevVal = .BidVol5
                                                    .Bid5 = Price
                                                    .BidVol5 = CInt(Volume)

                                                    If Parameter >= 5 AndAlso FlashBidOffVol AndAlso Format(CType(PrevVal, Double), "#,##0") <> Format(CType(oBidOfferVol.BidVol5, Double), "#,##0") Then
                                                        Dim oC As Color
                                                        oC = GetCompareBidOffVolColor(PrevVal, oBidOfferVol.BidVol5)
                                                        oFlashBidVolTFEX5.Flash(BgColor, oC)
                                                    End If
                                            End Select

                                        ' The offer side mirrors the bid branch, using the OffVol
                                        ' fields and the oFlashOffVolTFEX flashers.
                                        Case "S"
                                            Select Case CInt(Level)
                                                Case 1
                                                    PrevVal = .OffVol1
                                                    .Off1 = Price
                                                    .OffVol1 = CInt(Volume)

                                                    If Parameter >= 1 AndAlso FlashBidOffVol AndAlso Format(CType(PrevVal, Double), "#,##0") <> Format(CType(oBidOfferVol.OffVol1, Double), "#,##0") Then
                                                        Dim oC As Color
                                                        oC = GetCompareBidOffVolColor(PrevVal, oBidOfferVol.OffVol1)
                                                        oFlashOffVolTFEX1.Flash(BgColor, oC)
                                                    End If
                                                Case 2
                                                    PrevVal = .OffVol2
                                                    .Off2 = Price
                                                    .OffVol2 = CInt(Volume)

                                                    If Parameter >= 2 AndAlso FlashBidOffVol AndAlso Format(CType(PrevVal, Double), "#,##0") <> Format(CType(oBidOfferVol.OffVol2, Double), "#,##0") Then
                                                        Dim oC As Color
                                                        oC = GetCompareBidOffVolColor(PrevVal, oBidOfferVol.OffVol2)
                                                        oFlashOffVolTFEX2.Flash(BgColor, oC)
                                                    End If
                                                Case 3
                                                    PrevVal = .OffVol3
                                                    .Off3 = Price
                                                    .OffVol3 = CInt(Volume)

                                                    If Parameter >= 3 AndAlso FlashBidOffVol AndAlso Format(CType(PrevVal, Double), "#,##0") <> Format(CType(oBidOfferVol.OffVol3, Double), "#,##0") Then
                                                        Dim oC As Color
                                                        oC = GetCompareBidOffVolColor(PrevVal, oBidOfferVol.OffVol3)
                                                        oFlashOffVolTFEX3.Flash(BgColor, oC)
                                                    End If
                                                Case 4
                                                    PrevVal = .OffVol4
                                                    .Off4 = Price
                                                    .OffVol4 = CInt(Volume)

                                                    If Parameter >= 4 AndAlso FlashBidOffVol AndAlso Format(CType(PrevVal, Double), "#,##0") <> Format(CType(oBidOfferVol.OffVol4, Double), "#,##0") Then
                                                        Dim oC As Color
                                                        oC = GetCompareBidOffVolColor(PrevVal, oBidOfferVol.OffVol4)
                                                        oFlashOffVolTFEX4.Flash(BgColor, oC)
                                                    End If
                                                Case 5
                                                    PrevVal = .OffVol5
                                                    .Off5 = Price
                                                    .OffVol5 = CInt(Volume)

                                                    If Parameter >= 5 AndAlso FlashBidOffVol AndAlso Format(CType(PrevVal, Double), "#,##0") <> Format(CType(oBidOfferVol.OffVol5, Double), "#,##0") Then
                                                        Dim oC As Color
                                                        oC = GetCompareBidOffVolColor(PrevVal, oBidOfferVol.OffVol5)
                                                        oFlashOffVolTFEX5.Flash(BgColor, oC)
                                                    End If
                                            End Select
                                    End Select
                                    ' The redraw happens once per message, after the single level
                                    ' has been written, whatever side or level it was.
                                    .RefreshTextMatrix(Me)
                                End With  'oBidOfferVol

                                ' Recalculation follows the redraw so it works from the updated
                                ' book.
                                CalculatePBidOffVol()
                            End If
                        End If
                    End If
                ' A 3P message carries a whole side of the book at once, rather than one level.
                Case "3P"
                    Symbol = oMsg.GetValue(Message.TFEX_3P.Symbol)
                    ' The symbol is matched against m_SymbolList here.
                    If m_SymbolList = Symbol Then

                        ' The side field chooses between replacing the offer levels (S) and the
                        ' bid levels (B). Any other value leaves the book untouched.
                        If oMsg.GetValue(Message.TFEX_3P.BidOff) = "S" Then

                            ' The old volumes of the five levels are copied here before the
                            ' message overwrites them, so the flash checks below compare old with
                            ' new.
                            Dim INFO_OffVol1, INFO_OffVol2, INFO_OffVol3, INFO_OffVol4, INFO_OffVol5 As Double

                            INFO_OffVol1 = 0
                            INFO_OffVol2 = 0
                            INFO_OffVol3 = 0
                            INFO_OffVol4 = 0
                            INFO_OffVol5 = 0

                            ' Server time is kept only when IsDate accepts it. It is then prefixed
                            ' with today's local date, so "10:15:30" becomes today's date as
                            ' yyyy-MM-dd, a space, then 10:15:30. A time that cannot be parsed
                            ' leaves strTimeOfServer unchanged.
                            Dim strTime As String = oMsg.GetValue(Message.TFEX_3P.TimeOfServer)
                            If IsDate(strTime) = True Then ' perform the conversion
                                strTime = Now.ToString("yyyy-MM-dd") & " " & strTime
                                strTimeOfServer = strTime
                            End If

                            With oBidOfferVol
                                ' These values come from the shared book object, which at this
                                ' point still holds the previous update.
                                INFO_OffVol1 = .OffVol1
                                INFO_OffVol2 = .OffVol2
                                INFO_OffVol3 = .OffVol3
                                INFO_OffVol4 = .OffVol4
                                INFO_OffVol5 = .OffVol5

                                ' Levels 1 to 3 are required. A missing or non-numeric field here
                                ' throws to the outer Catch and drops the whole message, leaving
                                ' any levels already written.
                                .OffVol1 = CInt(ChkVal(oMsg.GetValue(Message.TFEX_3P.OffVol1)))
                                .OffVol2 = CInt(ChkVal(oMsg.GetValue(Message.TFEX_3P.OffVol2)))
                                .OffVol3 = CInt(ChkVal(oMsg.GetValue(Message.TFEX_3P.OffVol3)))
                                .Off1 = ChkVal(oMsg.GetValue(Message.TFEX_3P.OffPri1))
                                .Off2 = ChkVal(oMsg.GetValue(Message.TFEX_3P.OffPri2))
                                .Off3 = ChkVal(oMsg.GetValue(Message.TFEX_3P.OffPri3))

                                ' Levels 4 and 5 are optional: errors are swallowed, so a message
                                ' carrying only three levels still updates the first three. The
                                ' assignments run in order, so if OffVol5 fails, OffVol4 is
                                ' already new while both prices keep their old values.
                                Try
                                    .OffVol4 = CInt(ChkVal(oMsg.GetValue(Message.TFEX_3P.OffVol4)))
                                    .OffVol5 = CInt(ChkVal(oMsg.GetValue(Message.TFEX_3P.OffVol5)))

                                    .Off4 = ChkVal(oMsg.GetValue(Message.TFEX_3P.OffPri4))
                                    .Off5 = ChkVal(oMsg.GetValue(Message.TFEX_3P.OffPri5))
                                Catch ex As Exception
                                    ' NOTHING
                                End Try

                                ' The same flash rule as 5P is applied to each level in turn. A
                                ' level that kept its old value compares equal and does not flash.
                                If FlashBidOffVol = True AndAlso Parameter >= 1 AndAlso Format(CType(INFO_OffVol1, Double), "#,##0") <> Format(CType(oBidOfferVol.OffVol1, Double), "#,##0") Then
                                    Dim oC As Color = GetCompareBidOffVolColor(INFO_OffVol1, oBidOfferVol.OffVol1)
                                    oFlashOffVolTFEX1.Flash(BgColor, oC)
                                End If
                                If FlashBidOffVol = True AndAlso Parameter >= 2 AndAlso Format(CType(INFO_OffVol2, Double), "#,##0") <> Format(CType(oBidOfferVol.OffVol2, Double), "#,##0") Then
                                    Dim oC As Color = GetCompareBidOffVolColor(INFO_OffVol2, oBidOfferVol.OffVol2)
                                    oFlashOffVolTFEX2.Flash(BgColor, oC)
                                End If
                                If FlashBidOffVol = True AndAlso Parameter >= 3 AndAlso Format(CType(INFO_OffVol3, Double), "#,##0") <> Format(CType(oBidOfferVol.OffVol3, Double), "#,##0") Then
                                    Dim oC As Color = GetCompareBidOffVolColor(INFO_OffVol3, oBidOfferVol.OffVol3)
                                    oFlashOffVolTFEX3.Flash(BgColor, oC)
                                End If
                                If FlashBidOffVol = True AndAlso Parameter >= 4 AndAlso Format(CType(INFO_OffVol4, Double), "#,##0") <> Format(CType(oBidOfferVol.OffVol4, Double), "#,##0") Then
                                    Dim oC As Color = GetCompareBidOffVolColor(INFO_OffVol4, oBidOfferVol.OffVol4)
                                    oFlashOffVolTFEX4.Flash(BgColor, oC)
                                End If
                                If FlashBidOffVol = True AndAlso Parameter >= 5 AndAlso Format(CType(INFO_OffVol5, Double), "#,##0") <> Format(CType(oBidOfferVol.OffVol5, Double), "#,##0") Then
                                    Dim oC As Color = GetCompareBidOffVolColor(INFO_OffVol5, oBidOfferVol.OffVol5)
                                    oFlashOffVolTFEX5.Flash(BgColor, oC)
                                End If
                                ' The redraw comes after all five levels are written, then the
                                ' book is recalculated.
                                .RefreshTextMatrix(Me)
                            End With  'oBidOfferVol
                            CalculatePBidOffVol()

                        ElseIf oMsg.GetValue(Message.TFEX_3P.BidOff) = "B" Then
                            ' The bid branch mirrors the offer branch. Here the time is read
                            ' before the volumes are saved, which makes no difference because
                            ' neither step uses the other.
                            Dim strTime As String = oMsg.GetValue(Message.TFEX_3P.TimeOfServer)
                            If IsDate(strTime) = True Then ' perform the conversion
                                strTime = Now.ToString("yyyy-MM-dd") & " " & strTime
                                strTimeOfServer = strTime
                            End If

                            Dim INFO_BidVol1, INFO_BidVol2, INFO_BidVol3, INFO_BidVol4, INFO_BidVol5 As Double

                            INFO_BidVol1 = 0
                            INFO_BidVol2 = 0
                            INFO_BidVol3 = 0
                            INFO_BidVol4 = 0
                            INFO_BidVol5 = 0

                            ' The previous bid volumes are taken from the shared book before the
                            ' message replaces them.
                            With oBidOfferVol
                                INFO_BidVol1 = .BidVol1
                                INFO_BidVol2 = .BidVol2
                                INFO_BidVol3 = .BidVol3
                                INFO_BidVol4 = .BidVol4
                                INFO_BidVol5 = .BidVol5

                                ' Bid levels 1 to 3 are required in the same way as the offer
                                ' levels.
                                .BidVol1 = CInt(ChkVal(oMsg.GetValue(Message.TFEX_3P.BidVol1)))
                                .BidVol2 = CInt(ChkVal(oMsg.GetValue(Message.TFEX_3P.BidVol2)))
                                .BidVol3 = CInt(ChkVal(oMsg.GetValue(Message.TFEX_3P.BidVol3)))
                                .Bid1 = ChkVal(oMsg.GetValue(Message.TFEX_3P.BidPri1))
                                .Bid2 = ChkVal(oMsg.GetValue(Message.TFEX_3P.BidPri2))
                                .Bid3 = ChkVal(oMsg.GetValue(Message.TFEX_3P.BidPri3))

                                ' Bid levels 4 and 5 are optional, and a failure part way through
                                ' leaves the same partial update as on the offer side.
                                Try
                                    .BidVol4 = CInt(ChkVal(oMsg.GetValue(Message.TFEX_3P.BidVol4)))
                                    .BidVol5 = CInt(ChkVal(oMsg.GetValue(Message.TFEX_3P.BidVol5)))

                                    .Bid4 = ChkVal(oMsg.GetValue(Message.TFEX_3P.BidPri4))
                                    .Bid5 = ChkVal(oMsg.GetValue(Message.TFEX_3P.BidPri5))
                                Catch ex As Exception
                                    ' NOTHING
                                End Try

                                ' There is one flash check per level, gated by Parameter and
                                ' FlashBidOffVol and comparing the displayed old and new volumes.
                                If FlashBidOffVol = True AndAlso Parameter >= 1 AndAlso Format(CType(INFO_BidVol1, Double), "#,##0") <> Format(CType(oBidOfferVol.BidVol1, Double), "#,##0") Then
                                    Dim oC As Color = GetCompareBidOffVolColor(INFO_BidVol1, oBidOfferVol.BidVol1)
                                    oFlashBidVolTFEX1.Flash(BgColor, oC)
                                End If
                                If FlashBidOffVol = True AndAlso Parameter >= 2 AndAlso Format(CType(INFO_BidVol2, Double), "#,##0") <> Format(CType(oBidOfferVol.BidVol2, Double), "#,##0") Then
                                    Dim oC As Color = GetCompareBidOffVolColor(INFO_BidVol2, oBidOfferVol.BidVol2)
                                    oFlashBidVolTFEX2.Flash(BgColor, oC)
                                End If
                                If FlashBidOffVol = True AndAlso Parameter >= 3 AndAlso Format(CType(INFO_BidVol3, Double), "#,##0") <> Format(CType(oBidOfferVol.BidVol3, Double), "#,##0") Then
                                    Dim oC As Color = GetCompareBidOffVolColor(INFO_BidVol3, oBidOfferVol.BidVol3)
                                    oFlashBidVolTFEX3.Flash(BgColor, oC)
                                End If
                                If FlashBidOffVol = True AndAlso Parameter >= 4 AndAlso Format(CType(INFO_BidVol4, Double), "#,##0") <> Format(CType(oBidOfferVol.BidVol4, Double), "#,##0") Then
                                    Dim oC As Color = GetCompareBidOffVolColor(INFO_BidVol4, oBidOfferVol.BidVol4)
                                    oFlashBidVolTFEX4.Flash(BgColor, oC)
                                End If
                                If FlashBidOffVol = True AndAlso Parameter >= 5 AndAlso Format(CType(INFO_BidVol5, Double), "#,##0") <> Format(CType(oBidOfferVol.BidVol5, Double), "#,##0") Then
                                    Dim oC As Color = GetCompareBidOffVolColor(INFO_BidVol5, oBidOfferVol.BidVol5)
                                    oFlashBidVolTFEX5.Flash(BgColor, oC)
                                End If
                                .RefreshTextMatrix(Me)
                            End With  'oBidOfferVol

                            CalculatePBidOffVol()
                        End If
                    End If
                ' A 3S message updates the last price and the price limits for the shown symbol.
                Case "3S"
                    Dim DATA_Prev As Double = 0
                    Symbol = oMsg.GetValue(Message.TFEX_3S.Symbol)
                    If Symbol = m_SymbolList Then
                        With oBidOfferVol
                            ' The last price is converted to Double. A non-numeric value throws to
                            ' the outer Catch before the limits are touched.
                            .Last = CType(ChkVal(oMsg.GetValue(Message.TFEX_3S.LastPrice)), Double)

                            ' Ceiling and floor are taken by position from the last two fields,
                            ' not by named index. With 20 fields they are fields 18 and 19, so
                            ' these two values must be the final fields of the message.
                            .Ceiling = CType(ChkVal(oMsg.GetValue(oMsg.GetFieldCount() - 2)), Double)
                            .Floor = CType(ChkVal(oMsg.GetValue(oMsg.GetFieldCount() - 1)), Double)

                            .RefreshTextMatrix(Me)
                        End With
                        CalculatePBidOffVol()
                    End If
                ' A 3N message sets the reference price stored as Prev and, when present, the
                ' limits.
                Case "3N"
                    Symbol = oMsg.GetValue(Message.TFEX_3N.Symbol)
                    If Symbol = m_SymbolList Then
                        With oBidOfferVol
                            ' The reference is stored as received, without passing through ChkVal.
                            .Prev = oMsg.GetValue(Message.TFEX_3N.Reference)
                            ' Limits are read only when the message has more than 15 fields. With
                            ' exactly 15, Ceiling and Floor keep their earlier values.
                            If oMsg.GetFieldCount() > 15 Then
                                .Ceiling = ChkVal(oMsg.GetValue(Message.TFEX_3N.Ceiling))
                                .Floor = ChkVal(oMsg.GetValue(Message.TFEX_3N.Floor))
                            End If

                            .RefreshTextMatrix(Me)
                        End With
                        CalculatePBidOffVol()
                    End If
                ' A 3X message carries only the ceiling and floor for the symbol.
                Case "3X"
                    Symbol = oMsg.GetValue(Message.TFEX_3X.Symbol)
                    If Symbol = m_SymbolList Then
                        With oBidOfferVol
                            ' Both limits pass through ChkVal before assignment, then the panel
                            ' redraws and recalculates as in the other branches.
                            .Ceiling = ChkVal(oMsg.GetValue(Message.TFEX_3X.Ceiling))
                            .Floor = ChkVal(oMsg.GetValue(Message.TFEX_3X.Floor))
                            .RefreshTextMatrix(Me)
                        End With  'oBidOfferVol
                        CalculatePBidOffVol()
                    End If
            End Select
        Catch ex As Exception


            ' The declaring type and method signature are logged together with the exception.
            ' Nothing is rethrown, so the exception does not leave this method.
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub
#End Region

#End Region

#End Region
End Class
