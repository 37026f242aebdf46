' Shows a live scan of trading symbols ranked by their percentage of buy or sell volume, as a user
' control with a filter bar above a grid drawn into PictureBox1. LoadControl builds the grid,
' applies the stored settings and calls GetWebService, which sends the filter as one '|'-joined
' request; ws_ReturnValueCompleted parses the reply into oList and draws it. After that, DataIn
' hands each broadcast LE message to DataInProcess on the UI thread, which updates, inserts or
' drops that symbol, re-sorts the list and redraws the grid. The flag bGetWs is shared by these
' paths: it is cleared while a request is in flight, and live messages and most grid actions are
' ignored until the reply sets it again.
Imports System.Web.Services.Protocols
Imports System.Net
Imports TorneRel.Libraries

Public Class wcScanBuySellTrend

    ''' <summary>
    ''' Set True only at the end of LoadControl. Until then the appearance setters just store their
    ''' values, DrawTable may run, and ClearGridList and ResizePicturebox do nothing. Afterwards
    ''' each setter re-applies its value to the live grid at once.
    ''' </summary>
    Private bLoaded As Boolean = False
    ''' <summary>
    ''' Grid model drawn into PictureBox1. Rows and columns are 1-based: row 1 holds the header and
    ''' rows from 2 hold symbols. Its MouseOver and MouseLeave events drive the cursor and the
    ''' column events raised here.
    ''' </summary>
    Public WithEvents oGridList As clsGridList.clsGridList = Nothing
    ''' <summary>
    ''' Column names indexed like the grid. Index 0 is a placeholder that is never added, so the
    ''' eight real columns are 1 to 8, and DrawTable, SetMinColWidth and ResizePicturebox all loop
    ''' from 1 to Length - 1.
    ''' </summary>
    Private arrColName As String() = {"Blank", "Symbol", "Last", "Chg", "%Chg", "%Buy", "%Sell", "AccVol", "AccVal(K฿)"}
    ''' <summary>
    ''' Widths of columns 1 to 8 as percentages of PictureBox1's width; they add up to 100. With a
    ''' 500-pixel picture box, Symbol gets 14 * 500 / 100 = 70 pixels. ResizePicturebox raises any
    ''' column to its entry in arrMinColWidth.
    ''' </summary>
    Private arrColWidth As Double() = {0, 14, 12, 10, 10, 11, 11, 16, 16}
    ''' <summary>
    ''' Graphics on PictureBox1 used for single-cell redraws outside Paint. GetDC creates it, and
    ''' the Resize and HandleCreated handlers replace it once it exists.
    ''' </summary>
    Private gDC As Graphics = Nothing
    ''' <summary>
    ''' Minimum pixel width per column, measured by SetMinColWidth from the sample texts in
    ''' arrTextColWidth. It has nine slots so the indices match arrColName. It stays zero until a
    ''' font change after loading fills it, and until then only the percentages count.
    ''' </summary>
    Private arrMinColWidth As Double() = New Double(8) {}
    Private arrTextColWidth As String() = New String(8) {}


    ''' <summary>
    ''' Gate for the web-service round trip. GetWebService clears it before sending and the reply
    ''' handler sets it again. While it is False, DataInProcess drops live messages, and the grid's
    ''' drag, left double-click and hover actions are skipped.
    ''' </summary>
    Private bGetWs As Boolean = True
    ''' <summary>
    ''' Retry limit for replies containing EXCEPTION or ERROR. The check is count &lt;= limit before
    ''' incrementing, so with 10 the request is re-sent up to 11 times. bytCountGetWs goes back to 0
    ''' only after a reply has been parsed without an exception.
    ''' </summary>
    Private bytNumGetWs As Byte = 10
    Private bytCountGetWs As Byte = 0

    ''' <summary>
    ''' Upper row bound used by the flash checks in DataInProcess and SetFlashActive. DrawTable
    ''' itself always adds ten data rows, rows 2 to 11, whatever this holds.
    ''' </summary>
    Public DefaultRow As Integer = 10
    ''' <summary>
    ''' Shares per board lot, used to convert the AccVol threshold. ConvertToVolume divides by it,
    ''' and SetDisplayVolume divides or multiplies by it when the display unit changes. With 100, a
    ''' threshold of 50,000 shares is sent as 500.
    ''' </summary>
    Public DefaultBoardLot As Integer = 100

    ' ******* Instance Variable *********

    Private WithEvents ws As TorneRel.Libraries.WebService.wsRef.Service = Nothing
    ''' <summary>
    ''' Parser for broadcast messages. DataInProcess loads each message into it and then reads
    ''' fields either by enum name or by position.
    ''' </summary>
    Private oMsg As BroadcastMsg.Message = Nothing
    ''' <summary>
    ''' Holds the ranked symbols twice: in ListSymbols, which is ordered and drives the grid rows,
    ''' and in dictListSymbols, which is keyed by symbol. Every add or remove in this class updates
    ''' both, and the list is re-sorted with SortListScanBuySell after each change.
    ''' </summary>
    Public oList As clsListSymbols = Nothing
    Public bFirstLoad As Boolean = False
    Public bIsSupportSETTHSIChangeName As Boolean = False
    Public bIsSupportSET50FF As Boolean = False
    Public bIsSupportSET100FF As Boolean = False
    ''' <summary>
    ''' Combo labels for three symbol groups. GetSymbolGroupType returns them when selecting a
    ''' group, and InitialParamSymbolType matches the combo text against them to get the enum value
    ''' back.
    ''' </summary>
    Public strSETTHSIUseName As String = "SETESG"
    Public strSET50FFUseName As String = "SET50FF"
    Public strSET100FFUseName As String = "SET100FF"

    ' ******* Local variables to hold property values **********

    Private m_KeyAuth As String = ""
    Private m_Url As String = ""
    Private m_FontHeaderColor As System.Drawing.Color
    Private m_SortHeaderBgColor As System.Drawing.Color
    Private m_HeaderBgColor As System.Drawing.Color
    ''' <summary>
    ''' Names of the selected sector and industry. InitialParamSubSymbolType sets one and empties
    ''' the other according to SymbolType. The request carries the matching number from mdlFunction,
    ''' not the name.
    ''' </summary>
    Private strSector As String = ""
    Private strIndustry As String = ""
    ''' <summary>
    ''' Raw lists in the form 'Name;No|Name;No|...'. InitialComboSector and InitialComboIndustry
    ''' parse them once into dictSector and dictIndustry.
    ''' </summary>
    Private strListOfSector As String = ""
    Private strListOfIndustry As String = ""
    Private m_SymbolType As enumSymbolType = enumSymbolType.TypeAll
    Private m_SortType As enumSortType = enumSortType.PercentBuy
    Private m_GridColor As System.Drawing.Color
    Private m_BgColor As System.Drawing.Color
    Private m_FontName As String = ""
    Private m_FontSize As Integer = 0
    ''' <summary>
    ''' Filter thresholds, each kept as a string or left empty. ChkValueControl and InitialCondition
    ''' store them without separators (for example '12346'), while the text boxes show them with
    ''' separators. AccVol is in the unit chosen by DisplayVolume.
    ''' </summary>
    Private strAccVol As String = ""
    Private strAccVal As String = ""
    Private strAvgVal5 As String = ""
    Private m_NoChgColor As System.Drawing.Color
    Private m_CeilingColor As System.Drawing.Color
    Private m_FloorColor As System.Drawing.Color
    Private m_ValueColor As System.Drawing.Color
    Private m_UpColor As System.Drawing.Color
    Private m_DownColor As System.Drawing.Color
    Private m_BuyColor As System.Drawing.Color
    Private m_SellColor As System.Drawing.Color
    Private m_VolumeColor As System.Drawing.Color
    Private bDisplayVolume As Boolean = False
    Private bFlash As Boolean = False
    Private m_FlashColor As System.Drawing.Color
    ''' <summary>
    ''' The AvgVal5 value restored in three cases: on first load, when the user lacks the Useable
    ''' permission, and when the box holds text that is not a number.
    ''' </summary>
    Private strDefaultAvgVal5 As String = "10.00"

    ''' <summary>
    ''' Controls the three threshold boxes: Unseen hides them, Useable shows them, and Disable shows
    ''' them greyed out. Any value but Useable also makes RestorePermission reset the thresholds
    ''' before the first request.
    ''' </summary>
    Private oDisplayAdvanceMode As enumPermission = enumPermission.Unseen
    Private strParamSymbolType As String = ""

    Private m_BgComboBoxColor As Color
    Private m_FontComboBoxColor As Color

    Private m_BgToolStripColor As Color
    Private m_FontToolStripColor As Color
    Private m_BgTextBoxColor As Color
    Private m_FontTextBoxColor As Color

    ' *******  Events  ***********
    Public Event Active()
    ''' <summary>
    ''' Raised on a left mouse-down over a filled Symbol cell, with that symbol and its current text
    ''' colour.
    ''' </summary>
    Public Event Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    ''' <summary>
    ''' StartGetWs and ItemChange are raised at the end of every GetWebService call, even when no
    ''' request was sent. LoadComplete is raised once for every reply, including error replies that
    ''' trigger a retry.
    ''' </summary>
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event ItemChange(ByVal SymbolType As enumSymbolType, ByVal Industry As String, ByVal Sector As String, ByVal SortType As enumSortType, ByVal AccVol As String, ByVal AccVal As String, ByVal AvgVal5 As String)

    ''' <summary>
    ''' Builds the grid once, before bLoaded is set. It adds eight columns sized by arrColWidth, a
    ''' header row 1 drawn as ordinary bold cells (the grid's own column headers are hidden), and
    ''' rows 2 to 11 with alignments and number formats. Once loaded, a further call does nothing.
    ''' </summary>
    Private Sub DrawTable()

        Dim byteCol As Byte
        Dim intRow As Integer

        Try
            If bLoaded = False Then
                If oGridList Is Nothing = False Then
                    With oGridList
                        For byteCol = 1 To arrColName.Length - 1
                            ' The initial width is only the percentage of the current picture box
                            ' width; ResizePicturebox applies the minimum widths later.
                            oGridList.AddColumn(arrColName(byteCol), (arrColWidth(byteCol) * PictureBox1.Width / 100))
                        Next
                        .ColumnHeaderVisible = False
                        ' This first AddItem becomes row 1, which holds the header texts written
                        ' below.
                        oGridList.AddItem("")

                        For byteCol = 1 To arrColName.Length - 1
                            oGridList.FontBoldMatrix(1, byteCol) = True
                            ' Column 7 is AccVol, and its header names the unit chosen by
                            ' DisplayVolume. SetDisplayVolumeToControl rewrites the same cell when
                            ' the unit changes.
                            If byteCol = 7 Then
                                If bDisplayVolume Then
                                    oGridList.TextMatrix(1, byteCol) = "AccVol(Board Lot)"
                                Else
                                    oGridList.TextMatrix(1, byteCol) = "AccVol(Share)"
                                End If
                            Else
                                oGridList.TextMatrix(1, byteCol) = arrColName(byteCol)
                            End If
                            oGridList.TextAlignMatrix(1, byteCol) = clsGridList.TextAlign.taMiddleCenter
                            oGridList.ForeColorMatrix(1, byteCol) = m_FontHeaderColor

                            ' The column matching the current SortType gets the sort background:
                            ' column 5 for %Buy, column 6 for %Sell.
                            If byteCol = 5 AndAlso SortType = enumSortType.PercentBuy Then
                                oGridList.BackColorMatrix(1, byteCol) = m_SortHeaderBgColor
                            ElseIf byteCol = 6 AndAlso SortType = enumSortType.PercentSell Then
                                oGridList.BackColorMatrix(1, byteCol) = m_SortHeaderBgColor
                            Else
                                oGridList.BackColorMatrix(1, byteCol) = m_HeaderBgColor
                            End If
                        Next

                        For intRow = 2 To 11
                            oGridList.AddItem("")
                            ' Columns 2 and 3 (Last and Chg) are underlined, and the hover
                            ' handlers show a hand cursor over those same two columns.
                            oGridList.TextUnderlineMatrix(intRow, 2) = True
                            oGridList.TextUnderlineMatrix(intRow, 3) = True
                            oGridList.TextAlignMatrix(intRow, 1) = clsGridList.TextAlign.taMiddleLeft
                            oGridList.TextAlignMatrix(intRow, 2) = clsGridList.TextAlign.taMiddleRight
                            oGridList.TextAlignMatrix(intRow, 3) = clsGridList.TextAlign.taMiddleRight
                            oGridList.TextAlignMatrix(intRow, 4) = clsGridList.TextAlign.taMiddleRight
                            oGridList.TextAlignMatrix(intRow, 5) = clsGridList.TextAlign.taMiddleRight
                            oGridList.TextAlignMatrix(intRow, 6) = clsGridList.TextAlign.taMiddleRight
                            oGridList.TextAlignMatrix(intRow, 8) = clsGridList.TextAlign.taMiddleRight
                            oGridList.TextAlignMatrix(intRow, 7) = clsGridList.TextAlign.taMiddleRight
                            ' Column 1 gets the grid's 'Symbol' format. Columns 2 to 6 show two
                            ' decimals, and the volume and value columns 7 and 8 show whole
                            ' numbers with separators, so 1234567.8 shows as 1,234,568.
                            oGridList.FormatStringMatrix(intRow, 1) = "Symbol"
                            oGridList.FormatStringMatrix(intRow, 2) = "#,##0.00"
                            oGridList.FormatStringMatrix(intRow, 3) = "#,##0.00"
                            oGridList.FormatStringMatrix(intRow, 4) = "#,##0.00"
                            oGridList.FormatStringMatrix(intRow, 5) = "#,##0.00"
                            oGridList.FormatStringMatrix(intRow, 6) = "#,##0.00"
                            oGridList.FormatStringMatrix(intRow, 8) = "#,##0"
                            oGridList.FormatStringMatrix(intRow, 7) = "#,##0"
                        Next
                    End With
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawHeadTable", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the sample texts whose rendered widths become the column minimums. Index 0 belongs to
    ''' the placeholder column and stays empty.
    ''' </summary>
    Private Sub SetTextColWidth()
        Try
            arrTextColWidth(0) = ""
            arrTextColWidth(1) = "Symbol"
            arrTextColWidth(2) = "000.00"
            arrTextColWidth(3) = "00.00"
            arrTextColWidth(4) = "00.00.00"
            arrTextColWidth(5) = "0,000.00"
            arrTextColWidth(6) = "000.00"
            arrTextColWidth(7) = "0,000"
            arrTextColWidth(8) = "0,000"
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetArrayTextColWidth ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Measures each sample text on gDC with a font built from m_FontName and m_FontSize, and
    ''' rounds to whole pixels. Math.Round rounds halves to even, so 47.5 gives 48 and 46.5 gives
    ''' 46. gDC must already exist: if it is Nothing the measurement throws, the error goes to
    ''' SendErrorMsg, and the remaining minimums keep their old values. The temporary font is
    ''' disposed in Finally.
    ''' </summary>
    Private Sub SetMinColWidth()

        Dim Sz As SizeF = New SizeF
        Dim F As Font = Nothing
        Dim byteCol As Byte
        Try
            F = New Font(m_FontName, m_FontSize)
            For byteCol = 1 To arrColName.Length - 1
                Sz = gDC.MeasureString(arrTextColWidth(byteCol), F)
                arrMinColWidth(byteCol) = Math.Round(Sz.Width)
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetMinColWidth ", ex.Message)
        Finally
            If F IsNot Nothing Then F.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Empties every data row from row 2 to the last, keeping the header row, and resets column 2's
    ''' background, which a flash may have coloured. It does nothing before loading, so the first
    ''' GetWebService call from LoadControl leaves the freshly drawn grid untouched.
    ''' </summary>
    Private Sub ClearGridList()
        Dim byteRow, Bytecol As Byte
        Try
            If bLoaded Then
                For byteRow = 2 To oGridList.Rows
                    For Bytecol = 1 To arrColName.Length - 1
                        oGridList.TextMatrix(byteRow, Bytecol) = ""
                    Next
                    ' The colour is compared first so an unchanged cell is not written again.
                    If oGridList.BackColorMatrix(byteRow, 2) <> m_BgColor Then
                        oGridList.BackColorMatrix(byteRow, 2) = m_BgColor
                    End If
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ClearGridList", ex.Message)
        End Try
    End Sub

    Private oToolStripRenderMode As System.Windows.Forms.ToolStripRenderMode = System.Windows.Forms.ToolStripRenderMode.Custom
    ''' <summary>
    ''' Decodes the symbol names in web-service replies.
    ''' </summary>
    Private oEncryptDecrypt As New TorneRel.Libraries.EncryptCharacter.EncryptCharacter
    ''' <summary>
    ''' Unlike the colour properties, a change here is applied to the tool strip at once, whether or
    ''' not the control is loaded.
    ''' </summary>
    Public Property ToolStripRenderMode() As System.Windows.Forms.ToolStripRenderMode
        Get
            Return oToolStripRenderMode
        End Get
        Set(ByVal value As System.Windows.Forms.ToolStripRenderMode)
            If oToolStripRenderMode <> value Then
                oToolStripRenderMode = value
                SetToolStripRenderMode()
            End If
        End Set
    End Property
    Private Sub SetToolStripRenderMode()
        Try
            ToolStrip1.RenderMode = oToolStripRenderMode
            ' The two flat render modes give the three threshold boxes single flat borders; every
            ' other mode gives them 3-D borders.
            If oToolStripRenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode OrElse _
            oToolStripRenderMode = System.Windows.Forms.ToolStripRenderMode.Professional Then
                Me.txtAccVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                Me.txtAccVol.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                Me.txtAvgVal5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Else
                Me.txtAccVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                Me.txtAccVol.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                Me.txtAvgVal5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetToolStripRenderMode ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The appearance setters below all work alike. The value is stored, and it is pushed to the
    ''' controls only when it differs and the control is loaded. Before loading, LoadControl applies
    ''' every stored value in one pass.
    ''' </summary>
    Public Property BgTextBoxColor() As Color
        Get
            Return m_BgTextBoxColor
        End Get
        Set(ByVal value As Color)
            If m_BgTextBoxColor <> value Then
                m_BgTextBoxColor = value
                If bLoaded Then
                    SetBgTextBoxColor()
                End If
            End If
        End Set
    End Property
    Public Property FontTextBoxColor() As Color
        Get
            Return m_FontTextBoxColor
        End Get
        Set(ByVal value As Color)
            If m_FontTextBoxColor <> value Then
                m_FontTextBoxColor = value
                If bLoaded Then
                    SetFontTextBoxColor()
                End If
            End If
        End Set
    End Property
    Public Property BgToolStripColor() As Color
        Get
            Return m_BgToolStripColor
        End Get
        Set(ByVal value As Color)
            If m_BgToolStripColor <> value Then
                m_BgToolStripColor = value
                If bLoaded Then
                    SetBgToolStripColor()
                End If
            End If
        End Set
    End Property
    Public Property FontToolStripColor() As Color
        Get
            Return m_FontToolStripColor
        End Get
        Set(ByVal value As Color)
            If m_FontToolStripColor <> value Then
                m_FontToolStripColor = value
                If bLoaded Then
                    SetFontToolStripColor()
                End If
            End If
        End Set
    End Property
    Public Property FontComboBoxColor() As Color
        Get
            Return m_FontComboBoxColor
        End Get
        Set(ByVal value As Color)
            If m_FontComboBoxColor <> value Then
                m_FontComboBoxColor = value
                If bLoaded Then
                    SetFontComboBoxColor()
                End If
            End If
        End Set
    End Property
    Public Property BgComboBoxColor() As Color
        Get
            Return m_BgComboBoxColor
        End Get
        Set(ByVal value As Color)
            If m_BgComboBoxColor <> value Then
                m_BgComboBoxColor = value
                If bLoaded Then
                    SetBgComboBoxColor()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Only stored. It takes effect through RestorePermission and SetPermissionControl in
    ''' LoadControl, so it must be set before LoadControl is called.
    ''' </summary>
    Public Property DisplayAdvanceMode() As enumPermission
        Get
            Return oDisplayAdvanceMode
        End Get
        Set(ByVal value As enumPermission)
            If oDisplayAdvanceMode <> value Then
                oDisplayAdvanceMode = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' A ';'-separated list of combo labels, such as 'ALL;SET;INDUSTRY;SECTOR'.
    ''' InitialComboSymbolType splits it into the group combo's items.
    ''' </summary>
    Public Property ParamSymbolType() As String
        Get
            Return strParamSymbolType
        End Get
        Set(ByVal value As String)
            strParamSymbolType = value
        End Set
    End Property
    Public Property DefaultAvgVal5() As String
        Get
            Return strDefaultAvgVal5
        End Get
        Set(ByVal value As String)
            If strDefaultAvgVal5 <> value Then
                strDefaultAvgVal5 = value
            End If
        End Set
    End Property
    Public ReadOnly Property PictureBox() As PictureBox
        Get
            Return PictureBox1
        End Get
    End Property
    ''' <summary>
    ''' The colour handed to each clsFlash created on a price change. A new value affects only
    ''' flashes started afterwards.
    ''' </summary>
    Public Property FlashColor() As Color
        Get
            Return m_FlashColor
        End Get
        Set(ByVal value As Color)
            If m_FlashColor <> value Then
                m_FlashColor = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' When False, a price change never starts a flash timer.
    ''' </summary>
    Public Property Flash() As Boolean
        Get
            Return bFlash
        End Get
        Set(ByVal value As Boolean)
            If bFlash <> value Then
                bFlash = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Each colour setter from here to NoChgColor recolours by rewriting all rows through
    ''' SetFontColor, that is through oList.RefreshDataToGrid. No single cell is repainted for these
    ''' colours.
    ''' </summary>
    Public Property DownColor() As System.Drawing.Color
        Get
            Return m_DownColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_DownColor <> Value Then
                m_DownColor = Value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property
    Public Property UpColor() As System.Drawing.Color
        Get
            Return m_UpColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_UpColor <> Value Then
                m_UpColor = Value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' After loading, a unit switch first converts the threshold (SetDisplayVolume) and then
    ''' relabels the label and the header cell (SetDisplayVolumeToControl). Before loading only the
    ''' flag changes, and LoadControl labels the controls from it.
    ''' </summary>
    Public Property DisplayVolume() As Boolean
        Get
            Return bDisplayVolume
        End Get
        Set(ByVal Value As Boolean)
            If bDisplayVolume <> Value Then
                bDisplayVolume = Value
                If bLoaded Then
                    SetDisplayVolume()
                    SetDisplayVolumeToControl()
                End If
            End If
        End Set
    End Property
    Public Property VolumeColor() As System.Drawing.Color
        Get
            Return m_VolumeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_VolumeColor <> Value Then
                m_VolumeColor = Value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property
    Public Property BuyColor() As System.Drawing.Color
        Get
            Return m_BuyColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_BuyColor <> Value Then
                m_BuyColor = Value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property
    Public Property SellColor() As System.Drawing.Color
        Get
            Return m_SellColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_SellColor <> Value Then
                m_SellColor = Value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property
    Public Property ValueColor() As System.Drawing.Color
        Get
            Return m_ValueColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_ValueColor <> Value Then
                m_ValueColor = Value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property
    Public Property CeilingColor() As System.Drawing.Color
        Get
            Return m_CeilingColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_CeilingColor <> Value Then
                m_CeilingColor = Value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property
    Public Property FloorColor() As System.Drawing.Color
        Get
            Return m_FloorColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_FloorColor <> Value Then
                m_FloorColor = Value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property
    Public Property NoChgColor() As System.Drawing.Color
        Get
            Return m_NoChgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_NoChgColor <> Value Then
                m_NoChgColor = Value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property
    Public Property AccVal() As String
        Get
            Return strAccVal
        End Get
        Set(ByVal value As String)
            If strAccVal <> value Then
                strAccVal = value
            End If
        End Set
    End Property
    Public Property AccVol() As String
        Get
            Return strAccVol
        End Get
        Set(ByVal value As String)
            If strAccVol <> value Then
                strAccVol = value
            End If
        End Set
    End Property
    Public Property AvgVal5() As String
        Get
            Return strAvgVal5
        End Get
        Set(ByVal value As String)
            If strAvgVal5 <> value Then
                strAvgVal5 = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' ws is created in New, so this can be set any time after construction; the new address is
    ''' used from the next request on.
    ''' </summary>
    Public Property Url() As String
        Get
            Return m_Url
        End Get
        Set(ByVal strUrl As String)
            If m_Url <> strUrl Then
                m_Url = strUrl
                ws.Url = m_Url
            End If
        End Set
    End Property
    Public WriteOnly Property SetIProxy() As WebProxy
        Set(ByVal Value As WebProxy)
            ws.Proxy = Value
        End Set
    End Property
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal Value As Integer)
            If ws Is Nothing = False Then
                ws.Timeout = Value
            End If
        End Set
    End Property
    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal Value As Boolean)
            If ws Is Nothing = False Then
                ws.MyKeepAlive = Value
            End If
        End Set
    End Property
    Public WriteOnly Property SetMySoapVersion() As SoapProtocolVersion
        Set(ByVal Value As SoapProtocolVersion)
            If ws Is Nothing = False Then
                ws.SoapVersion = Value
            End If
        End Set
    End Property
    Public WriteOnly Property SetMyHttpVersion() As System.Version
        Set(ByVal Value As System.Version)
            If ws Is Nothing = False Then
                ws.MyHttpVersion = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Sent as the first argument of every ReturnValueAsync request.
    ''' </summary>
    Public Property KeyAuth() As String
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal Value As String)
            If m_KeyAuth <> Value Then
                m_KeyAuth = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' After loading, the order of the steps matters. The grid font is set first, then the sample
    ''' texts and minimum widths are measured with the new font, and only then are the column widths
    ''' recomputed and the box repainted. FontSize follows the same steps.
    ''' </summary>
    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal strFontName As String)
            If m_FontName <> strFontName Then
                m_FontName = strFontName
                If bLoaded Then
                    SetFontName()
                    SetTextColWidth()
                    SetMinColWidth()
                    ResizePicturebox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal intFontSize As Integer)
            If m_FontSize <> intFontSize Then
                m_FontSize = intFontSize
                If bLoaded Then
                    SetFontSize()
                    SetTextColWidth()
                    SetMinColWidth()
                    ResizePicturebox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes the flag held in mdlMain rather than a field of this control. ForTestLoad
    ''' checks the same flags when adding the DR and DRx labels.
    ''' </summary>
    Public Property IsSupportDRGroup() As Boolean
        Get
            Return mdlMain.bIsSupportDRGroup
        End Get
        Set(ByVal value As Boolean)
            mdlMain.bIsSupportDRGroup = value
        End Set
    End Property
    Public Property IsSupportDRxGroup() As Boolean
        Get
            Return mdlMain.bIsSupportDRxGroup
        End Get
        Set(ByVal value As Boolean)
            mdlMain.bIsSupportDRxGroup = value
        End Set
    End Property
    ''' <summary>
    ''' Also repaints the whole box, because SetBgColor changes the control, picture box and grid
    ''' backgrounds together.
    ''' </summary>
    Public Property BgColor() As System.Drawing.Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal newValue As System.Drawing.Color)
            If m_BgColor <> newValue Then
                m_BgColor = newValue
                If bLoaded Then
                    SetBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property GridColor() As System.Drawing.Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_GridColor <> Value Then
                m_GridColor = Value
                If bLoaded Then
                    SetGridColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property HeaderBgColor() As System.Drawing.Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_HeaderBgColor <> Value Then
                m_HeaderBgColor = Value
                If bLoaded Then
                    SetHeaderBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property FontHeaderColor() As System.Drawing.Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_FontHeaderColor <> Value Then
                m_FontHeaderColor = Value
                If bLoaded Then
                    SetFontHeaderColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Redraws only the header cell of the current sort column. No full refresh is needed because
    ''' RefreshBgColor draws the cell itself.
    ''' </summary>
    Public Property SortHeaderBgColor() As System.Drawing.Color
        Get
            Return m_SortHeaderBgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_SortHeaderBgColor <> Value Then
                m_SortHeaderBgColor = Value
                If bLoaded Then
                    SetSortHeaderBgColor()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Only stored. On each request, InitialParamSortType overwrites it from the radio buttons and
    ''' the header colours follow in SetColSortTypeBgColor. SetRadioSortType does the reverse at
    ''' load time.
    ''' </summary>
    Public Property SortType() As enumSortType
        Get
            Return m_SortType
        End Get
        Set(ByVal newValue As enumSortType)
            If m_SortType <> newValue Then
                m_SortType = newValue
            End If
        End Set
    End Property
    Public Property Sector() As String
        Get
            Return strSector
        End Get
        Set(ByVal value As String)
            If strSector <> value Then
                strSector = value
            End If
        End Set
    End Property
    Public Property Industry() As String
        Get
            Return strIndustry
        End Get
        Set(ByVal value As String)
            If strIndustry <> value Then
                strIndustry = value
            End If
        End Set
    End Property
    Public Property ListOfSector() As String
        Get
            Return strListOfSector
        End Get
        Set(ByVal value As String)
            If strListOfSector <> value Then
                strListOfSector = value
            End If
        End Set
    End Property
    Public Property ListOfIndustry() As String
        Get
            Return strListOfIndustry
        End Get
        Set(ByVal value As String)
            If strListOfIndustry <> value Then
                strListOfIndustry = value
            End If
        End Set
    End Property
    Public Property SymbolType() As enumSymbolType
        Get
            Return m_SymbolType
        End Get
        Set(ByVal newValue As enumSymbolType)
            If m_SymbolType <> newValue Then
                m_SymbolType = newValue
            End If
        End Set
    End Property
    Public Sub SetFontTextBoxColor()
        Try
            Me.txtAccVal.ForeColor = m_FontTextBoxColor
            Me.txtAccVol.ForeColor = m_FontTextBoxColor
            Me.txtAvgVal5.ForeColor = m_FontTextBoxColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontTextBoxColor ", ex.Message)

        End Try
    End Sub
    Public Sub SetBgTextBoxColor()
        Try
            Me.txtAccVal.BackColor = m_BgTextBoxColor
            Me.txtAccVol.BackColor = m_BgTextBoxColor
            Me.txtAvgVal5.BackColor = m_BgTextBoxColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetBgTextBoxColor ", ex.Message)
        End Try
    End Sub
    Public Sub SetFontToolStripColor()

        Try
            Me.ToolStrip1.ForeColor = m_FontToolStripColor
            Me.Panel2.ForeColor = m_FontToolStripColor
            Me.rdbBuy.ForeColor = m_FontToolStripColor
            Me.rdbSell.ForeColor = m_FontToolStripColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontToolStripColor ", ex.Message)
        End Try

    End Sub
    Public Sub SetBgToolStripColor()
        Try
            Me.ToolStrip1.BackColor = m_BgToolStripColor
            Me.Panel2.BackColor = m_BgToolStripColor
            Me.rdbBuy.BackColor = m_BgToolStripColor
            Me.rdbSell.BackColor = m_BgToolStripColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetBgToolStrip ", ex.Message)
        End Try
    End Sub
    Public Sub SetFontComboBoxColor()
        Try
            Me.ComboBox_SymbolType.ForeColor = m_FontComboBoxColor
            Me.ComboBox_Industry.ForeColor = m_FontComboBoxColor
            Me.ComboBox_Sector.ForeColor = m_FontComboBoxColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontComboBoxColor ", ex.Message)
        End Try
    End Sub
    Public Sub SetBgComboBoxColor()
        Try
            Me.ComboBox_SymbolType.BackColor = m_BgComboBoxColor
            Me.ComboBox_Industry.BackColor = m_BgComboBoxColor
            Me.ComboBox_Sector.BackColor = m_BgComboBoxColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetBgComboBoxColor ", ex.Message)
        End Try
    End Sub
    Private Sub SetFontName()
        Try
            oGridList.FontName = m_FontName
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFont", ex.Message)
        End Try
    End Sub
    Private Sub SetFontSize()
        Try
            oGridList.FontSize = m_FontSize
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFont", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Converts the AccVol threshold to the new unit after DisplayVolume has flipped, first
    ''' re-rendering the grid with bGetWs held False and restoring the earlier gate value at the
    ''' end. Switching to board lots divides by DefaultBoardLot and switching back multiplies, so a
    ''' box showing '50,000' becomes 500 and then 50,000 again. When the box is empty or not
    ''' numeric, the stored AccVol is converted instead.
    ''' </summary>
    Private Sub SetDisplayVolume()

        Dim strTextVolume As String = ""
        Dim strVolume As String = ""
        Dim bPrevGetWs As Boolean = bGetWs
        Try
            bGetWs = False
            If Not oList.ListSymbols Is Nothing Then
                If oList.ListSymbols.Count > 0 Then
                    oList.RefreshDataToGrid(Me)
                End If
            End If

            strTextVolume = txtAccVol.Text
            strVolume = AccVol

            If DisplayVolume Then
                If strTextVolume <> "" AndAlso IsNumeric(strTextVolume) Then
                    ' Assigning the number to Text fires the TextChanged handler, which adds
                    ' separators. AccVol then copies the box text, which may already carry them,
                    ' such as '50,000'.
                    txtAccVol.Text = (CDbl(strTextVolume) / DefaultBoardLot)
                    AccVol = txtAccVol.Text
                Else
                    AccVol = CDbl(ChkVal(strVolume)) / DefaultBoardLot
                End If
            Else
                If strTextVolume <> "" AndAlso IsNumeric(strTextVolume) Then
                    txtAccVol.Text = (CDbl(strTextVolume) * DefaultBoardLot)
                    AccVol = txtAccVol.Text
                Else
                    AccVol = CDbl(ChkVal(strVolume)) * DefaultBoardLot
                End If
            End If
            bGetWs = bPrevGetWs
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetDisplayVolume ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The header cell is written through RefreshTextMatrix, which redraws only that cell and only
    ''' when its text differs.
    ''' </summary>
    Private Sub SetDisplayVolumeToControl()
        Try
            If bDisplayVolume Then
                lbAccVol.Text = "AccVol (Board Lot) >"
                RefreshTextMatrix(1, 7, "AccVol (Board Lot)")
            Else
                lbAccVol.Text = "AccVol (Share) >"
                RefreshTextMatrix(1, 7, "AccVol (Share)")
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetDisplayVolumeControl ", ex.Message)
        End Try
    End Sub
    Private Sub SetFontHeaderColor()
        Dim byteCol As Byte
        Try
            For byteCol = 1 To arrColName.Length - 1
                RefreshFontColor(1, byteCol, m_FontHeaderColor)
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontHeaderColor ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Repaints the header backgrounds but leaves the current sort column alone. Column 5 (%Buy) is
    ''' repainted only when sorting by sell, and column 6 (%Sell) only when sorting by buy, so the
    ''' sort highlight stays.
    ''' </summary>
    Private Sub SetHeaderBgColor()
        Dim byteCol As Byte
        Try
            For byteCol = 1 To arrColName.Length - 1
                If byteCol = 5 Then
                    If Me.SortType = enumSortType.PercentSell Then
                        RefreshBgColor(1, byteCol, m_HeaderBgColor)
                    End If
                ElseIf byteCol = 6 Then
                    If Me.SortType = enumSortType.PercentBuy Then
                        RefreshBgColor(1, byteCol, m_HeaderBgColor)
                    End If
                Else
                    RefreshBgColor(1, byteCol, m_HeaderBgColor)
                End If
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetHeaderBgColor ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Touches only the sort column; the other of columns 5 and 6 keeps whatever background it has.
    ''' SetColSortTypeBgColor sets both.
    ''' </summary>
    Private Sub SetSortHeaderBgColor()
        Try
            If Me.SortType = enumSortType.PercentBuy Then
                RefreshBgColor(1, 5, m_SortHeaderBgColor)
            ElseIf Me.SortType = enumSortType.PercentSell Then
                RefreshBgColor(1, 6, m_SortHeaderBgColor)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetSortHeaderBgColor ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Applies colour changes by rewriting all rows through oList.RefreshDataToGrid. With an empty
    ''' list there is nothing to recolour.
    ''' </summary>
    Private Sub SetFontColor()
        Try
            If Not oList.ListSymbols Is Nothing Then
                If oList.ListSymbols.Count > 0 Then
                    oList.RefreshDataToGrid(Me)
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontColor ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Column 2 of each data row is the cell clsFlash is given. Resetting it here clears any flash
    ''' colour left over when the background changes.
    ''' </summary>
    Private Sub SetBgColor()
        Dim i As Integer
        Try
            oGridList.BackColor = m_BgColor
            Me.BackColor = m_BgColor
            PictureBox1.BackColor = m_BgColor

            For i = 2 To oGridList.Rows
                oGridList.BackColorMatrix(i, 2) = m_BgColor
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetBgColor", ex.Message)
        End Try
    End Sub
    Private Sub SetGridColor()
        Try
            oGridList.BorderColor = m_GridColor
            oGridList.Border = True
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetGridColor", ex.Message)
        End Try
    End Sub
    Private Sub SetEnablePermission(ByVal bEnable As Boolean)
        lbAccVol.Enabled = bEnable
        txtAccVol.Enabled = bEnable
        lbAccVal.Enabled = bEnable
        txtAccVal.Enabled = bEnable
        lbAvgVal5.Enabled = bEnable
        txtAvgVal5.Enabled = bEnable
    End Sub
    Private Sub SetVisiblePermission(ByVal bVisible As Boolean)
        lbAccVol.Visible = bVisible
        txtAccVol.Visible = bVisible
        lbAccVal.Visible = bVisible
        txtAccVal.Visible = bVisible
        lbAvgVal5.Visible = bVisible
        txtAvgVal5.Visible = bVisible
    End Sub
    ''' <summary>
    ''' Runs after SetVisibleAllControl has hidden the three boxes. Useable only shows them and does
    ''' not re-enable them, and the separator before Go is hidden only for Unseen.
    ''' </summary>
    Private Sub SetPermissionControl()
        Try
            If DisplayAdvanceMode = enumPermission.Unseen Then
                tsSeparatorBeforGo.Visible = False
                SetVisiblePermission(False)
            ElseIf DisplayAdvanceMode = enumPermission.Useable Then
                SetVisiblePermission(True)
            ElseIf DisplayAdvanceMode = enumPermission.Disable Then
                SetVisiblePermission(True)
                SetEnablePermission(False)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetPermissionControl ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' When the threshold boxes are hidden or disabled, their values are reset before the first
    ''' request: AvgVal5 to DefaultAvgVal5 and the other two to empty. The request then carries only
    ''' the default AvgVal5.
    ''' </summary>
    Private Sub RestorePermission()
        Try
            If DisplayAdvanceMode <> enumPermission.Useable Then
                AvgVal5 = DefaultAvgVal5
                AccVol = ""
                AccVal = ""
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub RestorePermission ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Feeds a fixed LE message through DataIn, the same path a live broadcast takes; no Handles
    ''' clause attaches it here. The next three handlers and the two timer handlers do the same with
    ''' other fixed messages.
    ''' </summary>
    Private Sub TestDataIn(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DataIn("LE,PTT;76.25;4527;76.25;75.50;3;10:03:02;34331;75.750;76.250;0;0;4.161;2926;6.32;71612.2;0;536933.2;B;1625;1140;12347;8637;0;FINCIAL;100;A;99;53.5;BANK")
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DataIn("LE,SCB;120;28204;4.56;4.52;500;10:03:02;12766;4.520;4.480;.08;1.78571;1.547;602;41.86;67370.2;.0051;30017;B;20585;7619;7649;613;0;FINCIAL;100;A;5.8;3.14;BANK")
    End Sub
    Private Sub SET_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DataIn("LE,SCB;4.56;28204;4.56;4.52;500;10:03:02;12766;4.520;4.480;.08;1.78571;1.547;602;41.86;67370.2;.0051;30017;B;20585;7619;7649;613;0;FINCIAL;100;A;5.8;3.14;BANK")
    End Sub
    Private Sub SET50_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DataIn("LE,AMATA;4.56;22400;4.56;4.52;500;10:03:02;12766;4.520;4.480;.08;1.78571;1.547;602;41.86;67370.2;.0051;30017;B;12320;10080;7649;613;0;PROPCON;100;A;5.8;3.14;PROP")
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    Public Delegate Sub DataInHandler(ByVal strDataIn As String)
    ''' <summary>
    ''' Entry point for broadcast text from any thread. Invoke runs DataInProcess on the control's
    ''' UI thread and blocks the caller until it finishes. If the control has no window handle yet,
    ''' Invoke throws and the error is reported instead.
    ''' </summary>
    Public Sub DataIn(ByVal strText As String)
        Try
            Me.Invoke(New DataInHandler(AddressOf DataInProcess), New Object() {strText})
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DataIn ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Applies one broadcast message to the ranked list. Messages are ignored when empty, of a type
    ''' other than LE, or while a request is in flight. A symbol already listed is replaced if its
    ''' dominant side still matches SortType, and removed otherwise. A new symbol is added only if
    ''' oList.ChkCondition accepts it, after which the list is trimmed to 15. Every change re-sorts
    ''' the list before the grid is redrawn.
    ''' </summary>
    Private Sub DataInProcess(ByVal strTextDataIn As String)
        Dim oSymbol As New clsSymbol
        Dim intIndex As Integer
        Dim strSymbol As String = ""
        Dim intIndexRow As Integer = 0 ' For keep index row to flash
        Dim oFlash As clsFlash
        intIndex = 0
        intIndexRow = 0

        Try
            ' The message is parsed before the checks below, so oMsg.MsgType and GetValue refer to
            ' this message.
            oMsg.DataInMsg(strTextDataIn)

            If strTextDataIn <> "" Then
                If oMsg.MsgType <> "LE" Then
                    Exit Sub
                ElseIf bGetWs = False Then
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
            oSymbol.Symbol = oMsg.GetValue(BroadcastMsg.Message.SET_LE.SYMBOL)
            strSymbol = oSymbol.Symbol
            With oSymbol
                .Last = ChkVal(oMsg.GetValue(BroadcastMsg.Message.SET_LE.LAST))
                .AccVol = ChkVal(oMsg.GetValue(BroadcastMsg.Message.SET_LE.ACCVOL))
                .Chg = ChkVal(oMsg.GetValue(BroadcastMsg.Message.SET_LE.CHG))
                .Prev = ChkVal(oMsg.GetValue(BroadcastMsg.Message.SET_LE.PRIOR))
                .AccBuyVol = ChkVal(oMsg.GetValue(BroadcastMsg.Message.SET_LE.ACCBUYVOL))
                .AccSellVol = ChkVal(oMsg.GetValue(BroadcastMsg.Message.SET_LE.ACCSELLVOL))
                .AccVal = ChkVal(oMsg.GetValue(BroadcastMsg.Message.SET_LE.ACCVAL))
                .AvgVal5 = ChkVal(oMsg.GetValue(BroadcastMsg.Message.SET_LE.TVOLMA1M))
                ' These six fields are read by position from the end of the message. The last
                ' field is the sector; the fields 2 to 6 from the end are floor, ceiling, market,
                ' board lot and industry.
                .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                .BoardLot = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 5))
                .MarketID = oMsg.GetValue(oMsg.GetFieldCount - 4)
                .SectorName = oMsg.GetValue(oMsg.GetFieldCount - 1)
                .IndustryName = oMsg.GetValue(oMsg.GetFieldCount - 6)
                ' The percentages are derived here rather than read: CalPercentBuySell works from
                ' the buy or sell volume and AccVol, and CalPercentChg from Chg and Prev.
                .PerBuy = ChkVal(CalPercentBuySell(.AccBuyVol, .AccVol))
                .PerSell = ChkVal(CalPercentBuySell(.AccSellVol, .AccVol))
                .PerChg = ChkVal(CalPercentChg(.Chg, .Prev))

            End With

            If Not oList Is Nothing Then
                If oList.SymbolContain(oSymbol.Symbol) Then
                    intIndex = oList.GetSymbolIndex(oSymbol.Symbol)
                    ' A listed symbol stays only while its dominant side matches SortType, as
                    ' ChkPBuy_PSell decides. The list entry and the dictionary entry are both
                    ' replaced, so the two stay in step.
                    If ChkPBuy_PSell(ChkVal(oSymbol.PerBuy), ChkVal(oSymbol.PerSell)) Then
                        oList.ListSymbols(intIndex) = oSymbol
                        If oList.dictListSymbols.ContainsKey(oSymbol.Symbol) Then
                            oList.dictListSymbols.Item(oSymbol.Symbol) = oSymbol
                        End If
                        oList.ListSymbols.Sort(AddressOf SortListScanBuySell)
                        ' When ChkCondition rejects the updated symbol, it still stays in the list
                        ' and the grid is not redrawn here.
                        If oList.ChkCondition(oSymbol, Me) Then
                            oList.RefreshDataToGrid(Me)
                            intIndexRow = oList.GetRowSymbol(oSymbol.Symbol)
                            ' Flashes only when flashing is on, the last price differs from
                            ' oList.OldLast, and the row is a visible data row. Row 1 is the
                            ' header, so with DefaultRow = 10 the rows that can flash are 2 to 11.
                            If bFlash AndAlso oList.OldLast <> oSymbol.Last AndAlso intIndexRow > 1 AndAlso intIndexRow <= DefaultRow + 1 Then
                                ' Each price change gets a new System.Timers.Timer for its flash.
                                ' Its Elapsed handler runs on a thread-pool thread and calls
                                ' clsFlash.ActiveFlash every 1000 ms, using the shared gDC and
                                ' grid.
                                Dim t1 As New System.Timers.Timer
                                GetDC()
                                Dim mFlash As New clsFlash(intIndexRow, 2, gDC, oGridList, m_BgColor, m_FlashColor)
                                oFlash = mFlash
                                t1.Enabled = True
                                t1.Interval = 1000
                                AddHandler t1.Elapsed, New System.Timers.ElapsedEventHandler(AddressOf oFlash.ActiveFlash)
                            End If
                        End If
                    Else
                        ' The dominant side has flipped, so the symbol leaves both collections.
                        ' The grid is cleared and rebuilt from the remaining list, because the
                        ' rows below it move up.
                        oList.ListSymbols.RemoveAt(intIndex)
                        If oList.dictListSymbols.ContainsKey(oSymbol.Symbol) Then
                            oList.dictListSymbols.Remove(oSymbol.Symbol)
                        End If
                        oList.ListSymbols.Sort(AddressOf SortListScanBuySell)
                        ClearGridList()
                        oList.AddDataGrid(Me)
                        PictureBox1.Refresh()
                    End If
                Else
                    ' A symbol not yet listed is added only if ChkCondition accepts it.
                    If oList.ChkCondition(oSymbol, Me) Then

                        oList.ListSymbols.Add(oSymbol)
                        If oList.dictListSymbols.ContainsKey(oSymbol.Symbol) = False Then
                            oList.dictListSymbols.Add(oSymbol.Symbol, oSymbol)
                        End If
                        oList.ListSymbols.Sort(AddressOf SortListScanBuySell)
                        ' Keeps the top 15 after sorting: the entry at index 15, the 16th and
                        ' lowest ranked, is dropped from the dictionary and the list. Only one
                        ' entry is removed, which is enough when one symbol joins a list of 15 (16
                        ' entries become 15 again).
                        If oList.ListSymbols.Count > 15 Then
                            If oList.dictListSymbols.ContainsKey(oList.ListSymbols(15).Symbol) Then
                                oList.dictListSymbols.Remove(oList.ListSymbols(15).Symbol)
                            End If
                            oList.ListSymbols.Remove(oList.ListSymbols(15))
                        End If
                        oList.RefreshDataToGrid(Me)
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DataInProcess ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when the side that SortType ranks is strictly larger. With PercentBuy, 55
    ''' against 45 gives True, while with PercentSell it gives False. Equal values such as 50 and 50
    ''' give False in both modes, and a value that cannot be converted is reported and gives False.
    ''' </summary>
    Public Function ChkPBuy_PSell(ByVal _PBuy As String, ByVal _PSell As String) As Boolean

        Try
            If Me.SortType = enumSortType.PercentBuy Then
                If CDbl(_PBuy) > CDbl(_PSell) Then
                    Return True
                End If
            Else
                If CDbl(_PSell) > CDbl(_PBuy) Then
                    Return True
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function ChkPBuy_PSell ", ex.Message)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Starts the same kind of flash as DataInProcess for a symbol whose last price differs from
    ''' oList.OldLast. Its row test uses intRow &lt; DefaultRow + 1, so with DefaultRow = 10 rows 2
    ''' to 10 can flash.
    ''' </summary>
    Private Sub SetFlashActive(ByVal _strSymbol As String, ByVal _strNewLast As Double)
        Dim intRow As Integer = 0

        Try
            intRow = oList.GetRowSymbol(_strSymbol)
            If bFlash AndAlso oList.OldLast <> _strNewLast AndAlso intRow > 1 AndAlso intRow < DefaultRow + 1 Then
                Dim t1 As New System.Timers.Timer
                Dim oFlash As clsFlash
                GetDC()
                Dim mFlash As New clsFlash(intRow, 2, gDC, oGridList, m_BgColor, m_FlashColor)
                oFlash = mFlash
                t1.Enabled = True
                t1.Interval = 1000
                AddHandler t1.Elapsed, New System.Timers.ElapsedEventHandler(AddressOf oFlash.ActiveFlash)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFlashActive ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Comparison for List.Sort. It orders by PerBuy or PerSell, as SortType selects, from highest
    ''' to lowest, and equal nonzero values go by symbol from A to Z. The zero branches give the
    ''' same order as a plain descending compare, so 5 comes before 0 before -2. Two zeros count as
    ''' equal whatever their symbols, and List.Sort does not keep their earlier order.
    ''' </summary>
    Private Function SortListScanBuySell(ByVal x As clsSymbol, ByVal y As clsSymbol) As Integer

        Dim dblCompare As Double = 0.0
        Dim dblCompareTo As Double = 0.0

        Try
            Select Case Me.SortType
                Case enumSortType.PercentBuy
                    dblCompare = x.PerBuy
                    dblCompareTo = y.PerBuy
                Case enumSortType.PercentSell
                    dblCompare = x.PerSell
                    dblCompareTo = y.PerSell
            End Select

            If dblCompareTo = 0 Then
                If dblCompare = 0 Then
                    Return 0
                ElseIf dblCompare > 0 Then
                    Return -1
                Else
                    Return 1
                End If
            ElseIf dblCompare = 0 AndAlso dblCompareTo > 0 Then
                Return 1
            ElseIf dblCompare = 0 AndAlso dblCompareTo < 0 Then
                Return -1
            Else
                Dim result As Integer = dblCompareTo.CompareTo(dblCompare)
                If result = 0 Then
                    Return x.Symbol.CompareTo(y.Symbol)
                Else
                    Return result
                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SortListScanBuySell ", ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Gives the AccVol threshold in board lots for the request. The value is unchanged when
    ''' DisplayVolume already means board lots, and otherwise divided by DefaultBoardLot, so '10000'
    ''' shares becomes '100'. Empty or non-numeric input gives an empty string.
    ''' </summary>
    Public Function ConvertToVolume(ByVal strAccVol As String) As String
        Dim strName As String = ""

        Try
            If strAccVol <> "" AndAlso IsNumeric(strAccVol) Then
                If bDisplayVolume Then
                    strName = strAccVol
                Else
                    strName = CDbl(strAccVol) / DefaultBoardLot
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function ConvertToVolume ", ex.Message)
        End Try
        Return strName

    End Function
    ''' <summary>
    ''' Builds the second field of the request. For an industry or sector filter, it records the
    ''' chosen name in Industry or Sector, empties the other and returns the number mdlFunction
    ''' finds for the name. For any other symbol type both are emptied and the field is blank. It
    ''' runs while the request string is built, so the ItemChange raised afterwards reports these
    ''' values.
    ''' </summary>
    Private Function InitialParamSubSymbolType() As String
        Dim strName As String = ""
        Try
            If Me.SymbolType = enumSymbolType.TypeIndustry Then
                Industry = ComboBox_Industry.SelectedItem
                Sector = ""
                strName = mdlFunction.GetIndustryNoByIndustryName(ComboBox_Industry.SelectedItem)
            ElseIf Me.SymbolType = enumSymbolType.TypeSector Then
                Sector = ComboBox_Sector.SelectedItem
                Industry = ""
                strName = mdlFunction.GetSectorNoBySectorName(ComboBox_Sector.SelectedItem)
            Else
                Industry = ""
                Sector = ""
                strName = ""
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialParamSubSymbolType ", ex.Message)
        End Try
        Return strName
    End Function
    ''' <summary>
    ''' Builds the third field of the request. When the Buy radio is checked it returns 'B', sets
    ''' SortType to PercentBuy and puts '&gt;' in the condition label; otherwise it returns 'S' with
    ''' PercentSell and '&lt;'. SortType is set here before GetWebService's Finally recolours the
    ''' sort header.
    ''' </summary>
    Private Function InitialParamSortType() As String
        Dim strName As String = ""
        Try
            If rdbBuy.Checked Then
                lbRadioCondition.Text = ">"
                SortType = enumSortType.PercentBuy
                strName = "B"
            Else
                lbRadioCondition.Text = "<"
                SortType = enumSortType.PercentSell
                strName = "S"
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialParamSortType ", ex.Message)
        End Try
        Return strName

    End Function
    ''' <summary>
    ''' Picks a colour by comparing the input with the reference. With 10.00 as the reference, 10.50
    ''' gives UpColor, 9.80 gives DownColor and 10.00 gives NoChgColor. The ceiling and floor
    ''' colours are not chosen here.
    ''' </summary>
    Public Function GetCompareColor(ByVal dblCompareValue As Double, ByVal dblInputValue As Double) As Color

        Dim oColor As New Color

        Try
            If dblInputValue < dblCompareValue Then
                oColor = m_DownColor
            ElseIf dblInputValue > dblCompareValue Then
                oColor = m_UpColor
            Else
                oColor = m_NoChgColor
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function GetCompareColor ", ex.Message)
        End Try
        Return oColor

    End Function

    ''' <summary>
    ''' Validates the three threshold boxes in order and stops at the first bad one; GetWebService
    ''' sends nothing when this returns False. Empty text clears the stored value. Numeric text is
    ''' stored without separators and shown with them, so '12,345.6' stores '12346' and shows
    ''' '12,346'. Any other text raises a warning, focuses the box and returns False, and a bad
    ''' AvgVal5 is also reset to DefaultAvgVal5.
    ''' </summary>
    Private Function ChkValueControl() As Boolean
        Try
            If txtAccVol.Text = "" Then
                AccVol = ""
            ElseIf IsNumeric(txtAccVol.Text) Then
                AccVol = CDbl(txtAccVol.Text).ToString("###0")
                txtAccVol.Text = CDbl(AccVol).ToString("#,##0")
            ElseIf Not IsNumeric(txtAccVol.Text) Then
                AccVol = ""
                AlertMsg(lbAccVol.Text)
                txtAccVol.Focus()
                Return False
            End If

            If txtAccVal.Text = "" Then
                AccVal = ""
            ElseIf IsNumeric(txtAccVal.Text) Then
                AccVal = CDbl(txtAccVal.Text).ToString("###0")
                txtAccVal.Text = CDbl(AccVal).ToString("#,##0")
            ElseIf Not IsNumeric(txtAccVal.Text) Then
                AccVal = ""
                AlertMsg("AccVal (K฿)")
                txtAccVal.Focus()
                Return False
            End If

            If txtAvgVal5.Text = "" Then
                AvgVal5 = ""
            ElseIf IsNumeric(txtAvgVal5.Text) Then
                AvgVal5 = CDbl(txtAvgVal5.Text).ToString("###0.00")
                txtAvgVal5.Text = CDbl(txtAvgVal5.Text).ToString("#,##0.00")
            ElseIf Not IsNumeric(txtAvgVal5.Text) Then
                AvgVal5 = DefaultAvgVal5
                txtAvgVal5.Text = CDbl(AvgVal5).ToString("#,##0.00")
                AlertMsg("AvgVal5 (Mil)")
                txtAvgVal5.Focus()
                Return False
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function ChkDataControl ", ex.Message)
        End Try
        Return True

    End Function
    ''' <summary>
    ''' Maps a symbol type to its combo label so InitialComboSymbolType can select it. The argument
    ''' arrives as the enum's number in text form and is compared with each enum value as a number.
    ''' SETTHSI uses strSETTHSIUseName only when bIsSupportSETTHSIChangeName is set, while the two
    ''' FF groups always use their configurable names. An unmatched type gives 'All'.
    ''' </summary>
    Private Function GetSymbolGroupType(ByVal strSymbolGroupType As String) As String
        Dim strName As String = "All"
        Try
            Select Case strSymbolGroupType
                Case enumSymbolType.TypeAll
                    strName = "ALL"
                Case enumSymbolType.TypeIndustry
                    strName = "INDUSTRY"
                Case enumSymbolType.TypeSector
                    strName = "SECTOR"
                Case enumSymbolType.TypeSet
                    strName = "SET"
                Case enumSymbolType.TypeSet50
                    strName = "SET50"
                Case enumSymbolType.TypeSet100
                    strName = "SET100"
                Case enumSymbolType.TypeMai
                    strName = "MAI"
                Case enumSymbolType.TypeWarrant
                    strName = "WARRANT"
                Case enumSymbolType.TypeForeign
                    strName = "FOREIGN"
                Case enumSymbolType.TypeDR
                    strName = "DR"
                Case enumSymbolType.TypeDRx
                    strName = "DRx"
                Case enumSymbolType.TypeETF
                    strName = "ETF"
                Case enumSymbolType.Type_L_I_ETF 'L&I ETF
                    strName = "L&I ETF"
                Case enumSymbolType.TypeSETHD
                    strName = "SETHD"
                Case enumSymbolType.TypesSET
                    strName = "sSET"
                Case enumSymbolType.TypeSETCLMV
                    strName = "SETCLMV"
                Case enumSymbolType.TypeSETTHSI
                    If Me.bIsSupportSETTHSIChangeName = False Then
                        strName = "SETTHSI"
                    Else
                        strName = Me.strSETTHSIUseName
                    End If
                Case enumSymbolType.TypeSETWB
                    strName = "SETWB"
                Case enumSymbolType.TypeSET50FF
                    strName = Me.strSET50FFUseName
                Case enumSymbolType.TypeSET100FF
                    strName = Me.strSET100FFUseName
            End Select
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function GetSymbolGroupType ", ex.Message)
        End Try
        Return strName
    End Function

    ''' <summary>
    ''' Starting state for LoadControl: both sub-combos, their separators and the threshold boxes
    ''' are hidden. SetComboSubSymbolType and SetPermissionControl then show whatever the selection
    ''' and the permission allow.
    ''' </summary>
    Private Sub SetVisibleAllControl()
        ComboBox_Industry.Visible = False
        tsSeparatorIndustry.Visible = False
        ComboBox_Sector.Visible = False
        tsSeparatorSector.Visible = False
        lbAccVol.Visible = False
        txtAccVol.Visible = False
        lbAccVal.Visible = False
        txtAccVal.Visible = False
        lbAvgVal5.Visible = False
        txtAvgVal5.Visible = False
    End Sub
    ''' <summary>
    ''' Unlike SetSortHeaderBgColor, this sets both columns, highlighting one and making the other
    ''' plain. It writes the cells directly rather than through RefreshBgColor.
    ''' </summary>
    Private Sub SetColSortTypeBgColor()
        Try
            If Me.SortType = enumSortType.PercentBuy Then
                oGridList.BackColorMatrix(1, 5) = m_SortHeaderBgColor
                oGridList.BackColorMatrix(1, 6) = m_HeaderBgColor
            Else
                oGridList.BackColorMatrix(1, 6) = m_SortHeaderBgColor
                oGridList.BackColorMatrix(1, 5) = m_HeaderBgColor
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetSortTypeColor ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the stored thresholds into the boxes at load time; when bFirstLoad is set, AvgVal5 is
    ''' first reset to DefaultAvgVal5. It runs after RestorePermission, so the boxes show any values
    ''' that were reset.
    ''' </summary>
    Private Sub InitialParameter()
        Try
            If bFirstLoad Then
                AvgVal5 = DefaultAvgVal5
            End If
            txtAvgVal5.Text = AvgVal5
            txtAccVol.Text = AccVol
            txtAccVal.Text = AccVal
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialParameter ", ex.Message)
        End Try
    End Sub
    Private Sub AlertMsg(ByVal strTextBox As String)
        Try
            MsgBox(strTextBox & " is not valid (Integer or double only). Please fill " & strTextBox & " again.", MsgBoxStyle.Exclamation, "Warning")
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub AlertMsg ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The grid, the web-service proxy, the message parser and the symbol list are all created
    ''' here, so the Url, proxy and time-out setters work straight after construction. The grid
    ''' itself is drawn later by LoadControl.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        oGridList = New clsGridList.clsGridList
        ws = New TorneRel.Libraries.WebService.wsRef.Service
        oMsg = New BroadcastMsg.Message
        oList = New clsListSymbols
    End Sub
    ''' <summary>
    ''' Changes one cell and redraws just that cell on gDC instead of repainting the whole box. An
    ''' unchanged value is skipped, so repeating the same text costs nothing. RefreshBgColor and
    ''' RefreshFontColor below work the same way for colours.
    ''' </summary>
    Public Sub RefreshTextMatrix(ByVal Row As Integer, ByVal Col As Integer, _
            ByVal Value As String)
        Try
            If oGridList.TextMatrix(Row, Col) <> Value Then
                GetDC()
                oGridList.TextMatrix(Row, Col) = Value
                oGridList.DrawCell(Row, Col, gDC)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub RefreshTextMatrix ", ex.Message)
        End Try
    End Sub
    Private Sub RefreshBgColor(ByVal Row As Integer, ByVal Col As Integer, _
            ByVal Color As System.Drawing.Color)
        Try
            If oGridList.BackColorMatrix(Row, Col) <> Color Then
                GetDC()
                oGridList.BackColorMatrix(Row, Col) = Color
                oGridList.DrawCell(Row, Col, gDC)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub RefreshBgColor ", ex.Message)
        End Try
    End Sub
    Public Sub RefreshFontColor(ByVal Row As Integer, ByVal Col As Integer, _
            ByVal Color As System.Drawing.Color)
        Try
            If oGridList.ForeColorMatrix(Row, Col) <> Color Then
                GetDC()
                oGridList.ForeColorMatrix(Row, Col) = Color
                oGridList.DrawCell(Row, Col, gDC)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub RefreshFontColor ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the group combo from ParamSymbolType; when that parameter is empty the combo is left
    ''' unchanged. The current SymbolType is selected by its label when its value is above zero;
    ''' otherwise the first item is selected.
    ''' </summary>
    Public Sub InitialComboSymbolType()
        Dim arrParam() As String = Nothing
        Try
            If Me.ParamSymbolType <> "" Then
                arrParam = Split(ParamSymbolType, ";")
                Me.ComboBox_SymbolType.Items.Clear()
                ComboBox_SymbolType.Items.AddRange(arrParam)
                If ComboBox_SymbolType.Items.Count > 0 Then
                    If IsNumeric(Me.SymbolType) AndAlso Me.SymbolType > 0 Then
                        ComboBox_SymbolType.SelectedItem = GetSymbolGroupType(Me.SymbolType)
                    Else
                        ComboBox_SymbolType.SelectedIndex = 0
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialSymbolType ", ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Parses ListOfIndustry into dictIndustry only while that dictionary is empty. Each '|' entry
    ''' is 'Name;No', and blank entries and repeated names are skipped, so 'A;1|B;2|' gives two
    ''' entries. An entry without ';' has no number part and throws, which ends the parse and is
    ''' reported. The combo is then refilled from the dictionary, and Industry is selected, or
    ''' replaced by the first name when it is empty or unknown.
    ''' </summary>
    Private Sub InitialComboIndustry()
        Dim arrIndustry() As String
        Dim arrIndustryTemp() As String = Nothing
        Dim Byte1 As Byte
        Dim oIndustry As clsSymbolType
        Dim oIndustryTemp As clsSymbolType
        Try

            If strListOfIndustry <> "" AndAlso dictIndustry.Count = 0 Then
                arrIndustry = Split(strListOfIndustry, "|")
                For Byte1 = 0 To arrIndustry.Length - 1
                    If arrIndustry(Byte1) <> "" Then
                        arrIndustryTemp = Split(arrIndustry(Byte1), ";")
                        If arrIndustryTemp(0) <> "" AndAlso dictIndustry.ContainsKey(arrIndustryTemp(0)) = False Then
                            oIndustry = New clsSymbolType
                            oIndustry.Name = arrIndustryTemp(0)
                            oIndustry.No = arrIndustryTemp(1)
                            dictIndustry.Add(oIndustry.Name, oIndustry)
                        End If
                    End If
                Next
            End If

            If dictIndustry.Count > 0 Then
                ComboBox_Industry.Items.Clear()
                For Each oIndustryTemp In dictIndustry.Values
                    ComboBox_Industry.Items.Add(oIndustryTemp.Name)
                Next
            End If

            If (strIndustry = "" OrElse dictIndustry.ContainsKey(strIndustry) = False) AndAlso ComboBox_Industry.Items.Count <> 0 Then
                ComboBox_Industry.SelectedIndex = 0
                Industry = ComboBox_Industry.SelectedItem
            Else
                ComboBox_Industry.SelectedItem = strIndustry
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialIndustry ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same parsing and selection as InitialComboIndustry, using ListOfSector, dictSector and
    ''' Sector instead.
    ''' </summary>
    Private Sub InitialComboSector()
        Dim arrSector() As String
        Dim arrSectorTemp() As String = Nothing
        Dim Byte1 As Byte
        Dim oSector As clsSymbolType
        Dim oSectorTemp As clsSymbolType
        Try

            If strListOfSector <> "" AndAlso dictSector.Count = 0 Then
                ComboBox_Sector.Items.Clear()
                arrSectorTemp = Nothing
                arrSector = Split(strListOfSector, "|")
                For Byte1 = 0 To arrSector.Length - 1
                    If arrSector(Byte1) <> "" Then
                        arrSectorTemp = Split(arrSector(Byte1), ";")
                        If arrSectorTemp(0) <> "" AndAlso dictSector.ContainsKey(arrSectorTemp(0)) = False Then
                            oSector = New clsSymbolType
                            oSector.Name = arrSectorTemp(0)
                            oSector.No = arrSectorTemp(1)
                            dictSector.Add(oSector.Name, oSector)
                        End If
                    End If
                Next
            End If

            If dictSector.Count > 0 Then
                ComboBox_Sector.Items.Clear()
                For Each oSectorTemp In dictSector.Values
                    ComboBox_Sector.Items.Add(oSectorTemp.Name)
                Next
            End If

            If (Sector = "" OrElse dictSector.ContainsKey(Sector) = False) AndAlso ComboBox_Sector.Items.Count <> 0 Then
                ComboBox_Sector.SelectedIndex = 0
                Sector = ComboBox_Sector.SelectedItem
            Else
                ComboBox_Sector.SelectedItem = Sector
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialSector ", ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Turns the selected combo label back into SymbolType. The label is upper-cased first, so
    ''' 'sSET' and 'DRx' match 'SSET' and 'DRX'. Choosing INDUSTRY or SECTOR also moves focus to the
    ''' matching sub-combo. An unlisted label leaves SymbolType as it was, and with nothing selected
    ''' the call throws and the error is reported.
    ''' </summary>
    Private Sub InitialParamSymbolType()

        Try
            Select Case ComboBox_SymbolType.SelectedItem.ToString.ToUpper
                Case "ALL"
                    Me.SymbolType = enumSymbolType.TypeAll
                Case "SET"
                    Me.SymbolType = enumSymbolType.TypeSet
                Case "SET50"
                    Me.SymbolType = enumSymbolType.TypeSet50
                Case "SETHD"
                    Me.SymbolType = enumSymbolType.TypeSetHD
                Case "DR"
                    Me.SymbolType = enumSymbolType.TypeDR
                Case "DRX"
                    Me.SymbolType = enumSymbolType.TypeDRx
                Case "ETF"
                    Me.SymbolType = enumSymbolType.TypeETF
                Case "L&I ETF" ' L&I ETF
                    Me.SymbolType = enumSymbolType.Type_L_I_ETF
                Case "SSET"
                    Me.SymbolType = enumSymbolType.TypesSET
                Case "SET100"
                    Me.SymbolType = enumSymbolType.TypeSet100
                Case "MAI"
                    Me.SymbolType = enumSymbolType.TypeMai
                Case "WARRANT"
                    Me.SymbolType = enumSymbolType.TypeWarrant
                Case "FOREIGN"
                    Me.SymbolType = enumSymbolType.TypeForeign
                Case "INDUSTRY"
                    Me.SymbolType = enumSymbolType.TypeIndustry
                    ComboBox_Industry.Focus()
                Case "SECTOR"
                    Me.SymbolType = enumSymbolType.TypeSector
                    ComboBox_Sector.Focus()
                Case "SETCLMV"
                    Me.SymbolType = enumSymbolType.TypeSETCLMV
                ' Both the fixed 'SETTHSI' label and the configurable name map to TypeSETTHSI.
                Case "SETTHSI", strSETTHSIUseName
                    Me.SymbolType = enumSymbolType.TypeSETTHSI
                Case strSET50FFUseName
                    Me.SymbolType = enumSymbolType.TypeSET50FF
                Case strSET100FFUseName
                    Me.SymbolType = enumSymbolType.TypeSET100FF
                Case "SETWB"
                    Me.SymbolType = enumSymbolType.TypeSETWB
            End Select
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialSymbolType ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Shows the industry or sector combo, with its separator, only when that group is selected.
    ''' The label is compared as it stands, without upper-casing.
    ''' </summary>
    Private Sub SetComboSubSymbolType()
        Try

            Select Case ComboBox_SymbolType.SelectedItem
                Case "INDUSTRY"
                    ComboBox_Industry.Visible = True
                    tsSeparatorIndustry.Visible = True
                    ComboBox_Sector.Visible = False
                    tsSeparatorSector.Visible = False
                Case "SECTOR"
                    ComboBox_Sector.Visible = True
                    tsSeparatorSector.Visible = True
                    ComboBox_Industry.Visible = False
                    tsSeparatorIndustry.Visible = False
                Case Else
                    ComboBox_Sector.Visible = False
                    tsSeparatorSector.Visible = False
                    ComboBox_Industry.Visible = False
                    tsSeparatorIndustry.Visible = False
            End Select
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetComboSubSymbolType ", ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Creates a Graphics on the picture box on first use and after a resize or a new handle, and
    ''' hands it to the grid. Single-cell redraws use it outside Paint.
    ''' </summary>
    Private Sub GetDC()

        Try
            ' An existing Graphics is reused; the Resize and HandleCreated handlers are what
            ' replace it.
            If gDC Is Nothing Then gDC = Graphics.FromHwnd(PictureBox1.Handle)
            oGridList.gDC = gDC
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetDC ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Replaces the Graphics only if one was already made, since that one belongs to the previous
    ''' handle. Creating the first one is left to GetDC.
    ''' </summary>
    Private Sub PictureBox1_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.HandleCreated
        If gDC IsNot Nothing Then gDC = Graphics.FromHwnd(PictureBox1.Handle)
    End Sub
    ''' <summary>
    ''' Disables both filter panels while a request is in flight, so the filter cannot change before
    ''' the reply arrives. ws_ReturnValueCompleted enables them again.
    ''' </summary>
    Private Sub SetEnableControl(ByVal bEnable As Boolean)
        Try
            Panel1.Enabled = bEnable
            Panel2.Enabled = bEnable
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetEnableControl ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the boxes into the stored thresholds without separators, but only for Useable users;
    ''' otherwise the values reset by RestorePermission stay. A box holding '1,500.4' gives '1500'.
    ''' Empty or non-numeric text gives an empty string, AvgVal5 included.
    ''' </summary>
    Private Sub InitialCondition()
        Try
            If DisplayAdvanceMode = enumPermission.Useable Then
                If txtAccVol.Text <> "" AndAlso IsNumeric(txtAccVol.Text) Then
                    AccVol = Format(CDbl(txtAccVol.Text), "###0")
                Else
                    AccVol = ""
                End If
                If txtAccVal.Text <> "" AndAlso IsNumeric(txtAccVal.Text) Then
                    AccVal = Format(CDbl(txtAccVal.Text), "###0")
                Else
                    AccVal = ""
                End If
                If txtAvgVal5.Text <> "" AndAlso IsNumeric(txtAvgVal5.Text) Then
                    AvgVal5 = Format(CDbl(txtAvgVal5.Text), "###0.00")
                Else
                    AvgVal5 = ""
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialCondition ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the stored thresholds back with separators: '1500' shows as '1,500' and an AvgVal5 of
    ''' '30' as '30.00'. An empty value leaves its box unchanged.
    ''' </summary>
    Private Sub SetValueToTextBox()
        Try
            If AccVol <> "" AndAlso IsNumeric(AccVol) Then txtAccVol.Text = CDbl(AccVol).ToString("#,##0")
            If AccVal <> "" AndAlso IsNumeric(AccVal) Then txtAccVal.Text = CDbl(AccVal).ToString("#,##0")
            If AvgVal5 <> "" AndAlso IsNumeric(AvgVal5) Then txtAvgVal5.Text = CDbl(AvgVal5).ToString("#,##0.00")
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetDefaultAvgVal5 ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Recomputes every column as its share of the current width, raised to the measured minimum
    ''' and rounded. At 400 pixels the %Chg column gets 10 percent, 40 pixels, or 52 if its sample
    ''' text measured 52. Does nothing before loading.
    ''' </summary>
    Private Sub ResizePicturebox()
        Dim dblSumWidth As Double
        Dim byteCol As Byte

        Try
            If bLoaded Then
                dblSumWidth = 0
                For byteCol = 1 To arrColName.Length - 1
                    dblSumWidth = (arrColWidth(byteCol) * PictureBox1.Width / 100)
                    If dblSumWidth < arrMinColWidth(byteCol) Then
                        dblSumWidth = arrMinColWidth(byteCol)
                    End If
                    oGridList.ColumnWidth(byteCol) = Math.Round(dblSumWidth)
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ResizePicturbox ", ex.Message)
        End Try
    End Sub
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DataIn("LE,AMATA;4.56;22400;4.56;4.52;500;10:03:02;12766;4.520;4.480;.08;1.78571;1.547;602;41.86;67370.2;.0051;30017;B;12320;10080;7649;613;0;PROPCON;100;A;5.8;3.14;PROP")
    End Sub
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DataIn("LE,PTT;76.25;4527;76.25;75.50;3;10:03:02;34331;75.750;76.250;0;0;4.161;2926;6.32;71612.2;0;536933.2;B;1625;1140;12347;8637;0;RESOURC;100;A;99;53.5;ENERG")
    End Sub
    ''' <summary>
    ''' Pushes SortType into the radio buttons at load time; InitialParamSortType reads them back on
    ''' each request.
    ''' </summary>
    Private Sub SetRadioSortType()
        Try
            If SortType = enumSortType.PercentBuy Then
                rdbBuy.Checked = True
            Else
                rdbSell.Checked = True
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetSortTypeToRadio ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' One-time setup, while the Load handler does nothing. It hides the optional controls, fills
    ''' the combos, draws the grid, applies every stored colour and font, resets and shows the
    ''' thresholds as the permission allows, and sends the first request. bLoaded is set last, so
    ''' the setters and ClearGridList stay passive during this sequence and a second call does
    ''' nothing.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If bLoaded = False Then
                SetVisibleAllControl()
                InitialComboSymbolType()
                InitialComboIndustry()
                InitialComboSector()
                SetComboSubSymbolType()
                SetRadioSortType()
                SetDisplayVolumeToControl()
                DrawTable()
                SetGridColor()
                SetBgColor()
                SetFontName()
                SetFontSize()
                SetBgComboBoxColor()
                SetFontComboBoxColor()
                SetBgToolStripColor()
                SetFontToolStripColor()
                SetBgTextBoxColor()
                SetFontTextBoxColor()
                RestorePermission()
                InitialParameter()
                SetPermissionControl()

                ' Sent before bLoaded is set, so this first request does not clear the grid; its
                ' reply fills the grid.
                GetWebService()

                bLoaded = True
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub LoadControl ", ex.Message)
        End Try
    End Sub
    Private Sub wcScanBuySellTrend_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub wcScanBuySellTrend_Load ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Splits on ';' into a list and keeps empty parts, so 'A;B' gives two items and an empty
    ''' string gives one empty item.
    ''' </summary>
    Public Function SetStringTest(ByVal strTest As String) As List(Of String)

        Dim arrList() As String
        Dim ilist As Integer
        Dim oList As New List(Of String)
        arrList = (strTest).Split(";")
        For ilist = 0 To UBound(arrList)
            oList.Add(arrList(ilist))
        Next
        Return oList

    End Function


    ''' <summary>
    ''' Loads fixed symbol lists, thresholds and industry and sector lists in the formats the rest
    ''' of the class reads: ';' lists for symbols and 'Name;No|' lists for groups. It sets
    ''' DisplayAdvanceMode to Useable and builds a label list in ParamSymbolType's ';' format. The
    ''' FF, DR and DRx labels are added to that list only when their flags are set.
    ''' </summary>
    Private Sub ForTestLoad()
        Try

            Dim strStockSet50 As String
            Dim strStockSet100 As String
            Dim strStockWarrant As String

            strStockSet50 = "ADVANC;AOT;BANPU;BAY;BBL;BEC;BECL;BGH;BH;BIGC;CCET;CPALL;CPF;CPN;DELTA;DTAC;EGCO;ESSO;GLOW;HANA;IRPC;ITD;KBANK;KSL;KTB;LH;MAKRO;MBK;MCOT;MINT;PS;PSL;PTT;PTTAR;PTTCH;PTTEP;RATCH;SCB;SCC;SCCC;SCIB;TCAP;THAI;TMB;TOP;TPC;TSTH;TTA;TTW;TUF"
            strStockSet100 = "ACL;ADVANC;AMATA;AOT;AP;ASP;BANPU;BAY;BBL;BCP;BEC;BECL;BGH;BH;BIGC;BLAND;CCET;CENTEL;CK;CPALL;CPF;CPN;DCC;DELTA;DTAC;EGCO;ESSO;GFPT;GJS;GLOW;GSTEEL;HANA;HEMRAJ;HMPRO;IEC;IRPC;ITD;JAS;KBANK;KEST;KH;KK;KSL;KTB;LANNA;LH;LOXLEY;LPN;MAJOR;MAKRO;MBK;MCOT;MILL;MINT;PF;PHATRA;PS;PSL;PTL;PTT;PTTAR;PTTCH;PTTEP;QH;RATCH;RCL;ROBINS;ROJNA;SABINA;SAMART;SAT;SC;SCB;SCC;SCCC;SCIB;SGP;SIRI;SPALI;SSI;STANLY;STEC;TCAP;THAI;THCOM;TICON;TISCO;TMB;TOP;TPC;TPIPL;TRUE;TSTH;TTA;TTW;TUF;TVO;TWZ;TYONG;UVAN"
            strStockWarrant = "ADAM-W1;AIT-W1;AMC-W1;ASCON-W1;BCP-W1;BLAND-W1;BLAND-W2;BLISS-W1;CCET-W2;CEN-W1;CIG-W1;CSP-W1;CWT-W1;D1-W1;DELTA-W2;DEMCO-W1;EASON-W1;EMC-W2;ESTAR-W1;ESTAR-W2;FOCUS-W1;GBX-W1;GEN-W1;GJS-W1;GL-W1;HEMRAJ-W;IEC-W1;IRCP-W1;KK-W4;KMC-W1;L&E-W1;LIVE-W1;MATCH-W2;MFEC-W1;MILL-W1;MME-W1;NEP-W1;NNCL-W1;PF-W2;PICNI-W1;PTT13CA;RS-W1;SALEE-W1;SAM-W1;SECC-W1;SGF-W2;SINGHA-W;SMM-W1;SPORT-W2;SPORT-W3;SPPT-W1;SSE-W1;SST-W1;STAR-W;STEC-W2;STPI-W1;SVI-W2;TCC-W1;TFD-W1;THANI-W4;TICON-W2;TICON-W3;TICON-W4;TIES-W1;TKS-W1;TLUXE-W1;TRT-W1;TSTH-W1;TSTH-W2;TUCC-W1;TVO-W2;UMS-W1;UNIQ-W1;UV-W1"

            oList.arrListSet50Symbol = SetStringTest(strStockSet50)
            oList.arrListSet100Symbol = SetStringTest(strStockSet100)
            oList.arrListWarrantSymbol = SetStringTest(strStockWarrant)

            DisplayAdvanceMode = enumPermission.Useable
            DefaultAvgVal5 = "10"

            Dim strTempSymbolType As String = ""
            Dim strTempListSet50 As String = ""
            Dim strTempListSet100 As String = ""

            If bIsSupportSET50FF Then
                strTempListSet50 = ";" & strSET50FFUseName
            End If

            If bIsSupportSET100FF Then
                strTempListSet100 = ";" & strSET100FFUseName
            End If

            strTempSymbolType = "ALL;SET;MAI;SET50" & strTempListSet50 & ";SET100" & strTempListSet100 & ";sSET:SETCLMV;SETHD;" & Me.strSETTHSIUseName & ";SETWB;WARRANT;FOREIGN;INDUSTRY;SECTOR"
            If mdlMain.bIsSupportDRGroup Then
                strTempSymbolType = strTempSymbolType & ";DR"
            End If
            If mdlMain.bIsSupportDRxGroup Then
                strTempSymbolType = strTempSymbolType & ";DRx"
            End If

            strTempSymbolType = strTempSymbolType & ";ETF;L&I ETF"
            Me.SymbolType = enumSymbolType.TypeAll
            Me.Industry = ""
            Me.Sector = ""
            Me.SortType = enumSortType.PercentBuy
            Me.AccVol = "10000"
            Me.AccVal = "20000"
            Me.AvgVal5 = "30"

            strListOfIndustry = "AGRO;1|CONSUMP;2|FINCIAL;3|INDUS;4|PROPCON;5|RESOURC;6|SERVICE;7|TECH;8"

            strListOfSector = "AGRI;1|BANK;2|CONMAT;3|PETRO;4|COMM;5|ICT;6|" & _
                 "ETRON;8|ENERG;9|MEDIA;10|FIN;11|FOOD;12|HELTH;13|TOURISM;14|HOME;15|" & _
                 "INSUR;16|MINE;20|PKG;21|PERSON;22|" & _
                 "PROF;24|PROP;25|PAPER;26|FASHION;27|" & _
                 "TRANS;28|AUTO;29|IMM;32|PFUND;33"

            bDisplayVolume = False

        Catch ex As Exception
            MsgBox("Sub ForTestLoad ", CType(ex.Message, MsgBoxStyle))
        End Try
    End Sub

    ''' <summary>
    ''' Sends one scan request, provided the gate is open and the boxes are valid. The gate closes
    ''' first, the panels are disabled and the grid is cleared. The request fields are '|'-joined in
    ''' this order: SymbolType as its number, the industry or sector number, 'B' or 'S', AccVol in
    ''' board lots, AccVal, and AvgVal5 through mdlFunction.ConvertToMillion. With industry number
    ''' 3, the buy side, and 10000 shares at a board lot of 100, the second to fourth fields read
    ''' '3|B|100'.
    ''' </summary>
    Private Sub GetWebService()

        Try
            If bGetWs = True AndAlso ChkValueControl() Then
                bGetWs = False
                SetEnableControl(False)
                ClearGridList()
                InitialCondition()
                InitialParamSymbolType()
                SetValueToTextBox()
                ' The fields are built left to right, so InitialParamSubSymbolType and
                ' InitialParamSortType update Industry, Sector and SortType while the string is
                ' assembled.
                ws.ReturnValueAsync(m_KeyAuth, "084", Me.SymbolType _
                                             & "|" & InitialParamSubSymbolType() _
                                             & "|" & InitialParamSortType() _
                                             & "|" & ConvertToVolume(AccVol) _
                                             & "|" & AccVal _
                                             & "|" & mdlFunction.ConvertToMillion(AvgVal5))
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetWebServive", ex.Message)
        Finally
            ' Finally runs even when nothing was sent, so the sort header, StartGetWs and
            ' ItemChange follow the current settings after every call.
            SetColSortTypeBgColor()
            RaiseEvent StartGetWs("", "")
            RaiseEvent ItemChange(Me.SymbolType, Industry, Sector, Me.SortType, AccVol, AccVal, AvgVal5)
        End Try
    End Sub

    ''' <summary>
    ''' Handles each reply to ReturnValueAsync. A reply whose text contains EXCEPTION or ERROR, in
    ''' any case, is retried while bytCountGetWs &lt;= bytNumGetWs, and past that limit it is parsed
    ''' like data. Otherwise the list and dictionary are rebuilt from '#'-separated records, and the
    ''' grid is redrawn. Reading e.Result throws when the call failed; the error is reported and the
    ''' gate reopens in Finally.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Dim strText As String = ""
        Dim bRetry As Boolean = False
        Try

            strText = e.Result
            If bytCountGetWs <= bytNumGetWs Then
                If InStr(strText.ToUpper, "EXCEPTION") > 0 OrElse InStr(strText.ToUpper, "ERROR") > 0 Then
                    bytCountGetWs += 1
                    bGetWs = True
                    ' GetWebService clears bGetWs only if it actually sends, and bRetry records
                    ' that, so Finally does not reopen the gate while the retry is pending. Exit
                    ' Sub still runs Finally, so LoadComplete is raised for this reply too.
                    GetWebService()
                    bRetry = (bGetWs = False)
                    Exit Sub
                End If
            End If
            ' The collections are cleared even for an empty reply, which leaves the grid empty
            ' because GetWebService already cleared it.
            oList.ListSymbols.Clear()
            oList.dictListSymbols.Clear()
            If strText <> "" Then
                Dim arrText1() As String = Split(strText, "#")

                If arrText1(0) <> "" Then
                    Dim arrText2() As String = Nothing
                    Dim arrText3() As String = Nothing
                    Dim intBuf As Integer
                    Dim oSymbol As clsSymbol = Nothing
                    For intBuf = 0 To UBound(arrText1)
                        arrText2 = Split(arrText1(intBuf), "|")
                        If arrText2(0) <> "" Then
                            ' Only the part of each record before its first '|' is used. That part
                            ' needs at least 11 ';' fields: symbol, last, change, previous, %buy,
                            ' %sell, volume, value, ceiling, floor and board lot. A shorter record
                            ' throws and ends the parse.
                            arrText3 = Split(arrText2(0), ";")
                            If arrText3(0) <> "" Then
                                oSymbol = New clsSymbol()
                                With oSymbol
                                    ' The symbol arrives encoded and is decoded with
                                    ' oEncryptDecrypt.
                                    .Symbol = oEncryptDecrypt.Decode(arrText3(0))
                                    .Last = ChkVal(arrText3(1))
                                    .Chg = ChkVal(arrText3(2))
                                    .Prev = ChkVal(arrText3(3))
                                    .PerBuy = ChkVal(arrText3(4))
                                    .PerSell = ChkVal(arrText3(5))
                                    .AccVol = ChkVal(arrText3(6))
                                    .AccVal = ChkVal(arrText3(7))
                                    .Ceiling = ChkVal(arrText3(8))
                                    .Floor = ChkVal(arrText3(9))
                                    .BoardLot = ChkVal(arrText3(10))
                                    .PerChg = ChkVal(CalPercentChg(.Chg, .Prev))
                                End With
                                oList.ListSymbols.Add(oSymbol)
                                ' A repeated symbol is added to the list twice but keeps its first
                                ' dictionary entry.
                                If oList.dictListSymbols.ContainsKey(oSymbol.Symbol) = False Then
                                    oList.dictListSymbols.Add(oSymbol.Symbol, oSymbol)
                                End If
                            End If
                        End If
                    Next
                End If
                oList.AddDataGrid(Me)
            End If
            PictureBox1.Refresh()
            ' Reset only after a reply has been parsed, so later errors start a fresh run of
            ' retries.
            bytCountGetWs = 0
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted ", ex.Message)
        Finally
            RaiseEvent LoadComplete("", "")
            ' Reopens live updates and user actions, whether the reply was parsed, failed or
            ' raised an exception, unless a retry request is still in flight.
            If Not bRetry Then
                SetEnableControl(True)
                bGetWs = True
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Pressing Enter in any filter combo or box sends a request at once, under the same gate and
    ''' validation as the Go button.
    ''' </summary>
    Private Sub ComboBox_SymbolType_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox_SymbolType.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            GetWebService()
        End If
    End Sub

    ''' <summary>
    ''' Changing the group only shows or hides the sub-combo; the new group is read on the next
    ''' request.
    ''' </summary>
    Private Sub ComboBox_SymbolType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_SymbolType.SelectedIndexChanged
        Try
            If bLoaded Then
                SetComboSubSymbolType()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ComboBox_SymbolType_SelectedIndexChanged ", ex.Message)
        End Try

    End Sub
    Private Sub ComboBox_Industry_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox_Industry.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            GetWebService()
        End If
    End Sub
    Private Sub ComboBox_Sector_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox_Sector.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            GetWebService()
        End If
    End Sub
    ''' <summary>
    ''' Active is raised even before loading, but the request is sent only once the control is
    ''' loaded.
    ''' </summary>
    Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click
        Try
            RaiseEvent Active()
            If bLoaded Then
                GetWebService()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub btnGo_Click ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Selects all the text, so typing replaces the whole value.
    ''' </summary>
    Private Sub txtAccVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAccVal.Click
        Me.txtAccVal.SelectionStart = 0
        Me.txtAccVal.SelectionLength = Len(Me.txtAccVal.Text)
        Me.txtAccVal.Focus()
    End Sub
    Private Sub txtAccVal_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAccVal.KeyDown
        Try
            If e.KeyCode = System.Windows.Forms.Keys.Enter Then
                GetWebService()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub txtAccVal_KeyDown ", ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Reformats numeric text with separators as it changes, rounding to whole numbers: '1234'
    ''' becomes '1,234' and a pasted '1234.6' becomes '1,235'. The handler runs again when Text is
    ''' set, and formatting already formatted text gives the same text. The caret is then moved to
    ''' the end.
    ''' </summary>
    Private Sub txtAccVal_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAccVal.TextChanged
        Dim strText As String = ""
        Try
            strText = txtAccVal.Text
            If IsNumeric(strText) Then
                txtAccVal.Text = CDbl(strText).ToString("#,##0")
                txtAccVal.SelectionStart = txtAccVal.Text.Length
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub txtAccVol_TextChanged ", ex.Message)
        End Try
    End Sub
    Private Sub txtAccVol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAccVol.Click
        Me.txtAccVol.SelectionStart = 0
        Me.txtAccVol.SelectionLength = Len(Me.txtAccVol.Text)
        Me.txtAccVol.Focus()
    End Sub
    Private Sub txtAccVol_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAccVol.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            GetWebService()
        End If
    End Sub

    ''' <summary>
    ''' Same reformatting as txtAccVal_TextChanged.
    ''' </summary>
    Private Sub txtAccVol_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAccVol.TextChanged
        Dim strText As String = ""
        Try
            strText = txtAccVol.Text
            If IsNumeric(strText) Then
                txtAccVol.Text = CDbl(strText).ToString("#,##0")
                txtAccVol.SelectionStart = txtAccVol.Text.Length
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub txtAccVol_TextChanged ", ex.Message)
        End Try
    End Sub
    Private Sub txtAvgVal5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAvgVal5.Click
        Me.txtAvgVal5.SelectionStart = 0
        Me.txtAvgVal5.SelectionLength = Len(Me.txtAvgVal5.Text)
        Me.txtAvgVal5.Focus()
    End Sub
    Private Sub txtAvgVal5_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAvgVal5.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            GetWebService()
        End If
    End Sub
    Private Sub PictureBox1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseClick
        RaiseEvent Active()
    End Sub
    ''' <summary>
    ''' A right double-click on a data row with a symbol raises OpenWith whether or not a request is
    ''' in flight. A left double-click raises DoubleClickColumn with the symbol, row and column, but
    ''' only while the gate is open.
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        Dim strSymbol As String
        Dim intRow As Integer
        Dim intCol As Integer
        Try
            ' OnMouseDown does the hit test and sets RowSel and ColSel; nothing happens when it
            ' returns False.
            If oGridList.OnMouseDown(e.X, e.Y) Then
                strSymbol = ""
                intRow = 0
                intCol = 0

                intCol = oGridList.ColSel

                intRow = oGridList.RowSel
                If oGridList Is Nothing = False AndAlso intRow > 1 AndAlso oGridList.TextMatrix(intRow, 1) <> "" Then
                    If e.Button = System.Windows.Forms.MouseButtons.Right Then
                        RaiseEvent OpenWith(oGridList.TextMatrix(intRow, 1))
                    End If
                End If

                If intRow > 1 AndAlso intRow <= oGridList.Rows Then

                    If bGetWs = True Then
                        strSymbol = oGridList.TextMatrix(intRow, 1)
                        If strSymbol <> "" Then
                            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                                RaiseEvent DoubleClickColumn(strSymbol, intRow, intCol)
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDoubleClick", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Acts only while the gate is open. A right click raises OpenWith with the row's symbol, or
    ''' with an empty string outside the data rows. A left click on a filled Symbol cell raises Drag
    ''' with the symbol and its text colour.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Dim intRow As Integer
        Dim intCol As Integer
        Try

            If oGridList.OnMouseDown(e.X, e.Y) Then

                If bGetWs = True Then

                    intRow = 0
                    intCol = 0

                    intCol = oGridList.ColSel
                    intRow = oGridList.RowSel

                    If e.Button = System.Windows.Forms.MouseButtons.Right Then
                        If oGridList Is Nothing = False AndAlso intRow > 1 AndAlso intRow <= oGridList.Rows Then
                            RaiseEvent OpenWith(oGridList.TextMatrix(intRow, 1))
                        Else
                            RaiseEvent OpenWith("")
                        End If
                    End If


                    If oGridList Is Nothing = False AndAlso intCol = 1 AndAlso intRow > 1 AndAlso intRow <= oGridList.Rows AndAlso oGridList.TextMatrix(intRow, 1) <> "" Then
                        If e.Button = System.Windows.Forms.MouseButtons.Left Then
                            RaiseEvent Drag(oGridList.TextMatrix(intRow, 1), oGridList.ForeColorMatrix(intRow, 1))
                        End If
                    End If
                End If

            End If


        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDown ", ex.Message)
        End Try
    End Sub
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        If oGridList Is Nothing = False Then
            oGridList.OnMouseOver(e.X, e.Y)
        End If
    End Sub
    ''' <summary>
    ''' Full redraw using the Graphics from the paint event; single-cell updates between repaints go
    ''' through gDC instead.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        If oGridList Is Nothing = False Then
            oGridList.DrawColumns(e.Graphics)
            oGridList.DrawRows(e.Graphics)
        End If
    End Sub
    ''' <summary>
    ''' Replaces an existing gDC, recomputes the column widths for the new size and repaints. Any
    ''' exception here is swallowed without a report.
    ''' </summary>
    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        Try
            If gDC IsNot Nothing Then gDC = Graphics.FromHwnd(PictureBox1.Handle)
            ResizePicturebox()
            PictureBox1.Refresh()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' MouseLeaveColumn(False) is raised first, even while a request is in flight. The cursor then
    ''' becomes a hand over filled Last or Chg cells, the underlined columns 2 and 3, and the
    ''' default pointer elsewhere.
    ''' </summary>
    Private Sub oGridList_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridList.MouseLeave

        Try
            RaiseEvent MouseLeaveColumn(False)
            If bGetWs = False Then Exit Sub

            If Row > 1 AndAlso Col = 2 AndAlso oGridList.TextMatrix(Row, Col) <> "" Then
                PictureBox1.Cursor = Cursors.Hand
            ElseIf Row > 1 AndAlso Col = 3 AndAlso oGridList.TextMatrix(Row, Col) <> "" Then
                PictureBox1.Cursor = Cursors.Hand
            Else
                PictureBox1.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridList_MouseLeave ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' While the gate is open, hovering over a header cell raises MouseOverColumn with its trimmed
    ''' name, and hovering anywhere else raises it with an empty string. Numeric header text is not
    ''' passed on as a name. The cursor follows the same rule as in the MouseLeave handler.
    ''' </summary>
    Private Sub oGridList_MouseOver(ByVal Row As Long, ByVal Col As Long, _
    ByVal x As Single, ByVal y As Single) Handles oGridList.MouseOver
        If bGetWs = False Then Exit Sub
        Try
            If Row = 1 AndAlso oGridList.TextMatrix(Row, Col) <> "" AndAlso Not IsNumeric(oGridList.TextMatrix(Row, Col)) Then
                RaiseEvent MouseOverColumn(oGridList.TextMatrix(Row, Col).Trim)
            Else
                RaiseEvent MouseOverColumn("")
            End If

            If Row > 1 AndAlso Col = 2 AndAlso oGridList.TextMatrix(Row, Col) <> "" Then
                PictureBox1.Cursor = Cursors.Hand
            ElseIf Row > 1 AndAlso Col = 3 AndAlso oGridList.TextMatrix(Row, Col) <> "" Then
                PictureBox1.Cursor = Cursors.Hand
            Else
                PictureBox1.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridVertical_MouseOver", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The radio buttons take effect only at the next request, when InitialParamSortType reads
    ''' them; this handler only reads the state.
    ''' </summary>
    Private Sub rdbBuy_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbBuy.CheckedChanged
        Dim bCheck As Boolean
        Try

            bCheck = rdbBuy.Checked

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub rdbBuy_CheckedChanged ", ex.Message)
        End Try
    End Sub
    Private Sub rdbSell_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbSell.CheckedChanged
        Dim bCheck As Boolean
        Try
            bCheck = rdbSell.Checked
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub rdbSell_CheckedChanged ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' One handler for clicks on the panels, radio buttons, labels, boxes, combos and tool strip of
    ''' the filter bar, each raising Active.
    ''' </summary>
    Private Sub Panel1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseClick, Panel2.MouseClick, Panel3.MouseClick, rdbSell.MouseClick, rdbBuy.MouseClick, ToolStrip1.MouseClick, lbAccVal.MouseDown, lbAccVol.MouseDown, lbAvgVal5.MouseDown, txtAccVal.MouseDown, txtAvgVal5.MouseDown, txtAccVol.MouseDown, ComboBox_Industry.MouseDown, ComboBox_Sector.MouseDown, ComboBox_SymbolType.MouseDown
        RaiseEvent Active()
    End Sub

End Class
