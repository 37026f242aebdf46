' Handles the asynchronous web-service reply for one symbol by turning a semicolon-separated quote
' string into a new clsBidOfferVol, read by position in one of two field layouts chosen by
' m_BidOfferVolType. An accepted reply also updates the shared strDecimal and, for SET, FullName,
' then drives CalculatePBidOffVol, LoadTextMatrix and a PictureBox1 redraw. Whatever happens, the
' Finally block refreshes PictureBox2, sets FlagGetWS and raises LoadComplete, so callers can rely
' on that event for SET and TFEX requests.
Imports clsGridList
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.BroadcastMsg
Imports System.Reflection
Imports TorneRel.Libraries.EncryptCharacter

Partial Public Class wcBidOfferVol
    Inherits System.Windows.Forms.UserControl

    Private Sub ws_ReturnValueCompleted(sender As Object, e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted

        Dim strArr() As String = Nothing
        Dim strResult As String = ""
        Try
            Try
                ' Reading e.Result throws when the asynchronous call failed or was cancelled;
                ' mapping that to "error" makes the acceptance check below reject it.
                strResult = e.Result
            Catch ex As Exception
                strResult = "error"
            End Try

            ' A reply is accepted only if it is non-empty and contains neither "error" nor
            ' "exception" in any letter case; for example "Exception: timeout" is rejected and the
            ' previous oBidOfferVol is left untouched.
            If Not (strResult = "" _
                OrElse InStr(strResult.ToLower, "error") > 0 _
                OrElse InStr(strResult.ToLower, "exception") > 0) Then
                ' Every accepted reply gets a fresh object, so no book level from an earlier reply
                ' survives; the preset Symbol is overwritten from the reply below.
                oBidOfferVol = Nothing
                oBidOfferVol = New clsBidOfferVol
                oBidOfferVol.Symbol = m_SymbolList

                RaiseEvent GetDateTimeServer()

                ' Fields are positional; an index past the end of a short reply throws into the
                ' outer handler unless it falls inside one of the inner Try blocks.
                strArr = strResult.Split(";"c)
                With oBidOfferVol
                    ' In the SET layout, index 0 is the encoded symbol, 1 to 6 are bid
                    ' price/volume pairs, 7 to 12 are offer pairs, 14 is Prev, 15 is Ceiling, 16
                    ' is Floor, 17 to 19 are the name, board lot and Last, and index 13 is
                    ' skipped.
                    If m_BidOfferVolType = enumBidOfferVolType.BOVolSET Then
                        .Symbol = oEncryptDecrypt.Decode(strArr(0))
                        .BidVol1 = ChkVal(strArr(2))
                        .Bid1 = ChkVal(strArr(1))
                        .Bid2 = ChkVal(strArr(3))
                        .BidVol2 = ChkVal(strArr(4))
                        .Bid3 = ChkVal(strArr(5))
                        .BidVol3 = ChkVal(strArr(6))
                        .OffVol1 = ChkVal(strArr(8))
                        ' SET prices always use two decimals; strDecimal keeps a copy for code
                        ' outside this object.
                        .Decimal = "#,##0.00"
                        strDecimal = .Decimal
                        .Off1 = ChkVal(strArr(7))
                        .Off2 = ChkVal(strArr(9))
                        .OffVol2 = ChkVal(strArr(10))
                        .Off3 = ChkVal(strArr(11))
                        .OffVol3 = ChkVal(strArr(12))
                        .Prev = ChkVal(strArr(14))
                        .Ceiling = ChkVal(strArr(15))
                        ' A zero ceiling or floor is replaced by 99999 or -0.01, so neither limit
                        ' is kept as zero.
                        If .Ceiling = 0 Then
                            .Ceiling = 99999
                        End If
                        .Floor = ChkVal(strArr(16))
                        If .Floor = 0 Then
                            .Floor = -0.01
                        End If
                        .FullNameSet = strArr(17)
                        FullName = .FullNameSet
                        .BoardLot = ChkVal(strArr(18))
                        .Last = ChkVal(strArr(19))
                        ' With no previous close, the IPO price is looked up by the decoded symbol
                        ' instead.
                        If .Prev = 0 Then
                            .IPO = GetIPOPrice(.Symbol)
                        End If
                        ' Levels 4 to 10 take four indices each, starting at 20+4*(level-4); for
                        ' example, level 6 reads 28 to 31. A shorter reply stops at the first
                        ' missing index without an error, and later levels keep their defaults.
                        Try
                            .Bid4 = ChkVal(strArr(20))
                            .BidVol4 = ChkVal(strArr(21))
                            .Off4 = ChkVal(strArr(22))
                            .OffVol4 = ChkVal(strArr(23))

                            .Bid5 = ChkVal(strArr(24))
                            .BidVol5 = ChkVal(strArr(25))
                            .Off5 = ChkVal(strArr(26))
                            .OffVol5 = ChkVal(strArr(27))

                            .Bid6 = ChkVal(strArr(28))
                            .BidVol6 = ChkVal(strArr(29))
                            .Off6 = ChkVal(strArr(30))
                            .OffVol6 = ChkVal(strArr(31))

                            .Bid7 = ChkVal(strArr(32))
                            .BidVol7 = ChkVal(strArr(33))
                            .Off7 = ChkVal(strArr(34))
                            .OffVol7 = ChkVal(strArr(35))

                            .Bid8 = ChkVal(strArr(36))
                            .BidVol8 = ChkVal(strArr(37))
                            .Off8 = ChkVal(strArr(38))
                            .OffVol8 = ChkVal(strArr(39))

                            .Bid9 = ChkVal(strArr(40))
                            .BidVol9 = ChkVal(strArr(41))
                            .Off9 = ChkVal(strArr(42))
                            .OffVol9 = ChkVal(strArr(43))

                            .Bid10 = ChkVal(strArr(44))
                            .BidVol10 = ChkVal(strArr(45))
                            .Off10 = ChkVal(strArr(46))
                            .OffVol10 = ChkVal(strArr(47))
                            If strArr.Length >= 49 Then
                                .OrderBookStateCode = strArr(48)
                            End If
                        Catch ex As Exception

                        End Try

                        ' Index 49 is outside the inner Try, so a value that CBool cannot convert
                        ' goes to the outer handler.
                        If strArr.Length >= 50 Then
                            .ReceivedOrderBookStateFromSC = CBool(strArr(49))
                        End If
                    Else
                        ' Any type other than SET uses this layout: the plain symbol, Last at 1, a
                        ' decimal format derived from Last's text, bids at 2 to 7, offers at 8 to
                        ' 13, Prev at 14, limits at 16 and 17, and levels 4 to 5 grouped as both
                        ' bids and then both offers.
                        .Symbol = strArr(0)
                        .Last = ChkVal(strArr(1))
                        .BidVol1 = ChkVal(strArr(3))
                        .Decimal = mdlFunction.InitialDecimal(strArr(1))
                        strDecimal = .Decimal
                        .Bid1 = ChkVal(strArr(2))
                        .Bid2 = ChkVal(strArr(4))
                        .BidVol2 = ChkVal(strArr(5))
                        .Bid3 = ChkVal(strArr(6))
                        .BidVol3 = ChkVal(strArr(7))
                        .OffVol1 = ChkVal(strArr(9))
                        .Off1 = ChkVal(strArr(8))
                        .Off2 = ChkVal(strArr(10))
                        .OffVol2 = ChkVal(strArr(11))
                        .Off3 = ChkVal(strArr(12))
                        .OffVol3 = ChkVal(strArr(13))
                        .Prev = ChkVal(strArr(14))

                        .Ceiling = ChkVal(strArr(16))
                        If .Ceiling = 0 Then
                            .Ceiling = 99999
                        End If
                        .Floor = ChkVal(strArr(17))
                        If .Floor = 0 Then
                            .Floor = -0.01
                        End If
                        Try
                            .Bid4 = ChkVal(strArr(18))
                            .BidVol4 = ChkVal(strArr(19))
                            .Bid5 = ChkVal(strArr(20))
                            .BidVol5 = ChkVal(strArr(21))
                            .Off4 = ChkVal(strArr(22))
                            .OffVol4 = ChkVal(strArr(23))
                            .Off5 = ChkVal(strArr(24))
                            .OffVol5 = ChkVal(strArr(25))

                            .InstrumentClassId = strArr(26)
                            .MarketCodeId = strArr(27)
                        Catch ex As Exception

                        End Try
                    End If
                End With
            End If

            ' ItemChange is raised for rejected replies too, once the control is loaded.
            If bLoaded Then
                RaiseEvent ItemChange(m_SymbolList, m_BidOfferVolType)
            End If

            ' The same acceptance test guards the recalculation and redraw, so a rejected reply
            ' leaves the displayed book as it was.
            If Not (strResult = "" _
                   OrElse InStr(strResult.ToLower, "error") > 0 _
                   OrElse InStr(strResult.ToLower, "exception") > 0) Then
                Call CalculatePBidOffVol()
                With oBidOfferVol
                    .LoadTextMatrix(Me)
                End With
                PictureBox1.Refresh()
            End If

        Catch ex As Exception
            ' The report names the declaring type and this method's signature.
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString, ex, "")
        Finally
            ' This runs even after an exception; LoadComplete fires only for SET or TFEX, and any
            ' other type value gets none.
            PictureBox2.Refresh()
            FlagGetWS = True
            If Me.m_BidOfferVolType = enumBidOfferVolType.BOVolSET Then
                RaiseEvent LoadComplete(m_SymbolList, "SET")
            ElseIf Me.m_BidOfferVolType = enumBidOfferVolType.BOVolTFEX Then
                RaiseEvent LoadComplete(m_SymbolList, "TFEX")
            End If
        End Try
    End Sub

End Class
