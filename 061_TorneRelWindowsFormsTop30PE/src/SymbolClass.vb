''' <summary>
''' Holds one symbol's quote fields and paints them into one row of the wcTop30PE grid, either
''' through the form's RefreshFontColor and RefreshTextMatrix helpers or by writing the grid's
''' ForeColorMatrix and TextMatrix cells directly. Both painting methods make the same choices: the
''' Symbol and Last colour depends on Prev, Ceiling and Floor, Chg is coloured by comparing it with
''' zero, and volume is scaled by BoardLot unless DisplayVolume is set. Row must be set before
''' painting because every cell address uses it, and an empty Symbol makes both methods do nothing.
''' clsPermission has no members.
''' </summary>
Public Class clsPermission

End Class

Public Class clsSymbol
    Dim strSymbol As String
    Dim dblLast As Double
    Dim dblChg As Double
    Dim dblPE As Double
    ''' <summary>
    ''' Because Row is a Byte, a symbol can only sit in grid rows 0 to 255; the same value is the
    ''' grid row index and, minus one, the rank printed before the symbol.
    ''' </summary>
    Dim bytRow As Byte
    Dim dblCeiling As Double
    Dim dblAccVal As Double
    Dim dblFloor As Double
    Dim dblAvgVal5 As Double
    Dim dblAccVol As Double
    Dim dblPrev As Double
    ''' <summary>
    ''' Defaults to 1 so that, until a board lot is assigned, multiplying AccVol by it leaves the
    ''' displayed volume unchanged.
    ''' </summary>
    Dim intBoardLot As Integer = 1
    Public Property BoardLot() As Integer
        Get
            Return intBoardLot
        End Get
        Set(ByVal value As Integer)
            ' Every setter here follows this pattern: the inequality test only skips storing an
            ' equal value, so the result matches a plain assignment and nothing else is triggered.
            If intBoardLot <> value Then
                intBoardLot = value
            End If
        End Set
    End Property
    Public Property Prev() As Double
        Get
            Return dblPrev
        End Get
        Set(ByVal value As Double)
            If dblPrev <> value Then
                dblPrev = value
            End If
        End Set
    End Property
    Public Property AccVol() As Double
        Get
            Return dblAccVol
        End Get
        Set(ByVal value As Double)
            If dblAccVol <> value Then
                dblAccVol = value
            End If
        End Set
    End Property
    Public Property AvgVal5() As Double
        Get
            Return dblAvgVal5
        End Get
        Set(ByVal value As Double)
            If dblAvgVal5 <> value Then
                dblAvgVal5 = value
            End If
        End Set
    End Property
    Public Property AccVal() As Double
        Get
            Return dblAccVal
        End Get
        Set(ByVal value As Double)
            If dblAccVal <> value Then
                dblAccVal = value
            End If
        End Set
    End Property
    Public Property Ceiling() As Double
        Get
            Return dblCeiling
        End Get
        Set(ByVal value As Double)
            If dblCeiling <> value Then
                dblCeiling = value
            End If
        End Set
    End Property
    Public Property Floor() As Double
        Get
            Return dblFloor
        End Get
        Set(ByVal value As Double)
            If dblFloor <> value Then
                dblFloor = value
            End If
        End Set
    End Property
    Public Property Row() As Byte
        Get
            Return bytRow
        End Get
        Set(ByVal value As Byte)
            If bytRow <> value Then
                bytRow = value
            End If
        End Set
    End Property
    Public Property PE() As Double
        Get
            Return dblPE
        End Get
        Set(ByVal value As Double)
            If dblPE <> value Then
                dblPE = value
            End If
        End Set
    End Property
    Public Property Symbol() As String
        Get
            Return strSymbol
        End Get
        Set(ByVal value As String)
            ' Visual Basic string comparison treats Nothing and "" as equal, so assigning "" to an
            ' unset Symbol leaves it Nothing; the painting methods' Symbol <> "" test treats both
            ' as empty.
            If strSymbol <> value Then
                strSymbol = value
            End If
        End Set
    End Property
    Public Property Last() As Double
        Get
            Return dblLast
        End Get
        Set(ByVal value As Double)
            If dblLast <> value Then
                dblLast = value
            End If
        End Set
    End Property
    Public Property Chg() As Double
        Get
            Return dblChg
        End Get
        Set(ByVal value As Double)
            If dblChg <> value Then
                dblChg = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Repaints this symbol's row through the form's helper methods, while AddDataToGrid makes the
    ''' same colour and text choices but writes the grid cells directly; a change to colours or
    ''' formats in one needs the same change in the other.
    ''' </summary>
    Public Sub RefreshTextMatrix(wcTop30PE As wcTop30PE)
        Dim oColor As Color
        Try
            If Symbol <> "" Then
                With wcTop30PE
                    'Set oGridList Row Column 3
                    .oGridList.TextUnderlineMatrix(Row, idx.Chg) = True
                    'Set oGridList Row Column 2
                    .oGridList.TextUnderlineMatrix(Row, idx.Last) = True

                    ' Order matters: a zero Last or Prev wins over the limit checks, and hitting
                    ' Ceiling or Floor wins over the normal comparison; e.g. Prev 10, Last 12,
                    ' Ceiling 12 gives CeilingColor, while Last 11 would go to GetCompareColor(10,
                    ' 11).
                    If Last = 0 OrElse Prev = 0 Then
                        oColor = .NoChgColor
                    ElseIf Last = Ceiling Then
                        oColor = .CeilingColor
                    ElseIf Last = Floor Then
                        oColor = .FloorColor
                    Else
                        oColor = .GetCompareColor(Prev, Last)
                    End If

                    'Set Text Color
                    .RefreshFontColor(Row, idx.Symbol, oColor)
                    .RefreshFontColor(Row, idx.Last, oColor)
                    ' Symbol and Last share the price colour chosen above, but Chg gets its own
                    ' colour from comparing it with zero.
                    oColor = .GetCompareColor(0, Chg)
                    .RefreshFontColor(Row, idx.Chg, oColor)
                    .RefreshFontColor(Row, idx.AccVal, .ValueColor)
                    .RefreshFontColor(Row, idx.PE, .ValueColor)
                    .RefreshFontColor(Row, idx.AvgVal5, .ValueColor)
                    .RefreshFontColor(Row, idx.AccVol, .VolumeColor)

                    ' The label is the rank Row - 1 followed by the symbol, so Row 3 with Symbol
                    ' ABC shows "2. ABC".
                    .RefreshTextMatrix(Row, idx.Symbol, CStr(Row - 1) & ". " & Symbol)
                    ' Value columns carry no decimals, so an AccVal of 1234567.6 is shown rounded
                    ' as 1,234,568 in a culture using comma grouping.
                    .RefreshTextMatrix(Row, idx.AccVal, Format(AccVal, "#,##0"))
                    .RefreshTextMatrix(Row, idx.Last, Format(Last, "#,##0.00"))
                    ' Without a previous price the change text is N/A, though its colour is still
                    ' taken from Chg above.
                    If Prev <> 0 Then
                        .RefreshTextMatrix(Row, idx.Chg, Format(Chg, "#,##0.00"))
                    Else
                        .RefreshTextMatrix(Row, idx.Chg, "N/A")
                    End If
                    .RefreshTextMatrix(Row, idx.PE, Format(PE, "#,##0.00"))
                    .RefreshTextMatrix(Row, idx.AvgVal5, Format(AvgVal5, "#,##0.00"))
                    ' When DisplayVolume is False the volume is scaled by BoardLot, e.g. AccVol
                    ' 250 with BoardLot 100 shows 25,000; otherwise AccVol is shown as stored.
                    If .DisplayVolume = False Then
                        .RefreshTextMatrix(Row, idx.AccVol, Format((AccVol * BoardLot), "#,##0"))
                    Else
                        .RefreshTextMatrix(Row, idx.AccVol, Format(AccVol, "#,##0"))
                    End If
                End With
            End If
        Catch ex As Exception
            ' Rethrows as a plain Exception whose message is prefixed with the class and method
            ' name, so callers can tell where the failure came from.
            Throw New Exception("clsSymbol Sub RefreshTextMatrix " & ex.Message)
        End Try
    End Sub


    Public Sub AddDataToGrid(wcTop30PE As wcTop30PE)
        Dim oColor As Color
        Try
            If Symbol <> "" Then
                With wcTop30PE
                    'Set oGridList Row Column 3
                    .oGridList.TextUnderlineMatrix(Row, idx.Chg) = True
                    'Set oGridList Row Column 2
                    .oGridList.TextUnderlineMatrix(Row, idx.Last) = True

                    If Last = 0 OrElse Prev = 0 Then
                        oColor = .NoChgColor
                    ElseIf Last = Ceiling Then
                        oColor = .CeilingColor
                    ElseIf Last = Floor Then
                        oColor = .FloorColor
                    Else
                        oColor = .GetCompareColor(Prev, Last)
                    End If

                    'Set Text Color
                    .oGridList.ForeColorMatrix(Row, idx.Symbol) = oColor
                    ' Colours and text here are assigned straight to the grid's ForeColorMatrix
                    ' and TextMatrix, without going through the form's refresh helpers.
                    .oGridList.ForeColorMatrix(Row, idx.Last) = oColor
                    oColor = .GetCompareColor(0, Chg)
                    .oGridList.ForeColorMatrix(Row, idx.Chg) = oColor
                    .oGridList.ForeColorMatrix(Row, idx.AccVal) = .ValueColor
                    .oGridList.ForeColorMatrix(Row, idx.PE) = .ValueColor
                    .oGridList.ForeColorMatrix(Row, idx.AvgVal5) = .ValueColor
                    .oGridList.ForeColorMatrix(Row, idx.AccVol) = .VolumeColor

                    .oGridList.TextMatrix(Row, idx.Symbol) = CStr(Row - 1) & ". " & Symbol
                    .oGridList.TextMatrix(Row, idx.AccVal) = Format(AccVal, "#,##0")
                    .oGridList.TextMatrix(Row, idx.Last) = Format(Last, "#,##0.00")
                    If Prev <> 0 Then
                        .oGridList.TextMatrix(Row, idx.Chg) = Format(Chg, "#,##0.00")
                    Else
                        .oGridList.TextMatrix(Row, idx.Chg) = "N/A"
                    End If
                    .oGridList.TextMatrix(Row, idx.PE) = Format(PE, "#,##0.00")
                    .oGridList.TextMatrix(Row, idx.AvgVal5) = Format(AvgVal5, "#,##0.00")
                    If .DisplayVolume = False Then
                        .oGridList.TextMatrix(Row, idx.AccVol) = Format((AccVol * BoardLot), "#,##0")
                    Else
                        .oGridList.TextMatrix(Row, idx.AccVol) = Format(AccVol, "#,##0")
                    End If
                End With
            End If
        Catch ex As Exception
            Throw New Exception("clsSymbol Sub AddDataToGrid " & ex.Message)
        End Try
    End Sub

End Class
