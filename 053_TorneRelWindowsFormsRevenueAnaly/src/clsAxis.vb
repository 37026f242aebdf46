' Paints a revenue bar chart: a framed plot in the upper half of the area given by Width and
' Height, ten dotted grid steps with value labels down the left, and bars taken from ListGroup,
' either one per group when comparing by year or one per series inside each group when comparing
' by quarter. DrawAxis gets the data extremes from GetMaxValue and GetMinValue, turns their span
' into a rounded value per grid step with CalculateMaxScale, and places the zero line y0 so
' mixed-sign data has room above and below it. It then writes each bar's Top, Left, Width, Height
' and Color into the clsGroup or clsSeries object and has that object paint itself. ListGroup,
' Width and Height must be set before DrawAxis runs; the two font fields exist only during a
' DrawAxis call.
Imports System.Drawing.Drawing2D


Public Class clsAxis
    Private m_Width As Single
    Private m_Height As Single
    ''' <summary>
    ''' Bars to draw. In Year mode each clsGroup is one bar; in Quadrant mode each group is one
    ''' quarter and every item of its ListSeries is a bar. DrawAxis writes layout and colour back
    ''' into these objects, so the caller's objects are modified, and the setter stores the caller's
    ''' list reference itself.
    ''' </summary>
    Private m_ListGroup As New List(Of clsGroup)
    Public m_BgColor As Color = Color.Black
    ''' <summary>
    ''' DrawAxis builds its fonts from these on every call, at m_FontSize - 2 regular and m_FontSize
    ''' - 1 bold; a size of 2 or less gives a non-positive font size, the Font constructor throws,
    ''' and the Catch in DrawAxis ends the drawing.
    ''' </summary>
    Public m_FontSize As Integer = 10
    Public m_FontName As String = "ARIAL"
    ''' <summary>
    ''' Created at the start of DrawAxis and disposed at its end, so between calls they hold
    ''' disposed fonts.
    ''' </summary>
    Private m_Font As Font
    Private m_FontQ As Font
    ''' <summary>
    ''' Colours returned by GetCompareColor for a rise, a fall and no change.
    ''' </summary>
    Public m_ColorUp As Color = Color.LimeGreen
    Public m_ColorDown As Color = Color.Red
    Public m_ColorNoChg As Color = Color.Yellow
    ''' <summary>
    ''' Pen colours in DrawAxis: m_GridColor frames the plot, m_ScaleColor draws the scale text and
    ''' the zero line, and m_ColorScaleLine draws the dotted step lines and the separators between
    ''' quarters.
    ''' </summary>
    Public m_GridColor As Color = Color.DarkGray
    Public m_ScaleColor As Color = Color.Yellow
    Public m_ColorScaleLine As Color = ColorTranslator.FromHtml("#333333")


    ''' <summary>
    ''' Bar colours indexed by how many years a bar's name lies before the current year, 0 being the
    ''' current year; any distance outside 0 to 20, including a future year, gets YearColorDefalut.
    ''' </summary>
    Private YearColor0 As Color = Color.Chocolate
    Private YearColor1 As Color = Color.LimeGreen
    Private YearColor2 As Color = Color.DodgerBlue
    Private YearColor3 As Color = Color.Red
    Private YearColor4 As Color = Color.Violet
    Private YearColor5 As Color = Color.Yellow
    Private YearColor6 As Color = ColorTranslator.FromHtml("#CD853F") 'Peru
    Private YearColor7 As Color = ColorTranslator.FromHtml("#4169E1") 'RoyalBlue
    Private YearColor8 As Color = ColorTranslator.FromHtml("#9400D3") 'DarkViolet
    Private YearColor9 As Color = ColorTranslator.FromHtml("#FF1493") 'DeepPink
    Private YearColor10 As Color = ColorTranslator.FromHtml("#00BFFF") 'DeepSkyBlue

    Private YearColor11 As Color = ColorTranslator.FromHtml("#FAEBD7") 'AntiqueWhite
    Private YearColor12 As Color = ColorTranslator.FromHtml("#7FFFD4") 'Aquamarine
    Private YearColor13 As Color = ColorTranslator.FromHtml("#FFA07A") 'LightSalmon
    Private YearColor14 As Color = ColorTranslator.FromHtml("#A52A2A") 'Brown
    Private YearColor15 As Color = ColorTranslator.FromHtml("#9370DB") 'MediumPurple
    Private YearColor16 As Color = ColorTranslator.FromHtml("#FF6347") 'Tomato
    Private YearColor17 As Color = ColorTranslator.FromHtml("#00008B") 'DarkBlue
    Private YearColor18 As Color = ColorTranslator.FromHtml("#008B8B") 'DarkCyan
    Private YearColor19 As Color = ColorTranslator.FromHtml("#B8860B") 'DarkGoldenrod
    Private YearColor20 As Color = ColorTranslator.FromHtml("#556B2F") 'DarkOliveGreen

    Private YearColorDefalut As Color = Color.White

    ''' <summary>
    ''' Number of equal grid steps in the plot; CalculateMaxScale divides its rounded top by its own
    ''' 10, so ten steps span that top.
    ''' </summary>
    Private ScaleNum As Byte = 10


    Public Property ListGroup() As List(Of clsGroup)
        Get
            Return m_ListGroup
        End Get
        Set(value As List(Of clsGroup))
            m_ListGroup = value
        End Set
    End Property

    ''' <summary>
    ''' Full drawing area in pixels; the plot uses Width less the label margin and 20 pixels, and
    ''' only about the upper half of Height.
    ''' </summary>
    Public Property Width() As Single
        Get
            Return m_Width
        End Get
        Set(value As Single)
            m_Width = value
        End Set
    End Property

    Public Property Height() As Single
        Get
            Return m_Height
        End Get
        Set(value As Single)
            m_Height = value
        End Set
    End Property


    ''' <summary>
    ''' Lays out and draws the whole chart on g. Type selects which value of each group or series is
    ''' plotted, TypeCompare chooses yearly bars or quarterly grouped bars, ModeColor 1 colours bars
    ''' by sign and any other value by year, and gText supplies the Graphics used for text rotated
    ''' through 90 degrees. A non-empty FiscalYearEnd is shown in the header, and bShowFiscalYearEnd
    ''' adds each bar's own fiscal year end beside it. Any exception is reported and the rest of the
    ''' chart is not drawn.
    ''' </summary>
    Public Sub DrawAxis(ByRef g As Graphics, ByVal Type As DisplayValue, ByVal TypeCompare As CompareBy, ByVal bMode3D As Boolean,
                        ByVal ModeColor As Byte, ByVal bShowFiscalYearEnd As Boolean,
                        ByVal FiscalYearEnd As String, ByRef gText As PaintEventArgs)
        Dim SolidBr As SolidBrush
        Dim PenScale = New Pen(m_ColorScaleLine, 0.4)
        Dim PenGrid = New Pen(m_GridColor, 1.4)
        Dim PenLineMain = New Pen(m_ScaleColor, 1)
        Dim OneScaleValue As Single = 0.0
        Dim oRectangle As New Rectangle
        Dim intScaleValue As Single
        Dim strText As String
        Dim strScale As String
        Dim intScaleWidth As Single = 0.0
        Dim intRectTop As Single = 0.0
        Dim intMaxValue As Single = 0.0
        Dim MaxScaleValue As Single = 0.0
        strScale = ""
        intScaleValue = 0.0
        Dim intLabelHeight As Single = 0.0
        Dim intLabelWidth As Single = 0.0
        strText = ""
        Dim intMinValue As Single = 0.0
        Dim y0 As Single = 0.0
        Dim ScaleRange As Double = 0.0

        Dim intSpaceLeft As Integer
        Dim i As Byte
        Dim jScale As Byte
        Dim k As Integer
        Dim z As Integer
        Dim z0 As Integer
        Dim iGroupWidth As Single
        Dim GroupWidth As Single
        Dim x0 As Single
        Dim x2 As Single
        Dim intValue2 As Single
        Dim clsGro As clsGroup
        Dim iGroupTop As Single
        Dim BarWidth As Single
        Dim BarLeft As Single
        Dim BarHeight As Single
        Dim BarTop As Single
        Dim clsSer As clsSeries
        Dim SeriesValue As Single
        Dim ModeQ As Byte
        Dim clsgro2 As clsGroup
        Dim fontQy As Font
        Dim rdValue As Byte
        Dim rectangle2 As Rectangle
        Dim formatqy As StringFormat
        Dim strY As String
        Dim hR As Double
        Dim wR As Double
        Dim fontQ As Font
        Dim rectangle1 As Rectangle
        Dim FontFormat As StringFormat
        Dim strScaleName As String
        Dim wDouble As Double
        Dim hDouble As Double
        Dim Widthfont1 As SizeF
        Dim Heightfont As SizeF
        Dim Ie As Exception
        Try
            ' currentYear is what bar names are compared against for colouring; when
            ' frmMainApp.bIsBuddhistDate is set, 543 is added, so names must use the same year
            ' numbering to get a matching colour.
            Dim dtmNow As Date = Now
            Dim currentYear As String = dtmNow.Year
            If frmMainApp.bIsBuddhistDate = True Then
                dtmNow = Now
                currentYear = dtmNow.Year + 543
            End If
            SolidBr = New SolidBrush(m_ScaleColor)
            m_Font = New Font(m_FontName, m_FontSize - 2, FontStyle.Regular)
            m_FontQ = New Font(m_FontName, m_FontSize - 1, FontStyle.Bold)
            Dim myformatcenter As New StringFormat
            Dim myformatright As New StringFormat
            myformatcenter.Alignment = StringAlignment.Center
            myformatright.Alignment = StringAlignment.Far
            ' Only the inner step lines are dotted; the frame drawn with PenGrid stays solid.
            PenScale.DashStyle = DashStyle.Dot

            ' Label metrics drive the layout: the height of "I" is one text line, and the width of
            ' nine characters becomes the left margin holding the right-aligned scale labels. The
            ' plot starts one line plus 10 pixels from the top and takes half of Height less one
            ' line and 5 pixels; for example Height 400 with a 14-pixel line gives a plot 181
            ' pixels high and 18.1 pixels per step.
            Heightfont = g.MeasureString("I", m_Font)
            intLabelHeight = Math.Round(Heightfont.Height)
            Widthfont1 = g.MeasureString("xxxxxxxxx", m_Font)
            intLabelWidth = Math.Round(Widthfont1.Width)
            intScaleWidth = intLabelWidth
            intRectTop = intLabelHeight + 10
            oRectangle.Width = Width - intScaleWidth - 20
            oRectangle.Height = Height / 2 - intLabelHeight - 5
            OneScaleValue = oRectangle.Height / ScaleNum

            ' GetMaxValue never returns less than 0 and GetMinValue never more than 0, so an empty
            ' ListGroup gives 0 for both and ends in the Else branch below with a step of 0.2.
            intMaxValue = GetMaxValue(Type, TypeCompare)
            intMinValue = GetMinValue(Type, TypeCompare)
            ' Positive values dominate, so the step is chosen for the full span from min to max.
            ' y0 is the pixel row of zero; bars only use it when some value is negative.
            If intMaxValue > Math.Abs(intMinValue) Then
                ScaleRange = Math.Abs(intMinValue) + intMaxValue
                intScaleValue = CalculateMaxScale(ScaleRange)
                ' When the negatives fit within two and a half steps but the positives need more
                ' than seven, zero will sit three steps above the bottom, so the step is
                ' recomputed for seven steps covering the max. Example: min -30 and max 150 give
                ' span 180 and step 20; since 30 < 50 and 150 > 140, the span becomes 150 * 10 / 7
                ' = 214.3 and the step 30.
                If intMinValue < 0 AndAlso Math.Abs(intMinValue) < intScaleValue * 2.5 AndAlso intMaxValue > intScaleValue * (ScaleNum / 2 + 2) Then
                    ScaleRange = intMaxValue * ScaleNum / (ScaleNum / 2 + 2)
                    intScaleValue = CalculateMaxScale(ScaleRange)
                End If
                ' Small negatives put zero three steps above the plot bottom, leaving seven steps
                ' for positives; otherwise zero sits on the middle row, five steps up.
                If Math.Abs(intMinValue) < intScaleValue * 2.5 Then
                    y0 = oRectangle.Height - (OneScaleValue * (ScaleNum / 2) - OneScaleValue * 2) + intRectTop
                Else
                    y0 = oRectangle.Height - OneScaleValue * (ScaleNum / 2) + intRectTop
                End If
            Else
                ' Negatives dominate or everything is zero: the span gets an extra tenth of the
                ' negative magnitude as padding before the step is chosen.
                ScaleRange = Math.Abs(intMinValue) + intMaxValue + Math.Abs(intMinValue) * 0.1
                intScaleValue = CalculateMaxScale(ScaleRange)
                ' With no positive value zero is the plot top and bars hang down from it; small
                ' positives put zero seven steps above the bottom; otherwise zero is in the
                ' middle.
                If intMaxValue = 0 Then
                    y0 = intRectTop
                ElseIf intMaxValue < intScaleValue * 2.5 Then
                    y0 = oRectangle.Height - (OneScaleValue * (ScaleNum / 2) + OneScaleValue * 2) + intRectTop
                Else
                    y0 = oRectangle.Height - OneScaleValue * (ScaleNum / 2) + intRectTop
                End If
            End If

            ' Moves the plot rectangle to its final place, right of the label margin and below the
            ' header line.
            oRectangle = New Rectangle(intScaleWidth, intRectTop, oRectangle.Width, oRectangle.Height)
            g.DrawRectangle(PenGrid, oRectangle)
            ' Nine dotted lines mark steps 1 to 9; steps 0 and 10 coincide with the frame's bottom
            ' and top edges.
            For i = 1 To 9
                Dim iValue As Single = 0.0
                iValue = oRectangle.Height - OneScaleValue * i + intRectTop
                g.DrawLine(PenScale, intScaleWidth + 1, iValue, intScaleWidth + oRectangle.Width, iValue)
            Next

            ' Header line above the plot: the unit caption centred on the plot's left edge, then
            ' the fiscal year end, when supplied, further right.
            g.DrawString("M Baht ", m_FontQ, SolidBr, intScaleWidth, intRectTop - intLabelHeight - 8, myformatcenter)
            Widthfont1 = g.MeasureString("M Baht ", m_FontQ)
            intSpaceLeft = Math.Round(Widthfont1.Width) + 50
            If FiscalYearEnd <> "" Then
                g.DrawString("(Fiscal Year End : " & FiscalYearEnd & ")", m_FontQ, Brushes.WhiteSmoke, intScaleWidth + intSpaceLeft + 15, intRectTop - intLabelHeight - 8, myformatcenter)
            Else
                g.DrawString("", m_FontQ, Brushes.WhiteSmoke, intScaleWidth + intSpaceLeft, intRectTop - intLabelHeight - 8, myformatcenter)
            End If

            If TypeCompare = CompareBy.Year Then
                strText = "Year"
            Else
                strText = "Quadrant"
            End If
            g.DrawString(strText, m_FontQ, SolidBr, intScaleWidth + oRectangle.Width - 15, intRectTop + oRectangle.Height + 14 + 5, myformatcenter)

            ' Scale labels
            If intMinValue >= 0 Then
                ' All values zero or above: labels run from 0 at the bottom to ten steps at the
                ' top. Above one million the step is already in millions, so labels get an M
                ' suffix, with one decimal only when the step is 1 million or less; for a max
                ' below 10 one decimal is shown.
                For jScale = 0 To ScaleNum
                    If intMaxValue > 1000000 Then
                        If intScaleValue > 1 Then
                            strScale = (intScaleValue * jScale).ToString("#,##0") & " M"
                        Else
                            strScale = (intScaleValue * jScale).ToString("#,##0.0") & " M"
                        End If
                    ElseIf intMaxValue < 10 Then
                        strScale = (intScaleValue * jScale).ToString("#,##0.0")
                    Else
                        strScale = (intScaleValue * jScale).ToString("#,##0")
                    End If
                    If ListGroup.Count > 0 Then
                        ' Labels are thinned when a text line is taller than a step: every step is
                        ' labelled when a line fits, every second step when it needs up to two
                        ' steps, every third when it needs more than two. Nothing is labelled
                        ' while ListGroup is empty.
                        If intLabelHeight < OneScaleValue Then
                            g.DrawString(strScale, m_Font, SolidBr, intScaleWidth, oRectangle.Height - OneScaleValue * jScale + intRectTop - intLabelHeight / 2, myformatright)
                        ElseIf intLabelHeight >= OneScaleValue AndAlso intLabelHeight < OneScaleValue * 2 AndAlso jScale Mod 2 = 0 Then
                            g.DrawString(strScale, m_Font, SolidBr, intScaleWidth, oRectangle.Height - OneScaleValue * jScale + intRectTop - intLabelHeight / 2, myformatright)
                        ElseIf intLabelHeight > OneScaleValue * 2 AndAlso jScale Mod 3 = 0 Then
                            g.DrawString(strScale, m_Font, SolidBr, intScaleWidth, oRectangle.Height - OneScaleValue * jScale + intRectTop - intLabelHeight / 2, myformatright)
                        End If
                    End If
                Next
            ElseIf intMaxValue = 0 Then
                ' All values zero or below: k runs from -10 at the plot bottom to 0 at the top, so
                ' labels are negative multiples of the step, formatted by the size of the most
                ' negative value.
                For k = -ScaleNum To 0
                    If Math.Abs(intMinValue) > 1000000 Then
                        If intScaleValue > 1 Then
                            strScale = (intScaleValue * k).ToString("#,##0") & " M"
                        Else
                            strScale = (intScaleValue * k).ToString("#,##0.0") & " M"
                        End If
                    ElseIf Math.Abs(intMinValue) < 10 Then
                        strScale = (intScaleValue * k).ToString("#,##0.0")
                    Else
                        strScale = (intScaleValue * k).ToString("#,##0")
                    End If
                    If ListGroup.Count > 0 Then
                        If intLabelHeight < OneScaleValue Then
                            ' oRectangle.Top equals intRectTop, so this reduces to intRectTop -
                            ' OneScaleValue * k.
                            g.DrawString(strScale, m_Font, SolidBr, intScaleWidth, intRectTop - oRectangle.Top - OneScaleValue * k + intRectTop - intLabelHeight / 2, myformatright)
                        ElseIf intLabelHeight >= OneScaleValue AndAlso intLabelHeight < OneScaleValue * 2 AndAlso k Mod 2 = 0 Then
                            g.DrawString(strScale, m_Font, SolidBr, intScaleWidth, intRectTop - oRectangle.Top - OneScaleValue * k + intRectTop - intLabelHeight / 2, myformatright)
                        ElseIf intLabelHeight > OneScaleValue * 2 AndAlso k Mod 3 = 0 Then
                            g.DrawString(strScale, m_Font, SolidBr, intScaleWidth, intRectTop - oRectangle.Top - OneScaleValue * k + intRectTop - intLabelHeight / 2, myformatright)
                        End If
                    End If
                Next
            Else
                ' Mixed signs: z0 runs from -5 to 5 and z shifts it so z0 + z counts steps up from
                ' the bottom. Labels are offset by two steps to match where y0 was placed; with
                ' min -30, max 150 and step 30 the bottom row reads -90 and row 3 reads 0. One
                ' decimal is forced only when the dominant magnitude is under 9.
                z = ScaleNum / 2
                For z0 = -ScaleNum / 2 To ScaleNum / 2
                    If intMaxValue > Math.Abs(intMinValue) Then
                        If Math.Abs(intMinValue) < intScaleValue * 2.5 Then
                            strScale = CStr(intScaleValue * z0 + intScaleValue * 2)
                        Else
                            strScale = CStr(intScaleValue * z0)
                        End If
                        If intMaxValue < 9 Then
                            strScale = CDbl(strScale).ToString("#,##0.0")
                        End If
                    Else
                        If intMaxValue < intScaleValue * 2.5 Then
                            strScale = CStr(intScaleValue * z0 - intScaleValue * 2)
                        Else
                            strScale = CStr(intScaleValue * z0)
                        End If
                        If Math.Abs(intMinValue) < 9 Then
                            strScale = CDbl(strScale).ToString("#,##0.0")
                        End If
                    End If
                    If ListGroup.Count > 0 Then
                        If intLabelHeight < OneScaleValue Then
                            g.DrawString(strScale, m_Font, SolidBr, intScaleWidth, oRectangle.Height - OneScaleValue * (z0 + z) + intRectTop - intLabelHeight / 2, myformatright)
                        ElseIf intLabelHeight >= OneScaleValue AndAlso intLabelHeight < OneScaleValue * 2 AndAlso z0 Mod 2 = 0 Then
                            g.DrawString(strScale, m_Font, SolidBr, intScaleWidth, oRectangle.Height - OneScaleValue * (z0 + z) + intRectTop - intLabelHeight / 2, myformatright)
                        ElseIf intLabelHeight > OneScaleValue * 2 AndAlso z0 Mod 3 = 0 Then
                            g.DrawString(strScale, m_Font, SolidBr, intScaleWidth, oRectangle.Height - OneScaleValue * (z0 + z) + intRectTop - intLabelHeight / 2, myformatright)
                        End If
                    End If
                Next
            End If

            If TypeCompare = CompareBy.Year Then
                iGroupWidth = 0.0
                GroupWidth = 0.0
                x0 = 0.0
                x2 = 0.0
                For Each clsGro In Me.ListGroup
                    ' Yearly layout: bars and gaps of equal width alternate, starting and ending
                    ' with a gap, so N groups need 2N + 1 slots. A 600-pixel plot with 5 groups
                    ' gives round(600 / 11) = 55-pixel slots; the first bar starts one slot right
                    ' of the label margin and each later one two slots after the previous.
                    iGroupWidth = Math.Round(oRectangle.Width / (2 * Me.ListGroup.Count + 1))
                    GroupWidth = clsGro.ListSeries.Count * iGroupWidth
                    intValue2 = 0
                    iGroupTop = 0.0
                    If x0 = 0.0 Then x0 = Math.Round(intScaleWidth + iGroupWidth) Else x0 = Math.Round(x0 + 2 * iGroupWidth)
                    With clsGro
                        .Width = iGroupWidth
                        .Left = x0
                        ' Bar height in pixels is value / step * pixels per step, with values
                        ' divided by one million when the step is in millions. Without negatives
                        ' bars rise from the plot bottom; value 120 with step 30 and 18.1 pixels
                        ' per step gives 72 pixels.
                        If intMinValue >= 0 Then
                            If intMaxValue > 1000000 Then
                                intValue2 = Math.Round(clsGro(Type) / 1000000 / intScaleValue * OneScaleValue)
                            Else
                                intValue2 = Math.Round(clsGro(Type) / intScaleValue * OneScaleValue)
                            End If
                            iGroupTop = Math.Round(oRectangle.Height + intRectTop - intValue2)
                            .Top = iGroupTop
                            .Height = Math.Round(intRectTop + oRectangle.Height - iGroupTop)
                        Else
                            ' With negatives the million divisor follows ScaleRange instead of the
                            ' maximum. A positive bar ends one pixel above y0 and a negative one
                            ' starts one pixel below it, keeping the zero line clear; a negative
                            ' intValue2 puts iGroupTop below y0, so the height comes out positive.
                            If clsGro(Type) >= 0 Then
                                intValue2 = Math.Round(clsGro(Type) / If(ScaleRange > 1000000, 1000000, 1) / intScaleValue * OneScaleValue)
                                If intValue2 <= 0 Then iGroupTop = Math.Round(y0) Else iGroupTop = Math.Round(y0 - intValue2)
                                .Top = iGroupTop + 1
                                .Height = Math.Round(y0 - iGroupTop) - 1
                            Else
                                intValue2 = Math.Round(clsGro(Type) / If(ScaleRange > 1000000, 1000000, 1) / intScaleValue * OneScaleValue)
                                iGroupTop = Math.Round(y0 - intValue2)
                                .Top = y0 + 1
                                .Height = Math.Round(iGroupTop - y0) - 1
                            End If
                        End If

                        ' ModeColor 1 colours by sign: positive is green (LimeGreen in 3D mode,
                        ' Green otherwise), zero or negative is red.
                        If ModeColor = 1 Then
                            If clsGro(Type) > 0 Then
                                If bMode3D = True Then
                                    .Color = Color.LimeGreen
                                Else
                                    .Color = Color.Green
                                End If
                            Else
                                .Color = Color.Red
                            End If

                        Else
                            ' Otherwise the group name is read as a year and its distance back
                            ' from currentYear picks the colour; a name that is not a number makes
                            ' CDbl throw and the Catch ends the drawing.
                            Select Case CDbl(currentYear) - CDbl(clsGro.Name)
                                Case 0
                                    .Color = YearColor0
                                Case 1
                                    .Color = YearColor1
                                Case 2
                                    .Color = YearColor2
                                Case 3
                                    .Color = YearColor3
                                Case 4
                                    .Color = YearColor4
                                Case 5
                                    .Color = YearColor5
                                Case 6
                                    .Color = YearColor6
                                Case 7
                                    .Color = YearColor7
                                Case 8
                                    .Color = YearColor8
                                Case 9
                                    .Color = YearColor9
                                Case 10
                                    .Color = YearColor10
                                Case 11
                                    .Color = YearColor11
                                Case 12
                                    .Color = YearColor12
                                Case 13
                                    .Color = YearColor13
                                Case 14
                                    .Color = YearColor14
                                Case 15
                                    .Color = YearColor15
                                Case 16
                                    .Color = YearColor16
                                Case 17
                                    .Color = YearColor17
                                Case 18
                                    .Color = YearColor18
                                Case 19
                                    .Color = YearColor19
                                Case 20
                                    .Color = YearColor20
                                Case Else
                                    .Color = YearColorDefalut
                            End Select
                        End If

                        ' The group paints itself from the Top, Left, Width, Height and Color set
                        ' above, so those must be assigned first.
                        .DrawGroupSeries(g, bMode3D)
                        g.DrawString(clsGro.Name, m_Font, SolidBr, x0 + (iGroupWidth / 2), oRectangle.Height + intRectTop, myformatcenter)

                        ' Show Fiscal Year End - Yearly
                        If bShowFiscalYearEnd Then
                            ' The name goes centred under the bar on the plot's bottom edge; the
                            ' fiscal year end goes one text line above the bar's Top.
                            g.DrawString(clsGro.FiscalYearEnd, m_Font, SolidBr, x0 + (iGroupWidth / 2), .Top - intLabelHeight, myformatcenter)
                        End If
                    End With
                Next
                ' The zero line is drawn last, over the bars, and only when values lie on both
                ' sides of zero.
                If intMinValue < 0 Then
                    If intMaxValue > 0 Then
                        g.DrawLine(PenLineMain, intScaleWidth, y0, intScaleWidth + oRectangle.Width, y0)
                    End If
                End If

                ' Year mode releases its drawing objects and leaves here, so the quarterly code
                ' below runs for every CompareBy value other than Year.
                PenScale.Dispose()
                PenGrid.Dispose()
                PenLineMain.Dispose()
                SolidBr.Dispose()
                myformatcenter.Dispose()
                myformatright.Dispose()
                oRectangle = Nothing
                m_Font.Dispose()
                m_FontQ.Dispose()
                Exit Sub
            End If

            ' Quadrant
            BarWidth = 0.0
            GroupWidth = 0.0
            BarLeft = 0.0
            SeriesValue = 0.0
            ModeQ = 0
            x2 = 0.0
            For Each clsgro2 In Me.ListGroup
                ' Quarterly layout: bars of one quarter touch each other, with one bar-width gap
                ' between quarters and room for five extra widths. With 4 quarters of 3 series on
                ' a 600-pixel plot the width is round(600 / 17) = 35; it is recomputed per group
                ' from that group's series count.
                BarWidth = Math.Round(oRectangle.Width / (Me.ListGroup.Count * clsgro2.ListSeries.Count + 5))
                GroupWidth = clsgro2.ListSeries.Count * BarWidth
                ModeQ += 1
                For rdValue = 0 To clsgro2.ListSeries.Count - 1
                    clsSer = clsgro2.ListSeries(rdValue)
                    BarHeight = 0.0
                    BarTop = 0.0
                    ' BarLeft carries across groups: the first bar starts one width right of the
                    ' label margin and every later bar directly after the previous one, the gap
                    ' coming from the extra step after each quarter.
                    If BarLeft = 0.0 Then BarLeft = Math.Round(intScaleWidth + BarWidth) Else BarLeft = Math.Round(BarLeft + BarWidth)
                    clsSer.Width = BarWidth
                    clsSer.Left = BarLeft
                    If intMinValue >= 0 Then
                        If intMaxValue > 1000000 Then
                            BarHeight = Math.Round(clsSer(Type) / 1000000 / intScaleValue * OneScaleValue)
                        Else
                            BarHeight = Math.Round(clsSer(Type) / intScaleValue * OneScaleValue)
                        End If
                        BarTop = Math.Round(oRectangle.Height + intRectTop - BarHeight)
                        clsSer.Top = BarTop
                        clsSer.Height = Math.Round(intRectTop + oRectangle.Height - BarTop)
                    ElseIf clsSer(Type) >= 0 Then
                        BarHeight = Math.Round(clsSer(Type) / If(ScaleRange > 1000000, 1000000, 1) / intScaleValue * OneScaleValue)
                        If BarHeight <= 0 Then BarTop = Math.Round(y0) Else BarTop = Math.Round(y0 - BarHeight)
                        clsSer.Top = BarTop + 1
                        ' Same sign handling as the yearly bars, but each bar ends one pixel
                        ' shorter.
                        clsSer.Height = Math.Round(y0 - BarTop) - 1 - 1
                    Else
                        BarHeight = Math.Round(clsSer(Type) / If(ScaleRange > 1000000, 1000000, 1) / intScaleValue * OneScaleValue)
                        BarTop = Math.Round(y0 - BarHeight)
                        clsSer.Top = y0 + 1
                        clsSer.Height = Math.Round(BarTop - y0) - 1 - 1
                    End If

                    If ModeColor = 1 Then
                        If clsSer(Type) > 0 Then
                            If bMode3D = True Then
                                clsSer.Color = Color.LimeGreen
                            Else
                                clsSer.Color = Color.Green
                            End If
                        Else
                            clsSer.Color = Color.Red
                        End If
                    Else
                        ' Series names are read as years for colouring, as in the yearly branch.
                        Select Case CDbl(currentYear) - CDbl(clsSer.Name)
                            Case 0
                                clsSer.Color = YearColor0
                            Case 1
                                clsSer.Color = YearColor1
                            Case 2
                                clsSer.Color = YearColor2
                            Case 3
                                clsSer.Color = YearColor3
                            Case 4
                                clsSer.Color = YearColor4
                            Case 5
                                clsSer.Color = YearColor5
                            Case 6
                                clsSer.Color = YearColor6
                            Case 7
                                clsSer.Color = YearColor7
                            Case 8
                                clsSer.Color = YearColor8
                            Case 9
                                clsSer.Color = YearColor9
                            Case 10
                                clsSer.Color = YearColor10
                            Case 11
                                clsSer.Color = YearColor11
                            Case 12
                                clsSer.Color = YearColor12
                            Case 13
                                clsSer.Color = YearColor13
                            Case 14
                                clsSer.Color = YearColor14
                            Case 15
                                clsSer.Color = YearColor15
                            Case 16
                                clsSer.Color = YearColor16
                            Case 17
                                clsSer.Color = YearColor17
                            Case 18
                                clsSer.Color = YearColor18
                            Case 19
                                clsSer.Color = YearColor19
                            Case 20
                                clsSer.Color = YearColor20
                            Case Else
                                clsSer.Color = YearColorDefalut
                        End Select
                    End If

                    SeriesValue = clsSer(Type)
                    clsSer.DrawSeries(g, bMode3D)

                    ' Year label of the series, drawn vertically
                    strY = clsSer.Name.Substring(2, 2)
                    ' strY above takes the characters at index 2 and 3 of the series name, so a
                    ' name shorter than four characters throws and the Catch ends the drawing; the
                    ' label uses a fresh font sized like m_Font.
                    fontQy = New Font(m_FontName, m_FontSize - 2, FontStyle.Regular)
                    Widthfont1 = g.MeasureString(strY, fontQy)
                    wR = Math.Round(Widthfont1.Width)
                    Widthfont1 = g.MeasureString(strY, fontQy)
                    hR = Math.Round(Widthfont1.Height)
                    ' The label's line height is capped at the bar width so the rotated text box
                    ' is no thicker than the bar.
                    If hR > clsSer.Width Then
                        hR = clsSer.Width
                    End If
                    rectangle2 = New Rectangle(0, 0, wR + 5, hR)
                    formatqy = New StringFormat
                    formatqy.LineAlignment = StringAlignment.Center
                    formatqy.Alignment = StringAlignment.Center
                    gText.Graphics.ResetTransform()
                    ' Translating and then appending a -90 degree rotation maps the box origin to
                    ' the bar's centre column, wR + 5 pixels below the plot bottom, so the text
                    ' reads upward and ends at the bottom edge. The transform is reset before and
                    ' after so it does not affect other drawing on gText.Graphics.
                    gText.Graphics.TranslateTransform(-CInt(oRectangle.Height + intRectTop + (wR + 5)), CInt(BarLeft + BarWidth / 2 - hR / 3))
                    gText.Graphics.RotateTransform(-90, MatrixOrder.Append)
                    gText.Graphics.DrawString(strY, fontQy, SolidBr, rectangle2, formatqy)
                    fontQy.Dispose()
                    formatqy.Dispose()
                    gText.Graphics.ResetTransform()

                    ' Show Fiscal Year End - Quarterly
                    If bShowFiscalYearEnd Then
                        ' Per-bar fiscal year end, rotated the same way; if its line height
                        ' exceeds the bar width it is remeasured in 8-point Arial.
                        strScaleName = clsSer.FiscalYearEnd
                        fontQ = New Font(m_FontName, m_FontSize - 2, FontStyle.Regular)
                        Widthfont1 = g.MeasureString(strScaleName, fontQ)
                        wDouble = Math.Round(Widthfont1.Width)
                        Widthfont1 = g.MeasureString(strScaleName, fontQ)
                        hDouble = Math.Round(Widthfont1.Height)
                        If hDouble > clsSer.Width Then
                            fontQ.Dispose()
                            fontQ = New Font("Arial", 8, FontStyle.Regular)
                            Widthfont1 = g.MeasureString(strScaleName, fontQ)
                            wDouble = Math.Round(Widthfont1.Width)
                            Widthfont1 = g.MeasureString(strScaleName, fontQ)
                            hDouble = Math.Round(Widthfont1.Height)
                        End If
                        rectangle1 = New Rectangle(0, 0, wDouble + 5, hDouble)
                        FontFormat = New StringFormat
                        FontFormat.LineAlignment = StringAlignment.Center
                        FontFormat.Alignment = StringAlignment.Center
                        gText.Graphics.ResetTransform()
                        ' Normally the box ends 3 pixels below the bar's Top and the text runs
                        ' upward above the bar; when Top is one pixel below the plot top, leaving
                        ' no room, the box is moved down by its own length so the text sits inside
                        ' the upper end of the bar.
                        If clsSer.Top - intRectTop = 1 Then
                            gText.Graphics.TranslateTransform(-CInt(clsSer.Top + wDouble + 2), CInt(BarLeft + BarWidth / 2 - hDouble / 3))
                        Else
                            gText.Graphics.TranslateTransform(-CInt(clsSer.Top + 3), CInt(BarLeft + BarWidth / 2 - hDouble / 3))
                        End If
                        gText.Graphics.RotateTransform(-90, MatrixOrder.Append)
                        gText.Graphics.DrawString(strScaleName, fontQ, SolidBr, rectangle1, FontFormat)
                        fontQ.Dispose()
                        FontFormat.Dispose()
                        gText.Graphics.ResetTransform()
                    End If
                Next

                ' BarLeft is now the last bar of the quarter; stepping back half the other bars'
                ' widths and adding half a bar centres the nQ label. For 3 bars of 35 pixels it
                ' lands 35 pixels left of the last bar's centre.
                x2 = BarLeft - (GroupWidth - BarWidth) / 2
                g.DrawString(ModeQ & "Q", m_FontQ, Brushes.WhiteSmoke, x2 + BarWidth / 2, oRectangle.Height + intRectTop + intLabelHeight + 5, myformatcenter)
                ' After each quarter BarLeft skips one width as the gap; a dotted separator goes
                ' through its middle except after the last quarter, and ModeQ counts quarters from
                ' 1 for both the labels and this test.
                BarLeft = Math.Round(BarLeft + BarWidth)
                If ModeQ < Me.ListGroup.Count Then
                    g.DrawLine(PenScale, BarLeft + BarWidth / 2, intRectTop + 1, BarLeft + BarWidth / 2, oRectangle.Height + 23)
                End If
            Next
            ' As in Year mode, the zero line goes over the bars only when the data crosses zero.
            If intMinValue < 0 Then
                If intMaxValue > 0 Then
                    g.DrawLine(PenLineMain, intScaleWidth, y0, intScaleWidth + oRectangle.Width, y0)
                End If
            End If

            PenScale.Dispose()
            PenGrid.Dispose()
            PenLineMain.Dispose()
            SolidBr.Dispose()
            myformatcenter.Dispose()
            myformatright.Dispose()
            oRectangle = Nothing
            m_Font.Dispose()
            m_FontQ.Dispose()
        Catch Ie
            ' Reports the failure with the declaring type and method signature; nothing is
            ' rethrown, so the caller is left with a partly drawn chart.
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), Ie, "")
        End Try

    End Sub


    ''' <summary>
    ''' Draws txt in black, centred in a fixed 600 by 20 box at (10, 20), independent of Width and
    ''' Height.
    ''' </summary>
    Private Sub DrawArrow(ByVal gr As Graphics, ByVal txt As String, ByVal strFont As Font)
        Try
            Dim rectangle As New RectangleF(10, 20, 600, 20)
            Dim f As New StringFormat
            f.LineAlignment = StringAlignment.Center
            f.Alignment = StringAlignment.Center
            gr.DrawString(txt, strFont, Brushes.Black, rectangle, f)
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try

    End Sub
    ''' <summary>
    ''' Largest plotted value, never below 0 because the search starts at 0: in Quadrant mode over
    ''' every series of every group, otherwise over the groups' own values. On an error the largest
    ''' value found so far is returned.
    ''' </summary>
    Public Function GetMaxValue(ByVal Type As DisplayValue, ByVal TypeCompare As CompareBy) As Single
        Dim intValue2 As Single = 0.0
        Try
            If TypeCompare = CompareBy.Quadrant Then
                For Each cSer As clsGroup In Me.ListGroup
                    For Each cSer2 As clsSeries In cSer.ListSeries
                        If cSer2(Type) > intValue2 Then intValue2 = cSer2(Type)
                    Next
                Next
            Else
                For Each cSer As clsGroup In Me.ListGroup
                    If cSer(Type) > intValue2 Then intValue2 = cSer(Type)
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
        Return intValue2
    End Function

    ''' <summary>
    ''' Mirror of GetMaxValue: the most negative value, or 0 when nothing is negative or the list is
    ''' empty.
    ''' </summary>
    Public Function GetMinValue(ByVal Type As DisplayValue, ByVal TypeCompare As CompareBy) As Single
        Dim intValue2 As Single = 0.0
        Try
            If TypeCompare = CompareBy.Quadrant Then
                For Each cSer As clsGroup In Me.ListGroup
                    For Each cSer2 As clsSeries In cSer.ListSeries
                        If cSer2(Type) < intValue2 Then intValue2 = cSer2(Type)
                    Next
                Next
            Else
                For Each cSer As clsGroup In Me.ListGroup
                    If cSer(Type) < intValue2 Then intValue2 = cSer(Type)
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
        Return intValue2
    End Function

    ''' <summary>
    ''' Colour of InputValue relative to CompareValue; equal values, and NaN on either side since
    ''' every comparison with NaN is false, give m_ColorNoChg.
    ''' </summary>
    Private Function GetCompareColor(ByVal CompareValue As Double, ByVal InputValue As Double) As Color
        If InputValue > CompareValue Then Return m_ColorUp
        If InputValue < CompareValue Then Return m_ColorDown
        Return m_ColorNoChg
    End Function

    ''' <summary>
    ''' Returns the value of one grid step: the span's magnitude is rounded up to a top from the
    ''' table below and divided by ScaleTemp, which is 10 like ScaleNum. Spans above one million are
    ''' converted to millions first, so the step is then in millions and callers scale values to
    ''' match. Example: 180 gives top 200 and step 20; 2,500,000 becomes 2.5 and gives 0.3.
    ''' </summary>
    Private Function CalculateMaxScale(Optional ByVal Val As Double = 10) As Single
        Dim MaxScaleValueTemp As Single
        Dim ScaleTemp As Integer = 10
        Try
            Dim Value As Double = Math.Abs(Val)

            ' Rounds the magnitude to two decimals through a formatted string.
            Val = CType(Value.ToString("#,##0.00"), Double)
            If Val > 1000000 Then
                Val /= 1000000
            End If

            'Calculator Max Scale for Chart
            If Val < 980 Then 'Scale 1 - 1000 
                ' Neighbouring Case ranges share end points and Select Case takes the first match,
                ' so a span exactly on a boundary gets the smaller top: 1.7 gives 0.2 and 180
                ' gives 20. Tops are not all round numbers; 8,000 covers spans from 4,700 to
                ' 6,500.
                Select Case Val
                    Case 0 To 1.7
                        MaxScaleValueTemp = 2 / ScaleTemp
                    Case 1.7 To 2.7
                        MaxScaleValueTemp = 3 / ScaleTemp
                    Case 2.7 To 4.7
                        MaxScaleValueTemp = 5 / ScaleTemp
                    Case 4.7 To 9.7
                        MaxScaleValueTemp = 10 / ScaleTemp
                    Case 9.7 To 18
                        MaxScaleValueTemp = 20 / ScaleTemp
                    Case 18 To 28
                        MaxScaleValueTemp = 30 / ScaleTemp
                    Case 28 To 40
                        MaxScaleValueTemp = 50 / ScaleTemp
                    Case 40 To 80
                        MaxScaleValueTemp = 100 / ScaleTemp
                    Case 80 To 180
                        MaxScaleValueTemp = 200 / ScaleTemp
                    Case 180 To 230
                        MaxScaleValueTemp = 300 / ScaleTemp
                    Case 230 To 330
                        MaxScaleValueTemp = 400 / ScaleTemp
                    Case 330 To 450
                        MaxScaleValueTemp = 500 / ScaleTemp
                    Case 450 To 980
                        MaxScaleValueTemp = 1000 / ScaleTemp
                End Select
            ElseIf Val <= 45000 Then 'Scale 1,000 - 45,000
                Select Case Val
                    Case 980 To 2700
                        MaxScaleValueTemp = 3000 / ScaleTemp
                    Case 2700 To 4700
                        MaxScaleValueTemp = 5000 / ScaleTemp
                    Case 4700 To 6500
                        MaxScaleValueTemp = 8000 / ScaleTemp
                    Case 6500 To 8000
                        MaxScaleValueTemp = 10000 / ScaleTemp
                    Case 8000 To 15000
                        MaxScaleValueTemp = 20000 / ScaleTemp
                    Case 15000 To 25000
                        MaxScaleValueTemp = 30000 / ScaleTemp
                    Case 25000 To 35000
                        MaxScaleValueTemp = 40000 / ScaleTemp
                    Case 35000 To 45000
                        MaxScaleValueTemp = 50000 / ScaleTemp
                End Select
            Else 'Scale 45,000 - 999,999
                Select Case Val
                    Case 45000 To 95000
                        MaxScaleValueTemp = 100000 / ScaleTemp
                    Case 95000 To 190000
                        MaxScaleValueTemp = 200000 / ScaleTemp
                    Case 190000 To 290000
                        MaxScaleValueTemp = 300000 / ScaleTemp
                    Case 290000 To 490000
                        MaxScaleValueTemp = 500000 / ScaleTemp
                    Case 490000 To 1000000
                        MaxScaleValueTemp = 1000000 / ScaleTemp
                    ' Reached only by spans still above one million after the division, that is
                    ' above 10^12 originally, which get a step of 10.
                    Case Else
                        MaxScaleValueTemp = 100 / ScaleTemp
                End Select
            End If
        Catch ie As Exception

            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ie, "")
        End Try

        ' After an exception MaxScaleValueTemp is still 0, so 0 is returned.
        Return MaxScaleValueTemp

    End Function

End Class
