' Holds the control's public settings and the private helpers that apply them to whichever grids
' the current layout uses. The value properties (PBuyVol, PChg, PSellVol, AvgVal5, PCMPR,
' PChgSymbol) store raw text and call SendEventItemChange only once bLoaded is True. The limit
' properties read and write through to oPermission. The color, font and display properties restyle
' and repaint only after loading. The connection properties configure both ws and wsDay. Every
' private helper branches on m_CompareAvgType: it uses oGridVertical in vertical mode, or
' oGridHorizonLeft and oGridHorizonRight in horizontal mode, and reports exceptions to
' DetectErrorMsg instead of throwing. Text measurement needs gDC from GetDC and the samples from
' SetarrTextCol to exist first.
Imports System.Drawing.Drawing2D

Partial Public Class wcCompareAVGVol
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The getter reformats numeric text with thousands separators and two decimals, so "1234.5"
    ''' comes back as "1,234.50", while text such as "N/A" or "" is returned unchanged. IsNumeric
    ''' and CDbl follow the current culture. The setter stores and notifies only on a real change.
    ''' VB string "=" treats Nothing and "" as equal, so replacing Nothing with "" raises no event.
    ''' Before loading, values are stored silently.
    ''' </summary>
    Public Property PBuyVol() As String
        Get
            If IsNumeric(strPBuyVol) = True Then
                Return Format(CDbl(strPBuyVol), "#,##0.00")
            Else : Return strPBuyVol
            End If
        End Get
        Set(ByVal Value As String)
            If Not (strPBuyVol = Value) Then
                strPBuyVol = Value
                If bLoaded = True Then Call SendEventItemChange()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same formatting, change check and load-gated notification as PBuyVol.
    ''' </summary>
    Public Property PChg() As String
        Get
            If IsNumeric(strPChg) = True Then
                Return Format(CDbl(strPChg), "#,##0.00")
            Else : Return strPChg
            End If
        End Get
        Set(ByVal Value As String)
            If Not (strPChg = Value) Then
                strPChg = Value
                If bLoaded = True Then Call SendEventItemChange()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rules as PBuyVol, applied to the sell-side text.
    ''' </summary>
    Public Property PSellVol() As String
        Get
            If IsNumeric(strPSellVol) = True Then
                Return Format(CDbl(strPSellVol), "#,##0.00")
            Else : Return strPSellVol
            End If
        End Get
        Set(ByVal Value As String)
            If Not (strPSellVol = Value) Then
                strPSellVol = Value
                If bLoaded = True Then Call SendEventItemChange()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rules as PBuyVol; only the raw text is stored, and the formatting happens on each read.
    ''' </summary>
    Public Property AvgVal5() As String
        Get
            If IsNumeric(strAvgVal5) = True Then
                Return Format(CDbl(strAvgVal5), "#,##0.00")
            Else : Return strAvgVal5
            End If
        End Get
        Set(ByVal Value As String)
            If Not (strAvgVal5 = Value) Then
                strAvgVal5 = Value
                If bLoaded = True Then Call SendEventItemChange()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rules as PBuyVol.
    ''' </summary>
    Public Property PCMPR() As String
        Get
            If IsNumeric(strPCMPR) = True Then
                Return Format(CDbl(strPCMPR), "#,##0.00")
            Else : Return strPCMPR
            End If
        End Get
        Set(ByVal Value As String)
            If Not (strPCMPR = Value) Then
                strPCMPR = Value
                If bLoaded = True Then Call SendEventItemChange()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the control's own drawing surface, the same PictureBox1 that GetDC builds its
    ''' Graphics from, so anything done to it affects this control's painting directly.
    ''' </summary>
    Public ReadOnly Property PictureBox() As System.Windows.Forms.PictureBox
        Get
            Return PictureBox1
        End Get
    End Property

    ''' <summary>
    ''' Only stores the value; unlike the other color properties, nothing is repainted or restyled
    ''' here when it changes.
    ''' </summary>
    Public Property FontRemarkColor() As System.Drawing.Color
        Get
            Return m_FontRemarkColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_FontRemarkColor <> value Then m_FontRemarkColor = value
        End Set
    End Property


    ''' <summary>
    ''' After loading, a change re-runs SetFontColor, the shared recolor routine also used by
    ''' FloorColor, UpColor, NoChgColor and DownColor.
    ''' </summary>
    Public Property CeilingColor() As System.Drawing.Color
        Get
            Return m_CeilingColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_CeilingColor <> value Then
                m_CeilingColor = value
                If bLoaded = True Then
                    Call SetFontColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter reads oPermission without a check, so it requires oPermission to be assigned; the
    ''' setter instead skips the write when oPermission is Nothing.
    ''' </summary>
    Public Property DisplayAdvanceMode() As enumPermission
        Get
            Return oPermission.DisplayAdvanceMode
        End Get
        Set(ByVal value As enumPermission)
            If Not (oPermission Is Nothing) Then
                If oPermission.DisplayAdvanceMode <> value Then oPermission.DisplayAdvanceMode = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Pass-through to oPermission with the same rules as DisplayAdvanceMode: the read needs
    ''' oPermission, and the write is dropped while it is Nothing.
    ''' </summary>
    Public Property DefaultAvgVal5() As String
        Get
            Return oPermission.DefaultAvgVal5
        End Get
        Set(ByVal value As String)
            If Not (oPermission Is Nothing) Then
                If oPermission.DefaultAvgVal5 <> value Then oPermission.DefaultAvgVal5 = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same oPermission pass-through as DefaultAvgVal5.
    ''' </summary>
    Public Property MaxAvgVal5() As String
        Get
            Return oPermission.MaxAvgVal5
        End Get
        Set(ByVal value As String)
            If Not (oPermission Is Nothing) Then
                If oPermission.MaxAvgVal5 <> value Then oPermission.MaxAvgVal5 = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same oPermission pass-through; nothing in the grids is redrawn when this changes.
    ''' </summary>
    Public Property MaxPCMPR() As String
        Get
            Return oPermission.MaxPCMPR
        End Get
        Set(ByVal value As String)
            If Not (oPermission Is Nothing) Then
                If oPermission.MaxPCMPR <> value Then oPermission.MaxPCMPR = value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Same oPermission pass-through as MaxPCMPR.
    ''' </summary>
    Public Property DefaultPCMPR() As String
        Get
            Return oPermission.DefaultPCMPR
        End Get
        Set(ByVal value As String)
            If Not (oPermission Is Nothing) Then
                If oPermission.DefaultPCMPR <> value Then oPermission.DefaultPCMPR = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same oPermission pass-through; the nested If does the same change check as the single-line
    ''' form used by its siblings.
    ''' </summary>
    Public Property DefaultPChg() As String
        Get
            Return oPermission.DefaultPChg
        End Get
        Set(ByVal value As String)
            If Not (oPermission Is Nothing) Then
                If oPermission.DefaultPChg <> value Then
                    oPermission.DefaultPChg = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same oPermission pass-through as DefaultPChg.
    ''' </summary>
    Public Property MaxPChg() As String
        Get
            Return oPermission.MaxPChg
        End Get
        Set(ByVal value As String)
            If Not (oPermission Is Nothing) Then
                If oPermission.MaxPChg <> value Then oPermission.MaxPChg = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same oPermission pass-through as the other Default properties.
    ''' </summary>
    Public Property DefaultPBuyVol() As String
        Get
            Return oPermission.DefaultPBuyVol
        End Get
        Set(ByVal value As String)
            If Not (oPermission Is Nothing) Then
                If oPermission.DefaultPBuyVol <> value Then oPermission.DefaultPBuyVol = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same oPermission pass-through as DefaultPBuyVol.
    ''' </summary>
    Public Property DefaultPSellVol() As String
        Get
            Return oPermission.DefaultPSellVol
        End Get
        Set(ByVal value As String)
            If Not (oPermission Is Nothing) Then
                If oPermission.DefaultPSellVol <> value Then oPermission.DefaultPSellVol = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Shares SetFontColor with CeilingColor, so changing either recolors every cell that routine
    ''' handles.
    ''' </summary>
    Public Property FloorColor() As System.Drawing.Color
        Get
            Return m_FloorColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_FloorColor <> value Then
                m_FloorColor = value
                If bLoaded = True Then
                    Call SetFontColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' After loading, applies the header text color through SetFontHeaderColor; before loading, the
    ''' value is only stored.
    ''' </summary>
    Public Property FontHeaderColor() As System.Drawing.Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_FontHeaderColor <> value Then
                m_FontHeaderColor = value
                If bLoaded = True Then
                    Call SetFontHeaderColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' After loading, pushes the header background to the grids through SetHeaderBgColor.
    ''' </summary>
    Public Property HeaderBgColor() As System.Drawing.Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_HeaderBgColor <> value Then
                m_HeaderBgColor = value
                If bLoaded = True Then
                    Call SetHeaderBgColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Has no access modifier, which VB treats as Public for a class property, so it is exposed
    ''' like its siblings.
    ''' </summary>
    Property SortHeaderBgColor() As System.Drawing.Color
        Get
            Return m_SortHeaderBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_SortHeaderBgColor <> value Then
                m_SortHeaderBgColor = value
                If bLoaded = True Then
                    Call SetSortHeaderBgColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Toggling this changes what the grid contains rather than just its look, so it rebuilds the
    ''' content with AddDatatoGrid before repainting.
    ''' </summary>
    Public Property DisplayVolume() As Boolean
        Get
            Return m_DisplayVolume
        End Get
        Set(ByVal value As Boolean)
            If m_DisplayVolume <> value Then
                m_DisplayVolume = value
                If bLoaded = True Then
                    Call AddDatatoGrid()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only stores the layout choice. Every helper below reads m_CompareAvgType on each call, so a
    ''' change after loading sends later styling to the other grid set without rebuilding anything
    ''' here.
    ''' </summary>
    Public Property Type() As enumCompareAvgType
        Get
            Return m_CompareAvgType
        End Get
        Set(ByVal value As enumCompareAvgType)
            If m_CompareAvgType <> value Then m_CompareAvgType = value
        End Set
    End Property
    ''' <summary>
    ''' Stores the value only on change; nothing else in this class reacts to it.
    ''' </summary>
    Public Property KeyAuth() As String
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal value As String)
            If m_KeyAuth <> value Then m_KeyAuth = value
        End Set
    End Property

    ''' <summary>
    ''' Has no change check. Every assignment repoints both ws and wsDay and immediately calls
    ''' Get5Day, so re-setting the same URL still triggers that call. Unlike the SetMy* setters, it
    ''' does not check ws or wsDay for Nothing. The endpoints are assigned before Get5Day runs.
    ''' </summary>
    Public Property URL() As String
        Get
            Return m_URL
        End Get
        Set(ByVal value As String)
            m_URL = value
            ws.Url = m_URL
            wsDay.Url = m_URL
            Call Get5Day()
        End Set
    End Property

    ''' <summary>
    ''' Applies one proxy to both clients; unlike the other Set* properties, it does not guard
    ''' against ws or wsDay being Nothing.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            ws.Proxy = value
            wsDay.Proxy = value
        End Set
    End Property

    ''' <summary>
    ''' Write-only. Copies the same timeout to both clients and skips a client that has not been
    ''' created.
    ''' </summary>
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            If Not (ws Is Nothing) Then ws.Timeout = value
            If Not (wsDay Is Nothing) Then wsDay.Timeout = value
        End Set
    End Property

    ''' <summary>
    ''' Applies the same keep-alive flag to both clients, skipping any that is Nothing.
    ''' </summary>
    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            If Not (ws Is Nothing) Then ws.MyKeepAlive = value
            If Not (wsDay Is Nothing) Then wsDay.MyKeepAlive = value
        End Set
    End Property

    ''' <summary>
    ''' Gives both clients the same SOAP protocol version, skipping any that is Nothing.
    ''' </summary>
    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            If Not (ws Is Nothing) Then ws.SoapVersion = value
            If Not (wsDay Is Nothing) Then wsDay.SoapVersion = value
        End Set
    End Property

    ''' <summary>
    ''' Gives both clients the same HTTP version, skipping any that is Nothing.
    ''' </summary>
    Public WriteOnly Property SetMyHttpVersion() As System.Version
        Set(ByVal value As System.Version)
            If Not (ws Is Nothing) Then ws.MyHttpVersion = value
            If Not (wsDay Is Nothing) Then wsDay.MyHttpVersion = value
        End Set
    End Property

    ''' <summary>
    ''' After loading, a change recolors the grids and the picture box and then forces a repaint so
    ''' the new background shows at once.
    ''' </summary>
    Public Property BgColor() As Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal value As Color)
            If m_BgColor <> value Then
                m_BgColor = value
                If bLoaded = True Then
                    Call SetBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' After loading, a change applies the border color through SetGridColor and repaints.
    ''' </summary>
    Public Property GridColor() As Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal value As Color)
            If m_GridColor <> value Then
                m_GridColor = value
                If bLoaded = True Then
                    Call SetGridColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The order matters: the grids get the new font first, then SetMinColumnWidth recomputes
    ''' arrMinWidthCol with that font, then ResizePictureBox runs, and then the control repaints.
    ''' Measuring before the font is applied would size the columns for the old font.
    ''' </summary>
    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            If m_FontName <> value Then
                m_FontName = value
                If bLoaded = True Then
                    Call SetFontName()
                    Call SetMinColumnWidth()
                    Call ResizePictureBox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' A Byte limits the size to 0–255, and a larger value raises OverflowException at the
    ''' assignment. A size of 0 passes here, but New Font rejects it inside SetMinColumnWidth, and
    ''' that error is caught and reported there. The same apply, measure, resize and repaint order
    ''' as FontName follows.
    ''' </summary>
    Public Property FontSize() As Byte
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Byte)
            If m_FontSize <> value Then
                m_FontSize = value
                If bLoaded = True Then
                    Call SetFontSize()
                    Call SetMinColumnWidth()
                    Call ResizePictureBox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Recolors through SetFontColor after loading.
    ''' </summary>
    Public Property UpColor() As Color
        Get
            Return m_UpColor
        End Get
        Set(ByVal value As Color)
            If m_UpColor <> value Then
                m_UpColor = value
                If bLoaded = True Then Call SetFontColor()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Recolors through SetFontColor after loading.
    ''' </summary>
    Public Property NoChgColor() As Color
        Get
            Return m_NoChgColor
        End Get
        Set(ByVal value As Color)
            If m_NoChgColor <> value Then
                m_NoChgColor = value
                If bLoaded = True Then Call SetFontColor()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Recolors through SetFontColor after loading, like UpColor and NoChgColor.
    ''' </summary>
    Public Property DownColor() As Color
        Get
            Return m_DownColor
        End Get
        Set(ByVal value As Color)
            If m_DownColor <> value Then
                m_DownColor = value
                If bLoaded = True Then
                    Call SetFontColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' After loading, recolors column 5 of every data row through SetValueColor.
    ''' </summary>
    Public Property ValueColor() As System.Drawing.Color
        Get
            Return m_ValueColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_ValueColor <> value Then
                m_ValueColor = value
                If bLoaded = True Then
                    Call SetValueColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' After loading, recolors column 3 of every data row through SetAvgColor.
    ''' </summary>
    Public Property AverageColor() As System.Drawing.Color
        Get
            Return m_AvgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_AvgColor <> value Then
                m_AvgColor = value
                If bLoaded = True Then
                    Call SetAvgColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' After loading, recolors columns 4 and 8 through SetVolumeColor.
    ''' </summary>
    Public Property VolumeColor() As System.Drawing.Color
        Get
            Return m_VolumeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_VolumeColor <> value Then
                m_VolumeColor = value
                If bLoaded = True Then
                    Call SetVolumeColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other value properties, this getter returns the stored text without numeric
    ''' formatting; the setter keeps the same change check and load-gated event.
    ''' </summary>
    Public Property PChgSymbol() As String
        Get
            Return strPChgSymbol
        End Get
        Set(ByVal Value As String)
            If Not (strPChgSymbol = Value) Then
                strPChgSymbol = Value
                If bLoaded = True Then Call SendEventItemChange()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Row 1 is the header, so data rows run from 2 through Rows inclusive. In horizontal mode the
    ''' loop bound comes from the left grid and is applied to both grids. The counter is a Byte, so
    ''' a grid with more than 255 rows raises OverflowException, which the Catch reports. The last
    ''' argument of RefreshFontColor selects the vertical, left or right grid.
    ''' </summary>
    Private Sub SetAvgColor()
        Dim i As Byte
        Try
            Select Case m_CompareAvgType
                Case enumCompareAvgType.Vertical
                    For i = 2 To oGridVertical.Rows
                        Call RefreshFontColor(i, 3, m_AvgColor, "V")
                    Next
                Case enumCompareAvgType.Horizontal
                    For i = 2 To oGridHorizonLeft.Rows
                        Call RefreshFontColor(i, 3, m_AvgColor, "L")
                        Call RefreshFontColor(i, 3, m_AvgColor, "R")
                    Next
            End Select
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Same row walk as SetAvgColor, applied to column 5 with m_ValueColor.
    ''' </summary>
    Private Sub SetValueColor()

        Dim i As Byte
        Try
            Select Case m_CompareAvgType
                Case enumCompareAvgType.Vertical
                    For i = 2 To oGridVertical.Rows
                        Call RefreshFontColor(i, 5, m_ValueColor, "V")
                    Next
                Case enumCompareAvgType.Horizontal
                    For i = 2 To oGridHorizonLeft.Rows
                        Call RefreshFontColor(i, 5, m_ValueColor, "L")
                        Call RefreshFontColor(i, 5, m_ValueColor, "R")
                    Next
            End Select
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Same row walk as SetAvgColor; volume appears in two columns, 4 and 8, so both are recolored
    ''' on each grid.
    ''' </summary>
    Private Sub SetVolumeColor()
        Dim i As Byte
        Try
            Select Case m_CompareAvgType
                Case enumCompareAvgType.Vertical
                    For i = 2 To oGridVertical.Rows
                        Call RefreshFontColor(i, 4, m_VolumeColor, "V")
                        Call RefreshFontColor(i, 8, m_VolumeColor, "V")
                    Next
                Case enumCompareAvgType.Horizontal
                    For i = 2 To oGridHorizonLeft.Rows
                        Call RefreshFontColor(i, 4, m_VolumeColor, "L")
                        Call RefreshFontColor(i, 8, m_VolumeColor, "L")
                        Call RefreshFontColor(i, 4, m_VolumeColor, "R")
                        Call RefreshFontColor(i, 8, m_VolumeColor, "R")
                    Next
            End Select
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Creates one Graphics from PictureBox1's handle, which also forces the handle to exist, and
    ''' hands that same object to the grids of the current layout. gDC must be set before
    ''' SetMinColumnWidth can measure text.
    ''' </summary>
    Private Sub GetDC()
        Try
            gDC = Graphics.FromHwnd(PictureBox1.Handle)
            Select Case m_CompareAvgType
                Case enumCompareAvgType.Horizontal
                    oGridHorizonLeft.gDC = gDC
                    oGridHorizonRight.gDC = gDC
                Case enumCompareAvgType.Vertical
                    oGridVertical.gDC = gDC
            End Select
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub


    ''' <summary>
    ''' Passes the size only to the grids of the current layout; the other layout's grids keep their
    ''' old size.
    ''' </summary>
    Private Sub SetFontSize()
        Try
            Select Case m_CompareAvgType
                Case enumCompareAvgType.Vertical
                    oGridVertical.FontSize = m_FontSize

                Case enumCompareAvgType.Horizontal
                    oGridHorizonLeft.FontSize = m_FontSize
                    oGridHorizonRight.FontSize = m_FontSize
            End Select
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites column 7 of every populated row as either absolute change ("Chg") or percent change
    ''' ("%Chg"), depending on the style setting for each grid, and updates the header text in row 1
    ''' to match.
    ''' </summary>
    Private Sub SetChgPChgStyle()
        Try
            ' In vertical mode every symbol goes to the one grid. Otherwise the list is split
            ' between the left and right grids.
            If m_CompareAvgType = enumCompareAvgType.Vertical Then
                If ChgPChgVerticalStyle = enumChgPChgStyle.Chg Then
                    oGridVertical.TextMatrix(1, 7) = "Chg"
                    If oListOfSymbol.Symbols.Count > 0 Then

                        For iStockPosition As Integer = 0 To oListOfSymbol.Symbols.Count - 1
                            ' Symbol index n lands on grid row n + 2, because row 1 is the header
                            ' and row numbering starts at 1; index 0 therefore fills row 2.
                            Dim iGridRow As Integer = iStockPosition + 2
                            Dim oSym As clsSymbol
                            oSym = oListOfSymbol.Symbols(iStockPosition)
                            ' A slot that is Nothing, has an empty Symbol, or would fall below the
                            ' grid's last row is skipped, and its row keeps whatever text and
                            ' color it already had.
                            If oSym Is Nothing = False Then
                                If oSym.Symbol <> "" Then
                                    If iGridRow <= oGridVertical.Rows Then
                                        ' The color comes from comparing the change against 0 and
                                        ' is computed before the text is chosen, so a row shown as
                                        ' "N/A" still takes that comparison color.
                                        Dim oCompareColor As Color = GetCompareColor(0, oSym.Chg)
                                        ' When both IPO and Prev are 0 there is no base to show a
                                        ' change against, so the cell reads "N/A" instead of the
                                        ' value.
                                        If oSym.IPO = 0 AndAlso oSym.Prev = 0 Then
                                            oGridVertical.TextMatrix(iGridRow, 7) = "N/A"
                                        Else
                                            oGridVertical.TextMatrix(iGridRow, 7) = oSym.Chg
                                        End If
                                        oGridVertical.ForeColorMatrix(iGridRow, 7) = oCompareColor
                                        ' In Chg style the cell is underlined; the %Chg branch
                                        ' sets the flag back to False, so switching styles also
                                        ' clears the underline.
                                        oGridVertical.TextUnderlineMatrix(iGridRow, 7) = True

                                    End If
                                End If
                            End If
                        Next

                    End If
                Else
                    ' Same walk as the Chg branch, but it shows PChg and colors by its sign.
                    oGridVertical.TextMatrix(1, 7) = "%Chg"
                    If oListOfSymbol.Symbols.Count > 0 Then

                        For iStockPosition As Integer = 0 To oListOfSymbol.Symbols.Count - 1
                            Dim iGridRow As Integer = iStockPosition + 2
                            Dim oSym As clsSymbol
                            oSym = oListOfSymbol.Symbols(iStockPosition)
                            If oSym Is Nothing = False Then
                                If oSym.Symbol <> "" Then
                                    If iGridRow <= oGridVertical.Rows Then
                                        Dim oCompareColor As Color = GetCompareColor(0, oSym.PChg)
                                        If oSym.IPO = 0 AndAlso oSym.Prev = 0 Then
                                            oGridVertical.TextMatrix(iGridRow, 7) = "N/A"
                                        Else
                                            oGridVertical.TextMatrix(iGridRow, 7) = oSym.PChg
                                        End If
                                        oGridVertical.ForeColorMatrix(iGridRow, 7) = oCompareColor
                                        oGridVertical.TextUnderlineMatrix(iGridRow, 7) = False

                                    End If
                                End If
                            End If

                        Next

                    End If

                End If
            Else

                ' iGridRow is tracked separately from the symbol index because the right grid
                ' restarts at row 2 for index 15.
                Dim iGridRow As Integer = 2
                If ChgPChgHorizontalLeftStyle = enumChgPChgStyle.Chg Then
                    oGridHorizonLeft.TextMatrix(1, 7) = "Chg"
                    ' The left grid always covers indices 0–14, that is rows 2–16, whatever the
                    ' list length; indices past the end of the list are skipped by the bounds
                    ' check below.
                    For iStockPosition As Integer = 0 To 14
                        If iStockPosition <= oListOfSymbol.Symbols.Count - 1 Then
                            Dim oSym As clsSymbol = oListOfSymbol.Symbols(iStockPosition)
                            If oSym IsNot Nothing AndAlso oSym.Symbol <> "" Then
                                If iGridRow <= oGridHorizonLeft.Rows Then
                                    Dim oCompareColor As Color = GetCompareColor(0, oSym.Chg)
                                    If oSym.IPO = 0 AndAlso oSym.Prev = 0 Then
                                        oGridHorizonLeft.TextMatrix(iGridRow, 7) = "N/A"
                                    Else
                                        oGridHorizonLeft.TextMatrix(iGridRow, 7) = oSym.Chg
                                    End If
                                    oGridHorizonLeft.ForeColorMatrix(iGridRow, 7) = oCompareColor
                                    oGridHorizonLeft.TextUnderlineMatrix(iGridRow, 7) = True

                                End If
                            End If
                        End If
                        ' The row advances even for skipped slots, so every symbol stays on the
                        ' row that matches its position.
                        iGridRow += 1
                    Next

                Else

                    oGridHorizonLeft.TextMatrix(1, 7) = "%Chg"
                    For iStockPosition As Integer = 0 To 14
                        If iStockPosition <= oListOfSymbol.Symbols.Count - 1 Then
                            Dim oSym As clsSymbol = oListOfSymbol.Symbols(iStockPosition)
                            If oSym IsNot Nothing AndAlso oSym.Symbol <> "" Then
                                If iGridRow <= oGridHorizonLeft.Rows Then
                                    Dim oCompareColor As Color = GetCompareColor(0, oSym.PChg)
                                    If oSym.IPO = 0 AndAlso oSym.Prev = 0 Then
                                        oGridHorizonLeft.TextMatrix(iGridRow, 7) = "N/A"
                                    Else
                                        oGridHorizonLeft.TextMatrix(iGridRow, 7) = oSym.PChg
                                    End If
                                    oGridHorizonLeft.ForeColorMatrix(iGridRow, 7) = oCompareColor
                                    oGridHorizonLeft.TextUnderlineMatrix(iGridRow, 7) = False
                                End If
                            End If
                        End If
                        iGridRow += 1
                    Next
                End If

                ' Reset so the right grid starts at its own first data row; for example, index 17
                ' lands on right-grid row 4.
                iGridRow = 2

                If ChgPChgHorizontalRightStyle = enumChgPChgStyle.Chg Then
                    oGridHorizonRight.TextMatrix(1, 7) = "Chg"
                    ' The right grid covers indices 15–29, so symbols after index 29 are never
                    ' written in horizontal mode.
                    For iStockPosition As Integer = 15 To 29
                        If iStockPosition <= oListOfSymbol.Symbols.Count - 1 Then
                            Dim oSym As clsSymbol = oListOfSymbol.Symbols(iStockPosition)
                            If oSym IsNot Nothing AndAlso oSym.Symbol <> "" Then
                                If iGridRow <= oGridHorizonRight.Rows Then
                                    Dim oCompareColor As Color = GetCompareColor(0, oSym.Chg)
                                    If oSym.IPO = 0 AndAlso oSym.Prev = 0 Then
                                        oGridHorizonRight.TextMatrix(iGridRow, 7) = "N/A"
                                    Else
                                        oGridHorizonRight.TextMatrix(iGridRow, 7) = oSym.Chg
                                    End If
                                    oGridHorizonRight.ForeColorMatrix(iGridRow, 7) = oCompareColor
                                    oGridHorizonRight.TextUnderlineMatrix(iGridRow, 7) = True
                                End If
                            End If
                        End If
                        iGridRow += 1
                    Next
                Else
                    ' Same walk over indices 15–29 for percent change; the underline is cleared
                    ' instead of set.
                    oGridHorizonRight.TextMatrix(1, 7) = "%Chg"
                    For iStockPosition As Integer = 15 To 29
                        If iStockPosition <= oListOfSymbol.Symbols.Count - 1 Then
                            Dim oSym As clsSymbol = oListOfSymbol.Symbols(iStockPosition)
                            If oSym IsNot Nothing AndAlso oSym.Symbol <> "" Then
                                If iGridRow <= oGridHorizonRight.Rows Then
                                    Dim oCompareColor As Color = GetCompareColor(0, oSym.PChg)
                                    If oSym.IPO = 0 AndAlso oSym.Prev = 0 Then
                                        oGridHorizonRight.TextMatrix(iGridRow, 7) = "N/A"
                                    Else
                                        oGridHorizonRight.TextMatrix(iGridRow, 7) = oSym.PChg
                                    End If
                                    oGridHorizonRight.ForeColorMatrix(iGridRow, 7) = oCompareColor
                                    oGridHorizonRight.TextUnderlineMatrix(iGridRow, 7) = False

                                End If
                            End If
                        End If
                        iGridRow += 1
                    Next
                End If

            End If

        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub


    ''' <summary>
    ''' Like SetFontSize, this touches only the grids of the current layout.
    ''' </summary>
    Private Sub SetFontName()
        Try
            Select Case m_CompareAvgType
                Case enumCompareAvgType.Vertical
                    oGridVertical.FontName = m_FontName
                Case enumCompareAvgType.Horizontal
                    oGridHorizonLeft.FontName = m_FontName
                    oGridHorizonRight.FontName = m_FontName
            End Select
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Setting a grid color also forces borders on, so a configured color is always visible.
    ''' </summary>
    Private Sub SetGridColor()
        Try
            Select Case m_CompareAvgType
                Case enumCompareAvgType.Vertical
                    oGridVertical.Border = True
                    oGridVertical.BorderColor = m_GridColor
                Case enumCompareAvgType.Horizontal
                    oGridHorizonLeft.Border = True
                    oGridHorizonLeft.BorderColor = m_GridColor

                    oGridHorizonRight.Border = True
                    oGridHorizonRight.BorderColor = m_GridColor
            End Select
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' PictureBox1 is colored in both layouts, so any area the grids do not cover matches them.
    ''' </summary>
    Private Sub SetBgColor()
        Try
            Select Case m_CompareAvgType
                Case enumCompareAvgType.Horizontal
                    oGridHorizonLeft.BackColor = m_BgColor
                    oGridHorizonRight.BackColor = m_BgColor
                Case enumCompareAvgType.Vertical
                    oGridVertical.BackColor = m_BgColor
            End Select
            PictureBox1.BackColor = m_BgColor
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Fills arrTextCol with sample text for each column, which SetMinColumnWidth measures to get
    ''' minimum widths. Index 0 is not assigned here.
    ''' </summary>
    Private Sub SetarrTextCol()
        Try
            arrTextCol(1) = "30."
            arrTextCol(2) = "30.CHARAN-F"
            arrTextCol(3) = "000,000,000"
            arrTextCol(4) = "000,000,000"
            arrTextCol(5) = "0,000.00"
            arrTextCol(6) = "000.00"
            arrTextCol(7) = "00.00"
            ' Column 8 is sized for the two samples of columns 6 and 7 placed end to end.
            arrTextCol(8) = arrTextCol(6) & arrTextCol(7)

        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Measures each sample string in arrTextCol with the current font on gDC and stores the
    ''' rounded width in arrMinWidthCol. The loop runs over ColWidth's length, so arrTextCol and
    ''' arrMinWidthCol must be at least that long. It needs GetDC and SetarrTextCol to have run
    ''' first; without gDC, the call fails and is reported.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        'Measure the text width of each column by using grid font and size
        Dim oSize As SizeF
        Dim oFont As Font
        Dim i As Byte
        Try
            ' The Font(String, Single) constructor takes the size in points; a missing family or a
            ' size of 0 makes it throw, which skips all measuring.
            oFont = New Font(m_FontName, m_FontSize)
            For i = 0 To ColWidth.Length - 1
                oSize = gDC.MeasureString(arrTextCol(i), oFont)
                ' Math.Round rounds halves to even, so a width of 52.5 becomes 52 and 53.5 becomes
                ' 54.
                arrMinWidthCol(i) = Math.Round(oSize.Width)
            Next
            oSize = Nothing
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        Finally
            ' oFont stays Nothing if the constructor threw, hence the check before Dispose; the
            ' Finally releases the font on both the normal and the error path.
            If oFont IsNot Nothing Then oFont.Dispose()
        End Try
    End Sub

End Class
