' A Windows Forms user control that shows a table of market, sector and industry statistics (PE,
' P/BV, advance/no-change/decline counts, change percentages, volumes), drawn by a StockGridList
' onto PictureBox1. LoadControl runs once: it turns the sector, industry and display-option
' strings into lookups, builds and styles two header rows, then calls GetWebService, which clears
' the grid and starts an asynchronous web-service request. ws_ReturnValueCompleted parses the
' reply into the date labels and one grid row per record, or a single "No Data." row. bIsGetWs is
' cleared when a request starts and set again when its reply arrives, so requests never overlap.
' Appearance properties repaint at once only after bLoaded is set, and events tell the host about
' loading state, errors, clicks, drags and settings to save.
Imports TorneRel.Libraries.StockGridView
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Runtime.Remoting
Imports System.Web.Services
Imports TorneRel.Libraries.WebService
Public Class ProbabilityAnalysis
    Public Event Activated()
    Public Event EnableLoading()
    Public Event Disableloading()
    ''' <summary>
    ''' Raised by GetWebService with an empty symbol and "SET" when a request starts; LoadComplete
    ''' carries the same pair when the reply has been handled.
    ''' </summary>
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    ''' <summary>
    ''' Carries the day count and the serialized display options so the host can persist them;
    ''' raised from SaveItemsChange.
    ''' </summary>
    Public Event ItemChange(ByVal strDayAvg As String, ByVal strSaveOptions As String)
    Public Event SendErrorMsg(ByVal strMethodName As String, ByVal strErrorMsg As String)

    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event DoubleClickColumn(ByVal strSymbol As String, ByVal Row As Integer, ByVal Col As Integer)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event OpenWith(ByVal strSymbol As String)
    Public Event Drag(ByVal strSymbol As String, ByVal oColor As System.Drawing.Color)

    ''' <summary>
    ''' Set in LoadControl's Finally block, even when loading failed, so LoadControl's body runs at
    ''' most once. Until then, appearance setters only store their value and leave applying it to
    ''' LoadControl.
    ''' </summary>
    Public bLoaded As Boolean
#Region "##Declare Windows Events##"
    ''' <summary>
    ''' Grid engine that paints onto PictureBox1 (attached in DrawHeadTable). Cells are addressed
    ''' from row 1 and column 1; rows 1 and 2 are header rows, and data starts at row 3.
    ''' </summary>
    Private WithEvents oGridList As StockGridList
#End Region
#Region "##Declare Web Services##"
    Private WithEvents ws As wsRef.Service
#End Region

    ''' <summary>
    ''' True while no request is outstanding. GetWebService does nothing while it is False, and the
    ''' mouse handlers ignore clicks until the reply handler sets it back to True.
    ''' </summary>
    Private bIsGetWs As Boolean = True
#Region "##Declare Private Variables##"
    Private oBgColor As System.Drawing.Color
    Private oGridColor As System.Drawing.Color
    Private oHeaderBgColor As System.Drawing.Color
    Private oFontHeaderColor As System.Drawing.Color
    Private intFontSize As Integer
    Private strFontName As String
    Private strUrl As String
    Private strKeyAuth As String
    Private oSortHeaderBgColor As System.Drawing.Color
    Private intMaxDayAvg As Integer
    ''' <summary>
    ''' Number of days sent as the first part of the request parameter; the integer initializer is
    ''' converted to the string "1" by implicit conversion.
    ''' </summary>
    Private strDayAvg As String = 1

    Private oNormalColor As System.Drawing.Color
    Private oValueColor As System.Drawing.Color
    Private oVolumeColor As System.Drawing.Color

    Private oUpColor As System.Drawing.Color
    Private oNoChgColor As System.Drawing.Color
    Private oDownColor As System.Drawing.Color


    ''' <summary>
    ''' Keyed by display name; each value is a ';'-separated "Idx;Color;Checked;Authen" record.
    ''' InitialSaveOptions prefixes the key to build a saved-options entry, and GetPermission reads
    ''' the fourth field.
    ''' </summary>
    Private dictAllOptions As Dictionary(Of String, String)
    ''' <summary>
    ''' '|'-separated entries of the form "Name;Idx;Color;Checked;Authen", parsed into oDisplays by
    ''' InitialSaveOptions and passed to the host through ItemChange.
    ''' </summary>
    Private strSaveOptions As String

    Private oDisplays As clsDisplays 'collection of clsDisplay

    ''' <summary>
    ''' Used as sets (key and value are the same string) so CheckTypeByName can tell industries and
    ''' sectors apart; filled from the ';'-separated Industries and Sectors strings.
    ''' </summary>
    Private dictIndustries As Dictionary(Of String, String)
    Private dictSectors As Dictionary(Of String, String)
    Private strSectors As String
    Private strIndustries As String

    Private strEndOfDay As String = ""
    ''' <summary>
    ''' Only the keys are used: any display whose name is a key has its Authen flag forced on while
    ''' saved options are parsed.
    ''' </summary>
    Private dictAuthenOptions As Dictionary(Of String, String)

    ''' <summary>
    ''' Rebuilt on every request by SetDisplayColumn, with one clsCol per entry of strSaveColumn.
    ''' </summary>
    Private oCols As List(Of clsCol)

    ''' <summary>
    ''' Header text of each of the 13 grid columns (index 1 to 13), measured by SetMinColumnWidth
    ''' into arrMinColWidth; index 0 is sized from the filter label in DrawSpecialHeadTable.
    ''' </summary>
    Private arrTextColWidth() As String = {"", "Market / Industry", "*PE", "*P/BV", "Advance", "NoChg", "Decline", "Chg+", "Chg-", "ROP", "AvgVal5(M฿)", "AVG Vol", "Trade Vol", "%CMPR"}
    ''' <summary>
    ''' Fourteen entries, index 0 to 13, matching arrTextColWidth one to one.
    ''' </summary>
    Private arrMinColWidth(13) As Double
    Private frmOptions As frmOptionSetting

    ''' <summary>
    ''' '|'-separated "header index;visible" pairs, read by SetDisplayColumn. In this default every
    ''' column is visible except column 10.
    ''' </summary>
    Private strSaveColumn As String = "1;True|2;True|3;True|4;True|5;True|6;True|7;True|8;True|9;True|10;False|11;True|12;True|13;True"

#End Region

#Region "##Declare User Control Properties##"

    Public Property SaveColumn() As String
        Get
            Return strSaveColumn
        End Get
        Set(ByVal value As String)
            strSaveColumn = value
        End Set
    End Property
    Public Property Cols() As List(Of clsCol)
        Get
            Return oCols
        End Get
        Set(ByVal value As List(Of clsCol))
            oCols = value
        End Set
    End Property
    Public Property VolumeColor() As Drawing.Color
        Get
            Return oVolumeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Every appearance setter below follows the same pattern: it stores a changed value
            ' and, once loaded, reapplies only the affected cells and repaints; before loading,
            ' LoadControl applies all of them.
            If oVolumeColor <> value Then
                oVolumeColor = value
                If bLoaded Then
                    SetVolumeColor()
                    PictureBox.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property AuthenOptions() As Dictionary(Of String, String)
        Get
            Return dictAuthenOptions
        End Get
        Set(ByVal value As Dictionary(Of String, String))
            dictAuthenOptions = value
        End Set
    End Property
    Public Property EndOfDay() As String
        Get
            Return strEndOfDay
        End Get
        Set(ByVal value As String)
            If strEndOfDay <> value Then
                strEndOfDay = value
            End If
        End Set
    End Property
    Public Property ToolStripTopMenu() As ToolStrip
        Get
            Return tsTopMenu
        End Get
        Set(ByVal value As ToolStrip)
            tsTopMenu = value
        End Set
    End Property
    Public Property PictureBox() As PictureBox
        Get
            Return PictureBox1
        End Get
        Set(ByVal value As PictureBox)
            PictureBox1 = value
        End Set
    End Property
    Public Property ToolStripComboBox() As ToolStripComboBox
        Get
            Return tscmbDayAvg
        End Get
        Set(ByVal value As ToolStripComboBox)
            tscmbDayAvg = value
        End Set
    End Property
    Public Property Sectors() As String
        Get
            Return strSectors
        End Get
        Set(ByVal value As String)
            strSectors = value
        End Set
    End Property
    Public Property Industries() As String
        Get
            Return strIndustries
        End Get
        Set(ByVal value As String)
            strIndustries = value
        End Set
    End Property
    Public Property SaveOptions() As String
        Get
            Return strSaveOptions
        End Get
        Set(ByVal value As String)
            If strSaveOptions <> value Then
                strSaveOptions = value
            End If
        End Set
    End Property
    Public Property UpColor() As Drawing.Color
        Get
            Return oUpColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oUpColor <> value Then
                oUpColor = value
                If bLoaded Then
                    SetFontColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property NoChgColor() As Drawing.Color
        Get
            Return oNoChgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oNoChgColor <> value Then
                oNoChgColor = value
                If bLoaded Then
                    SetFontColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property DownColor() As Drawing.Color
        Get
            Return oDownColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oDownColor <> value Then
                oDownColor = value
                If bLoaded Then
                    SetFontColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property ValueColor() As Drawing.Color
        Get
            Return oValueColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oValueColor <> value Then
                oValueColor = value
                If bLoaded Then
                    SetValueColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property NormalColor() As Drawing.Color
        Get
            Return oNormalColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oNormalColor <> value Then
                oNormalColor = value
                If bLoaded Then
                    SetNormalColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property AllOptions() As Dictionary(Of String, String)
        Get
            Return dictAllOptions
        End Get
        Set(ByVal value As Dictionary(Of String, String))
            dictAllOptions = value
        End Set
    End Property

    Public Property Displays() As clsDisplays
        Get
            Return oDisplays
        End Get
        Set(ByVal value As clsDisplays)
            oDisplays = value
        End Set
    End Property

    Public Property DayAvg() As String
        Get
            Return strDayAvg
        End Get
        Set(ByVal value As String)
            If strDayAvg <> value Then
                strDayAvg = value
            End If
        End Set
    End Property
    Public Property MaxDayAvg() As Integer
        Get
            Return intMaxDayAvg
        End Get
        Set(ByVal value As Integer)
            If intMaxDayAvg <> value Then
                intMaxDayAvg = value
            End If
        End Set
    End Property

    Public Property SortHeaderBgColor() As Drawing.Color
        Get
            Return oSortHeaderBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oSortHeaderBgColor <> value Then
                oSortHeaderBgColor = value
                If bLoaded Then
                    SetSortHeaderBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property KeyAuth() As String
        Get
            Return strKeyAuth
        End Get
        Set(ByVal value As String)
            If strKeyAuth <> value Then
                strKeyAuth = value
            End If
        End Set
    End Property

    Public Property Url() As String
        Get
            Return strUrl
        End Get
        Set(ByVal value As String)
            If strUrl <> value Then
                strUrl = value
                ' ws is created in the constructor, so a URL set after construction reaches the
                ' service proxy at once.
                If ws Is Nothing = False Then
                    ws.Url = strUrl
                End If
            End If
        End Set
    End Property

    Public Property BgColor() As System.Drawing.Color
        Get
            Return oBgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If oBgColor <> Value Then
                oBgColor = Value
                If bLoaded Then
                    SetBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property GridColor() As System.Drawing.Color
        Get
            Return oGridColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If oGridColor <> Value Then
                oGridColor = Value
                If bLoaded Then
                    SetGridColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property HeaderBgColor() As System.Drawing.Color
        Get
            Return oHeaderBgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If oHeaderBgColor <> Value Then
                oHeaderBgColor = Value
                If bLoaded Then
                    SetHeaderBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FontHeaderColor() As Color
        Get
            Return oFontHeaderColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If oFontHeaderColor <> Value Then
                oFontHeaderColor = Value
                If bLoaded Then
                    SetFontHeaderColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return intFontSize
        End Get
        Set(ByVal Value As Integer)
            ' A new font size changes text widths, so minimum widths are measured again and column
            ' widths recomputed before the repaint; the same steps run when FontName changes.
            If intFontSize <> Value Then
                intFontSize = Value
                If bLoaded Then
                    SetFont()
                    SetMinColumnWidth()
                    ResizePictureBox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' These write-only setters forward connection settings straight to the service proxy created
    ''' in the constructor.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            ws.Proxy = value
        End Set
    End Property

    Public WriteOnly Property SetMyTimeOut() As Int32
        Set(ByVal value As Int32)
            ws.Timeout = value
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            ws.MyKeepAlive = value
        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            ws.SoapVersion = value
        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion() As Version
        Set(ByVal value As Version)
            ws.MyHttpVersion = value
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return strFontName
        End Get
        Set(ByVal Value As String)
            If strFontName <> Value Then
                strFontName = Value
                If bLoaded Then
                    SetFont()
                    SetMinColumnWidth()
                    ResizePictureBox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Classifies a row label for colouring. Industries are checked first, so a name listed as both
    ''' industry and sector counts as INDUSTRY; any other name, including an empty one, counts as
    ''' MARKET. The result is used as a display name for oDisplays.GetDisplayByName. A Nothing
    ''' symbol makes ContainsKey throw, which is reported and yields "".
    ''' </summary>
    Private Function CheckTypeByName(ByVal strSymbol As String) As String
        Dim orderType As String = ""
        Try
            If dictIndustries.ContainsKey(strSymbol) Then
                orderType = enumPopType.INDUSTRY.ToString
            Else
                If dictSectors.ContainsKey(strSymbol) Then
                    orderType = enumPopType.SECTOR.ToString
                Else
                    orderType = enumPopType.MARKET.ToString
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function CheckTypeByName", ex.Message)
        End Try
        Return orderType
    End Function

    ''' <summary>
    ''' Refills the day combo with the integers 1 to MaxDayAvg, so a MaxDayAvg of 0 or less leaves
    ''' it empty.
    ''' </summary>
    Private Sub SetMaxDayAvg()
        Try
            tscmbDayAvg.Items.Clear()
            If intMaxDayAvg > 0 Then
                Dim i As Integer
                For i = 1 To intMaxDayAvg
                    tscmbDayAvg.Items.Add(i)
                Next
            End If
            ' Items are boxed Integers, so the saved string is converted to an Integer to match
            ' one; for example "5" selects the fifth item. The SelectedIndexChanged handler only
            ' copies the value back once bLoaded is set.
            If IsNumeric(strDayAvg) Then
                tscmbDayAvg.SelectedItem = CInt(strDayAvg)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetMaxDayAvg", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Sets column widths rather than resizing the picture box: each column gets the larger of its
    ''' measured minimum and an even share of 100. With 13 columns the share is 100 / 13 ≈ 7.69, so
    ''' a column measured at 58 stays at 58.
    ''' </summary>
    Private Sub ResizePictureBox()
        Try

            Dim dblMaxWidth As Double
            dblMaxWidth = 100 / oGridList.Cols
            For i As Byte = 1 To oGridList.Cols
                If (arrMinColWidth(i) < dblMaxWidth) Then
                    oGridList.ColumnWidth(i) = dblMaxWidth
                Else
                    oGridList.ColumnWidth(i) = arrMinColWidth(i)
                End If

            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ResizePictureBox", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Measures each header text in arrTextColWidth with the current font on PictureBox1's graphics
    ''' and stores the rounded width plus padding. For example, a width of 42.6 rounds to 43 and is
    ''' stored as 58. Index 0 measures an empty text and is replaced later by DrawSpecialHeadTable.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Dim objGraphics As System.Drawing.Graphics = System.Drawing.Graphics.FromHwnd(PictureBox1.Handle)
        Dim oFont As Font
        Dim objSize As System.Drawing.SizeF
        Try
            oFont = New Font(strFontName, intFontSize)

            For i As Byte = 0 To arrMinColWidth.Length - 1
                objSize = objGraphics.MeasureString(arrTextColWidth(i).Trim(), oFont)
                ' Room beyond the header's text for the cell padding and a value's sign and digits.
                arrMinColWidth(i) = Math.Round(objSize.Width) + 15
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetMinColumnWidth", ex.Message)
        Finally
            ' The graphics object is disposed here even when the font cannot be created.
            If oFont IsNot Nothing Then oFont.Dispose()
            objGraphics.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Makes both header rows bold and centred. In columns 4 to 6 the text of both header rows ends
    ''' up in the background colour, because SetHeaderBgColor fills those row 2 cells with the up,
    ''' no-change and down colours; every other header cell uses FontHeaderColor.
    ''' </summary>
    Private Sub SetFontHeaderColor()
        Try
            For j As Byte = 1 To 2
                For i As Byte = 1 To oGridList.Cols
                    oGridList.FontBoldMatrix(j, i) = True

                    oGridList.TextAlignMatrix(j, i) = StockGridList.TextAlign.alCenter
                    If i <> 4 AndAlso i <> 5 AndAlso i <> 6 Then
                        oGridList.ForeColorMatrix(j, i) = oFontHeaderColor
                    Else
                        If i = 4 Then
                            oGridList.ForeColorMatrix(1, i) = oFontHeaderColor
                        End If
                        oGridList.ForeColorMatrix(j, i) = oBgColor
                    End If
                Next
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontHeaderColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the saved option string into clsDisplay objects in oDisplays, sorted by Idx. It
    ''' appends without clearing, which is why it runs only from LoadControl's one-time block.
    ''' </summary>
    Private Sub InitialSaveOptions()
        Try
            Dim c As String
            ' With nothing saved, the string is built from AllOptions. For example, the key
            ' "MARKET" with the value "1;#336699;True;False" gives the entry
            ' "MARKET;1;#336699;True;False", and the final '|' is trimmed.
            If strSaveOptions Is Nothing OrElse strSaveOptions = "" Then
                For Each c In dictAllOptions.Keys
                    strSaveOptions += c & ";" & dictAllOptions(c) & "|"
                Next
                If strSaveOptions Is Nothing = False AndAlso strSaveOptions <> "" Then
                    strSaveOptions = strSaveOptions.Substring(0, strSaveOptions.Length - 1)
                End If
            End If
            If strSaveOptions Is Nothing = False AndAlso strSaveOptions <> "" Then
                Dim a() As String = Split(strSaveOptions, "|")
                Dim b() As String
                Dim oDisplay As clsDisplay
                For i As Byte = 0 To a.Length - 1
                    If a(i) <> "" Then
                        ' Each entry needs five fields. A shorter one throws here, which ends the
                        ' loop and leaves only the entries read so far.
                        b = Split(a(i), ";")
                        If b(0) <> "" Then
                            oDisplay = New clsDisplay
                            oDisplay.Display = b(0)
                            oDisplay.Idx = b(1)
                            oDisplay.Color = b(2)
                            oDisplay.Checked = b(3)
                            oDisplay.Authen = b(4)
                            If AuthenOptions.ContainsKey(oDisplay.Display) Then
                                'check authen for force on
                                oDisplay.Authen = True
                            End If
                            oDisplays.Displays.Add(oDisplay)
                        End If
                    End If
                Next

                ' Sort orders the list by Idx, which fixes the order of names in the filter label
                ' and in the request's display options.
                oDisplays.Displays.Sort(AddressOf Sort)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialSaveOptions", ex.Message)
        End Try
    End Sub

    Private Sub SetVolumeColor()
        Try
            ' Volume colour applies to columns 11 and 12 of every data row; the placeholder "No
            ' Data." row is left alone.
            If oGridList.TextMatrix(3, 1) <> "No Data." Then
                For i As Integer = 3 To oGridList.Rows
                    oGridList.ForeColorMatrix(i, 11) = oVolumeColor
                    oGridList.ForeColorMatrix(i, 12) = oVolumeColor
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetVolumeColor", ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Recolours data rows: the label and the no-change column use NoChgColor, advances use UpColor
    ''' and declines use DownColor. Columns 7 and 8 take their colour from the sign of the value.
    ''' </summary>
    Private Sub SetFontColor()
        Try
            Dim dblValue As Double
            Dim oColor As Color
            If oGridList.TextMatrix(3, 1) <> "No Data." Then
                For i As Integer = 3 To oGridList.Rows
                    oGridList.ForeColorMatrix(i, 1) = oNoChgColor
                    oGridList.ForeColorMatrix(i, 4) = oUpColor
                    oGridList.ForeColorMatrix(i, 5) = oNoChgColor
                    oGridList.ForeColorMatrix(i, 6) = oDownColor

                    dblValue = 0
                    ' Text that is not numeric counts as 0, so "", "-" or "n/a" get the no-change
                    ' colour; "-0.35" gets DownColor and "1.2" gets UpColor.
                    If IsNumeric(oGridList.TextMatrix(i, 7)) Then dblValue = CDbl(oGridList.TextMatrix(i, 7))
                    oColor = oNoChgColor
                    If dblValue > 0 Then
                        oColor = oUpColor
                    ElseIf dblValue < 0 Then
                        oColor = oDownColor
                    End If
                    oGridList.ForeColorMatrix(i, 7) = oColor

                    dblValue = 0
                    If IsNumeric(oGridList.TextMatrix(i, 8)) Then dblValue = CDbl(oGridList.TextMatrix(i, 8))
                    oColor = oNoChgColor
                    If dblValue > 0 Then
                        oColor = oUpColor
                    ElseIf dblValue < 0 Then
                        oColor = oDownColor
                    End If
                    oGridList.ForeColorMatrix(i, 8) = oColor
                Next
            End If

            ' These are the row 2 header cells under the merged "%Prob" header; they are refreshed
            ' here so header and data colours stay matched.
            oGridList.BackColorMatrix(2, 4) = oUpColor
            oGridList.BackColorMatrix(2, 5) = oNoChgColor
            oGridList.BackColorMatrix(2, 6) = oDownColor

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Value colour covers columns 2, 3, 9 and 13 of the data rows.
    ''' </summary>
    Private Sub SetValueColor()
        Try
            If oGridList.TextMatrix(3, 1) <> "No Data." Then
                For i As Integer = 3 To oGridList.Rows
                    oGridList.ForeColorMatrix(i, 2) = oValueColor
                    oGridList.ForeColorMatrix(i, 3) = oValueColor
                    oGridList.ForeColorMatrix(i, 9) = oValueColor
                    oGridList.ForeColorMatrix(i, 13) = oValueColor
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetValueColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only the single "No Data." placeholder row uses NormalColor; rows of real data are
    ''' unaffected.
    ''' </summary>
    Private Sub SetNormalColor()
        Try
            If oGridList.Rows = 3 Then
                If oGridList.TextMatrix(3, 1) = "No Data." Then
                    oGridList.ForeColorMatrix(3, 1) = oNormalColor
                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetNormalColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Row 1 gets the header background in every column. Row 2 does too, except columns 4 to 6,
    ''' which are filled with the up, no-change and down colours as a legend for the advance,
    ''' no-change and decline counts.
    ''' </summary>
    Private Sub SetHeaderBgColor()
        Try
            For i As Byte = 1 To oGridList.Cols
                If i <> 4 AndAlso i <> 5 AndAlso i <> 6 Then
                    oGridList.BackColorMatrix(1, i) = oHeaderBgColor
                    oGridList.BackColorMatrix(2, i) = oHeaderBgColor
                Else
                    oGridList.BackColorMatrix(1, i) = oHeaderBgColor
                    oGridList.BackColorMatrix(2, 4) = oUpColor
                    oGridList.BackColorMatrix(2, 5) = oNoChgColor
                    oGridList.BackColorMatrix(2, 6) = oDownColor
                End If

            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetHeaderBgColor", ex.Message)
        End Try
    End Sub

    Private Sub SetFont()
        Try
            oGridList.FontName = strFontName
            oGridList.FontSize = intFontSize
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetGridColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The grid border and the column borders share one colour.
    ''' </summary>
    Private Sub SetGridColor()
        oGridList.Border = True
        oGridList.BorderColor = oGridColor
        oGridList.ColumnBorderColor = oGridColor
    End Sub


    Private Sub SetSortHeaderBgColor()
        oGridList.SortColor = oSortHeaderBgColor
    End Sub

    ''' <summary>
    ''' Paints the grid and picture-box background, hides the row 2 legend text by giving it the
    ''' background colour, and tints each data row with the colour of the display that
    ''' CheckTypeByName picks for its label.
    ''' </summary>
    Private Sub SetBgColor()
        Try
            oGridList.BackColor = oBgColor
            PictureBox1.BackColor = oBgColor
            oGridList.ForeColorMatrix(2, 4) = oBgColor
            oGridList.ForeColorMatrix(2, 5) = oBgColor
            oGridList.ForeColorMatrix(2, 6) = oBgColor

            Dim oBgColor1 As System.Drawing.Color
            Dim oDisplay As clsDisplay
            ' Rows > 2 keeps this from reading a data row that does not exist yet; the "No Data."
            ' check skips the placeholder.
            If oGridList.Rows > 2 AndAlso oGridList.TextMatrix(3, 1) <> "No Data." Then
                For i As Integer = 3 To oGridList.Rows
                    oDisplay = oDisplays.GetDisplayByName(CheckTypeByName(oGridList.TextMatrix(i, 1)))
                    If oDisplay Is Nothing = False Then
                        ' The display colour is parsed as an HTML colour string such as "#336699";
                        ' a row whose type has no display keeps the colour it already has.
                        oBgColor1 = ColorTranslator.FromHtml(oDisplay.Color)
                        For j As Byte = 1 To oGridList.Cols
                            oGridList.BackColorMatrix(i, j) = oBgColor1
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetBgColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Configures the grid and creates its 13 columns from the measured minimum widths; it must run
    ''' after SetMinColumnWidth and before any rows are added.
    ''' </summary>
    Private Sub DrawHeadTable()
        Try


            With oGridList
                .CanSelectionRow = False
                .TopPos = 0
                .LeftPos = 0
                .PictureBox = PictureBox1
                .AutoScrollBar = True
                .StepFirstRow = 2
                .StepFirstCol = 1
                .PolygonColor = Me.oFontHeaderColor
                .ColumnBorder3D = Border3DStyle.RaisedOuter
                ' CanSortByColumn is assigned twice in this block, and the later True is the value
                ' that takes effect.
                .CanSortByColumn = False
                .CanSwapColumn = False
                .Border = True
                .SortStartRow = 1
                .CanSortByColumn = True
            End With

            ' arrMinColWidth has 14 entries, so this loop adds columns 1 to 13, keyed by the
            ' strings "1" to "13".
            For i As Byte = 1 To arrMinColWidth.Length - 1
                oGridList.AddColumn(i, Math.Round(arrMinColWidth(i)))
                If i <> 1 Then
                    oGridList.InitialEditColumn(CStr(i), CStr(Math.Round(arrMinColWidth(i))), StockGridList.TypeColumnSort.TCSNoCase)
                Else
                    ' The first column gets 13 more width and no sort type; every other column
                    ' sorts as text without regard to case.
                    oGridList.InitialEditColumn(CStr(i), Math.Round(arrMinColWidth(i)) + 13, StockGridList.TypeColumnSort.TCSNone)
                End If
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawHeadTable", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the second header row, merges header cells and writes the header texts, then widens the
    ''' first column to fit the filter label. It runs after every clear of the grid, because
    ''' RemoveAllItem drops these rows.
    ''' </summary>
    Private Sub DrawSpecialHeadTable()
        Try
            Dim strSelectedFilterBy As String = ""
            oGridList.AddItem("")
            ' "%Prob" spans columns 4 to 6 and "%AVG" spans columns 7 and 8; row 2 below them
            ' holds the sub-headers. The single columns merge down over both header rows.
            oGridList.MergeColumnMatrix(1, 4) = 3
            oGridList.MergeColumnMatrix(1, 7) = 2

            oGridList.MergeRowMatrix(1, 1) = 2
            oGridList.MergeRowMatrix(1, 2) = 2
            oGridList.MergeRowMatrix(1, 3) = 2
            oGridList.MergeRowMatrix(1, 9) = 2
            oGridList.MergeRowMatrix(1, 10) = 2
            oGridList.MergeRowMatrix(1, 11) = 2
            oGridList.MergeRowMatrix(1, 12) = 2
            oGridList.MergeRowMatrix(1, 13) = 2

            oGridList.TextMatrix(1, 1) = ""
            ' The label joins the names of displays that are checked, authorised and permitted,
            ' each followed by " /". Two such displays give "A / B /", and the final character is
            ' cut off below, leaving "A / B ". With no displays at all the label becomes "Market
            ' ". If displays exist but none qualifies, the label is empty.
            If oDisplays.Displays.Count > 0 Then
                For Each oDisplay In oDisplays.Displays
                    If oDisplay.Checked = True AndAlso oDisplay.Authen = True AndAlso GetPermission(oDisplay) = True Then
                        If strSelectedFilterBy <> "" Then
                            strSelectedFilterBy += " "
                        End If

                        strSelectedFilterBy += mdlFunctions.ConvertString(oDisplay.Display) & " /"
                    End If
                Next
            Else
                strSelectedFilterBy = "Market /"
            End If

            If strSelectedFilterBy <> "" Then
                strSelectedFilterBy = strSelectedFilterBy.Substring(0, strSelectedFilterBy.Length - 1)
            End If
            oGridList.TextMatrix(1, 1) = strSelectedFilterBy

            'Measuring column width first column
            Dim objGraphics As System.Drawing.Graphics = System.Drawing.Graphics.FromHwnd(PictureBox1.Handle)
            Dim oFont1 As New Font(strFontName, intFontSize)
            ' The label is measured with three extra characters added, which gives the first
            ' column some slack. Columns is zero-based, so Columns(0) is grid column 1.
            Dim objSize As SizeF = objGraphics.MeasureString(strSelectedFilterBy & "XXx".Trim(), oFont1)
            objGraphics.Dispose()
            oFont1.Dispose()
            arrMinColWidth(0) = Math.Round(objSize.Width)
            oGridList.Columns(0).Width = arrMinColWidth(0)

            oGridList.TextMatrix(1, 2) = "*PE"
            oGridList.TextMatrix(1, 3) = "*P/BV"

            oGridList.TextMatrix(1, 4) = "%Prob"
            oGridList.TextMatrix(1, 7) = "%AVG"

            oGridList.TextMatrix(1, 9) = "ROP"
            oGridList.TextMatrix(1, 10) = "AvgVal5(M฿)"
            oGridList.TextMatrix(1, 11) = "AVG Vol"


            oGridList.TextMatrix(2, 4) = "Advance"
            oGridList.TextMatrix(2, 5) = "NoChg"
            oGridList.TextMatrix(2, 6) = "Decline"
            oGridList.TextMatrix(2, 7) = "Chg+"
            oGridList.TextMatrix(2, 8) = "Chg-"

            oGridList.TextMatrix(1, 12) = "Trade Vol"
            oGridList.TextMatrix(1, 13) = "%CMPR"
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawSpecialHeadTable", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Splits the ';'-separated Sectors string into dictSectors and skips repeats, so a name listed
    ''' twice is stored once; an empty or Nothing string adds nothing.
    ''' </summary>
    Private Sub InitialSectors()
        Try
            If strSectors Is Nothing = False AndAlso strSectors <> "" Then
                Dim a() As String
                a = Split(strSectors, ";")
                For i As Byte = 0 To a.Length - 1
                    If dictSectors.ContainsKey(a(i)) = False Then
                        dictSectors.Add(a(i), a(i))
                    End If
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialSectors", ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Same as InitialSectors, for the Industries string and dictIndustries.
    ''' </summary>
    Private Sub InitialIndustries()
        Try
            If strIndustries Is Nothing = False AndAlso strIndustries <> "" Then
                Dim a() As String
                a = Split(strIndustries, ";")
                For i As Byte = 0 To a.Length - 1
                    If dictIndustries.ContainsKey(a(i)) = False Then
                        dictIndustries.Add(a(i), a(i))
                    End If
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialIndustries", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The steps depend on their order. The lookups and display list must exist before the header
    ''' label is built, widths must be measured before columns are created, and header rows must
    ''' exist before they are coloured. The first request is sent last.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If bLoaded = False Then
                InitialSectors()
                InitialIndustries()
                InitialSaveOptions()
                SetFont()
                SetMinColumnWidth()
                DrawHeadTable()
                DrawSpecialHeadTable()
                SetHeaderBgColor()
                SetSortHeaderBgColor()
                SetFontHeaderColor()
                SetBgColor()
                SetGridColor()
                SetMaxDayAvg()

                ' During this call bLoaded is still False, so GetWebService skips its own repaint;
                ' the Finally block below repaints instead.
                GetWebService()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub LoadControl", ex.Message)
        Finally
            bLoaded = True
            PictureBox1.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' True only when AllOptions has the display and the fourth field of its value converts to
    ''' True. A missing key, a short record or text that does not convert gives False, because the
    ''' exception is swallowed.
    ''' </summary>
    Private Function GetPermission(ByVal oDisplay As clsDisplay) As Boolean
        Dim bisPermission As Boolean
        Try
            If AllOptions.ContainsKey(oDisplay.Display) Then
                Dim a() As String = AllOptions(oDisplay.Display).Split(";")
                If a(3) Then bisPermission = True
            End If
        Catch ex As Exception

        End Try
        Return bisPermission
    End Function

    ''' <summary>
    ''' Serializes the display list for the request as "Name,Checked,Permission" items joined by
    ''' ';'. For example, two displays give "MARKET,True,True;SECTOR,False,True". An empty list
    ''' gives "".
    ''' </summary>
    Private Function GetDisplayOptions() As String
        Dim strDisplayOptions As String = ""
        Try
            For Each oDisplay In oDisplays.Displays
                strDisplayOptions += oDisplay.Display & "," & oDisplay.Checked & "," & GetPermission(oDisplay) & ";"
            Next
            If strDisplayOptions <> "" Then
                strDisplayOptions = strDisplayOptions.Substring(0, strDisplayOptions.Length - 1)
            End If
        Catch ex As Exception

        End Try
        Return strDisplayOptions
    End Function

    Public Sub SaveItemsChange()
        Try
            RaiseEvent ItemChange(strDayAvg, strSaveOptions)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SaveItemsChange", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Starts one asynchronous fetch. It clears any column sort, empties the grid back to the two
    ''' header rows, blanks the date labels and sends the request. The reply is handled in
    ''' ws_ReturnValueCompleted.
    ''' </summary>
    Public Sub GetWebService()
        Try
            If bIsGetWs Then
                If oGridList.CurrentColumnSort Is Nothing = False Then
                    oGridList.CurrentColumnSort = Nothing
                End If

                oGridList.RemoveAllItem()
                DrawSpecialHeadTable()
                SetHeaderBgColor()
                SetFontHeaderColor()
                tslblStartDate.Text = ""
                tslblTo.Text = ""
                tslblEndDate.Text = ""

                ' The third argument is the day count and the display options joined by '|', for
                ' example "5|MARKET,True,True".
                ws.ReturnValueAsync(strKeyAuth, "1004", strDayAvg & "|" & GetDisplayOptions)

                RaiseEvent EnableLoading()
                RaiseEvent StartGetWs("", "SET")
                ' Column visibility and the ItemChange notification are refreshed with each
                ' request, so saved settings follow what was just requested.
                SetDisplayColumn()
                SaveItemsChange()

            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetWebService", ex.Message)
        Finally
            ' This runs even when a request was already pending. The flag and the disabled toolbar
            ' stay that way until the reply handler restores them.
            bIsGetWs = False
            tsTopMenu.Enabled = False
            If bLoaded Then
                PictureBox1.Refresh()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Appends one row merged across every column with the centred "No Data." text. Other methods
    ''' look for this text in row 3 to tell the placeholder from real data.
    ''' </summary>
    Private Sub DrawNoData()
        Try
            oGridList.AddItem("")
            oGridList.MergeColumnMatrix(oGridList.Rows, 1) = oGridList.Cols
            oGridList.TextMatrix(oGridList.Rows, 1) = "No Data."
            oGridList.TextAlignMatrix(oGridList.Rows, 1) = StockGridList.TextAlign.alCenter
            oGridList.ForeColorMatrix(oGridList.Rows, 1) = oNormalColor
            oGridList.TextUnderlineMatrix(oGridList.Rows, 1) = False
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawNoData", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Comparison for List.Sort that orders displays by ascending Idx; for example, Idx values 2, 0
    ''' and 1 sort as 0, 1, 2. Equal non-zero Idx values are ordered by Display name, while two zero
    ''' Idx values compare as equal.
    ''' </summary>
    Private Function Sort(ByVal x As clsDisplay, ByVal y As clsDisplay) As Integer
        Try


            Dim xValue, yValue As Double
            yValue = y.Idx
            xValue = x.Idx
            If xValue = 0 Then
                If yValue = 0 Then
                    Return 0
                ElseIf yValue > 0 Then
                    Return -1
                Else
                    Return 1
                End If
            Else
                If yValue = 0 AndAlso xValue > 0 Then
                    Return 1
                ElseIf yValue = 0 AndAlso xValue < 0 Then
                    Return -1
                Else
                    Dim i As Integer = xValue.CompareTo(yValue)
                    If i Then
                        Return i
                    Else
                        Return x.Display.CompareTo(y.Display)
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function Sort", ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds the grid from reply records. Each record is ';'-separated: Symbol, PE, P/BV,
    ''' Advances, NoChg, Declines, Chg+, Chg-, ROP, AVG Vol, Trade Vol, %CMPR, AvgVal5. The last
    ''' four go to columns 11, 12, 13 and 10, so the field order differs from the column order.
    ''' </summary>
    Private Sub AddDataToGridlist(ByVal arrRet() As String)
        Try
            oGridList.RemoveAllItem()
            DrawSpecialHeadTable()

            SetHeaderBgColor()
            SetFontHeaderColor()
            Dim arrTemp() As String
            Dim i As Integer, j As Integer, k As Byte, oColor As Color, oBgColor As Color
            Dim oDisplay As clsDisplay
            Dim oSymbol As clsSymbol
            For i = 0 To arrRet.Length - 1
                oGridList.AddItem("")
                arrTemp = Split(arrRet(i), ";")
                oSymbol = New clsSymbol
                ' A record with too few fields stops at the first missing field; the fields read
                ' before it are kept and the rest stay empty, so the row is still added.
                Try
                    oSymbol.Symbol = arrTemp(0)
                    oSymbol.PE = arrTemp(1) '1
                    oSymbol.PBV = arrTemp(2) '2 
                    oSymbol.Advances = arrTemp(3) '3
                    oSymbol.NoChg = arrTemp(4) '4
                    oSymbol.Declines = arrTemp(5) '5
                    oSymbol.PChgUp = arrTemp(6) '6
                    oSymbol.PChgDown = arrTemp(7) '7
                    oSymbol.ROP = arrTemp(8) '8 
                    oSymbol.AVGVol = arrTemp(9) '9
                    oSymbol.TradeVol = arrTemp(10) '10 
                    oSymbol.PCMPR = arrTemp(11) '11 
                    oSymbol.AvgVal5 = arrTemp(12) '12 
                Catch ex As Exception

                End Try

                ' AddItem appends, so the new row is the last one. j is an Integer, so every row
                ' number fits.
                j = oGridList.Rows
                ' The row background comes from the display colour of the symbol's type (industry,
                ' sector or market), as in SetBgColor.
                oDisplay = oDisplays.GetDisplayByName(CheckTypeByName(oSymbol.Symbol))
                If oDisplay Is Nothing = False Then
                    oBgColor = ColorTranslator.FromHtml(oDisplay.Color)
                    For k = 1 To oGridList.Cols
                        oGridList.BackColorMatrix(j, k) = oBgColor
                    Next
                End If

                ' Column 1 is underlined because it is the clickable symbol column that the mouse
                ' handlers act on.
                oGridList.TextUnderlineMatrix(j, 1) = True
                oGridList.TextMatrix(j, 1) = oSymbol.Symbol

                oGridList.TextMatrix(j, 2) = oSymbol.PE
                oGridList.TextMatrix(j, 3) = oSymbol.PBV

                oGridList.TextMatrix(j, 4) = oSymbol.Advances
                oGridList.TextMatrix(j, 5) = oSymbol.NoChg
                oGridList.TextMatrix(j, 6) = oSymbol.Declines
                oGridList.TextMatrix(j, 7) = oSymbol.PChgUp
                oGridList.TextMatrix(j, 8) = oSymbol.PChgDown
                oGridList.TextMatrix(j, 9) = oSymbol.ROP
                oGridList.TextMatrix(j, 11) = oSymbol.AVGVol
                oGridList.TextMatrix(j, 12) = oSymbol.TradeVol
                oGridList.TextMatrix(j, 13) = oSymbol.PCMPR

                Try
                    oGridList.TextMatrix(j, 10) = oSymbol.AvgVal5 '10 
                Catch ex As Exception

                End Try

                oGridList.TextAlignMatrix(j, 1) = StockGridList.TextAlign.alLeft
                oGridList.TextAlignMatrix(j, 2) = StockGridList.TextAlign.alRight
                oGridList.TextAlignMatrix(j, 3) = StockGridList.TextAlign.alRight
                oGridList.TextAlignMatrix(j, 4) = StockGridList.TextAlign.alRight
                oGridList.TextAlignMatrix(j, 5) = StockGridList.TextAlign.alRight
                oGridList.TextAlignMatrix(j, 6) = StockGridList.TextAlign.alRight
                oGridList.TextAlignMatrix(j, 7) = StockGridList.TextAlign.alRight
                oGridList.TextAlignMatrix(j, 8) = StockGridList.TextAlign.alRight
                oGridList.TextAlignMatrix(j, 9) = StockGridList.TextAlign.alRight
                oGridList.TextAlignMatrix(j, 11) = StockGridList.TextAlign.alRight
                oGridList.TextAlignMatrix(j, 12) = StockGridList.TextAlign.alRight
                oGridList.TextAlignMatrix(j, 13) = StockGridList.TextAlign.alRight

                oGridList.TextAlignMatrix(j, 10) = StockGridList.TextAlign.alRight

                ' The colour rules match SetFontColor and SetValueColor, so a later colour change
                ' can recolour these rows consistently.
                oColor = oNoChgColor

                oGridList.ForeColorMatrix(j, 1) = oNoChgColor
                oGridList.ForeColorMatrix(j, 2) = oValueColor
                oGridList.ForeColorMatrix(j, 3) = oValueColor
                oGridList.ForeColorMatrix(j, 4) = oUpColor
                oGridList.ForeColorMatrix(j, 5) = oNoChgColor
                oGridList.ForeColorMatrix(j, 6) = oDownColor
                oGridList.ForeColorMatrix(j, 10) = oValueColor

                ' Chg+ and Chg- are coloured by sign: above 0 is UpColor, below 0 is DownColor,
                ' and zero or non-numeric text is NoChgColor.
                If IsNumeric(oSymbol.PChgUp) = True Then
                    If CDbl(oSymbol.PChgUp) > 0 Then
                        oColor = oUpColor
                    ElseIf CDbl(oSymbol.PChgUp) < 0 Then
                        oColor = oDownColor
                    End If
                End If
                oGridList.ForeColorMatrix(j, 7) = oColor

                oColor = oNoChgColor
                If IsNumeric(oSymbol.PChgDown) = True Then
                    If CDbl(oSymbol.PChgDown) > 0 Then
                        oColor = oUpColor
                    ElseIf CDbl(oSymbol.PChgDown) < 0 Then
                        oColor = oDownColor
                    End If
                End If
                oGridList.ForeColorMatrix(j, 8) = oColor

                oGridList.ForeColorMatrix(j, 9) = oValueColor

                oGridList.ForeColorMatrix(j, 11) = oVolumeColor

                oGridList.ForeColorMatrix(j, 12) = oVolumeColor
                oGridList.ForeColorMatrix(j, 13) = oValueColor
            Next

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub AddDataToGridlist", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds Cols from the saved column string and shows or hides grid columns. Columns is
    ''' zero-based, so entry i (0-based) controls grid column i + 1 in the default layout. For
    ''' example, "10;False" at position 9 hides Columns(9), the AvgVal5 column.
    ''' </summary>
    Private Sub SetDisplayColumn()
        Try
            Dim bPCMP As Boolean
            Dim bPercentR As Boolean
            Cols.Clear()
            If strSaveColumn <> "" Then
                Dim arrCol() As String = Split(strSaveColumn, "|")
                Dim arrTemp() As String
                Dim oCol As clsCol
                For i As Integer = 0 To arrCol.Length - 1
                    If arrCol(i) <> "" Then
                        arrTemp = Split(arrCol(i), ";")
                        oCol = New clsCol
                        oCol.Idx = i
                        oCol.Text = GetStringText(arrTemp(0))
                        oCol.Name = oCol.Text
                        oCol.Display = arrTemp(1)
                        ' Header indexes 1 and 9 are compared to integers through implicit
                        ' conversion and are marked as default columns.
                        If arrTemp(0) = 1 OrElse arrTemp(0) = 9 Then
                            oCol.Default = True
                        End If

                        oCols.Add(oCol)
                        ' Columns 4 to 6 share one merged header, as do columns 7 and 8, so the
                        ' first entry of each group decides visibility for the whole group and
                        ' later entries of that group are ignored.
                        Select Case arrTemp(0)
                            Case 4, 5, 6
                                If Not bPCMP Then
                                    If oCol.Display Then
                                        oGridList.Columns(3).Visible = True
                                        oGridList.Columns(4).Visible = True
                                        oGridList.Columns(5).Visible = True
                                    Else
                                        oGridList.Columns(3).Visible = False
                                        oGridList.Columns(4).Visible = False
                                        oGridList.Columns(5).Visible = False
                                    End If
                                    bPCMP = True
                                End If
                            Case 7, 8
                                If Not bPercentR Then
                                    If oCol.Display Then
                                        oGridList.Columns(6).Visible = True
                                        oGridList.Columns(7).Visible = True
                                    Else
                                        oGridList.Columns(6).Visible = False
                                        oGridList.Columns(7).Visible = False
                                    End If
                                    bPercentR = True
                                End If

                            Case Else
                                If oCol.Display Then
                                    oGridList.Columns(i).Visible = True
                                Else
                                    oGridList.Columns(i).Visible = False
                                End If
                        End Select
                    End If
                Next
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DisplayColumn", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the row 1 header text for a column index. Indexes 4 to 6 map to the merged "%Prob"
    ''' header and 7 to 8 to "%AVG", index 1 is reported as "Symbol", and any failure gives "".
    ''' </summary>
    Private Function GetStringText(ByVal Idx As Integer) As String
        Dim strText As String = ""
        Try
            Select Case Idx
                Case 4, 5, 6
                    Idx = 4
                Case 7, 8
                    Idx = 7
            End Select
            If Idx <> 1 Then
                strText = oGridList.TextMatrix(1, Idx)
            Else
                strText = "Symbol"
            End If
        Catch ex As Exception

        End Try
        Return strText
    End Function


    Private Sub ProbabilityAnalysis_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub
    ''' <summary>
    ''' Creates the grid engine, the service proxy and the empty collections that the properties and
    ''' LoadControl rely on; appearance and data settings are applied later by LoadControl.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            If oGridList Is Nothing Then
                oGridList = New TorneRel.Libraries.StockGridView.StockGridList
            End If
            If ws Is Nothing Then
                ws = New TorneRel.Libraries.WebService.wsRef.Service
            End If

            If dictAllOptions Is Nothing Then
                dictAllOptions = New Dictionary(Of String, String)
            End If
            If dictAuthenOptions Is Nothing Then
                dictAuthenOptions = New Dictionary(Of String, String)
            End If
            If oDisplays Is Nothing Then
                oDisplays = New clsDisplays
            End If
            If dictIndustries Is Nothing Then
                dictIndustries = New Dictionary(Of String, String)
            End If

            If dictSectors Is Nothing Then
                dictSectors = New Dictionary(Of String, String)
            End If
            If oCols Is Nothing Then
                oCols = New List(Of clsCol)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub New", ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Runs when the asynchronous request finishes. It fills the grid or shows "No Data.", then
    ''' always re-enables the toolbar and new requests in its Finally block.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Dim arrRet() As String, strInfo As String

        Try
            ' Reading Result of a failed or cancelled call throws, so that case is treated like an
            ' empty reply.
            strInfo = e.Result
        Catch ex As Exception
            strInfo = ""
        End Try

        Try
            ' A reply is accepted only if it is non-empty and does not contain "error" in any
            ' letter case. It has the form "EndOfDay;StartDate;EndDate#record|record|...".
            If strInfo <> "" AndAlso InStr(strInfo.Trim.ToLower(), "error") <= 0 Then
                arrRet = Split(strInfo, "#")
                If arrRet(0) <> "" Then
                    ' The first '#' part fills EndOfDay and the start and end date labels; it
                    ' needs at least three ';' fields, or the exception is reported.
                    EndOfDay = Split(arrRet(0), ";")(0)
                    tslblStartDate.Text = Split(arrRet(0), ";")(1)
                    tslblTo.Text = "-"
                    tslblEndDate.Text = Split(arrRet(0), ";")(2)
                End If
                ' An empty record part shows the "No Data." row, the same as a rejected reply.
                If arrRet(1) <> "" Then
                    AddDataToGridlist(Split(arrRet(1), "|"))
                Else
                    oGridList.RemoveAllItem()
                    DrawSpecialHeadTable()
                    SetHeaderBgColor()
                    SetFontHeaderColor()
                    DrawNoData()
                End If
            Else
                oGridList.RemoveAllItem()
                DrawSpecialHeadTable()
                SetHeaderBgColor()
                SetFontHeaderColor()
                DrawNoData()
                ' A rejected reply also clears the end-of-day value and the date labels.
                EndOfDay = ""
                tslblStartDate.Text = ""
                tslblEndDate.Text = ""
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted", ex.Message)
        Finally
            RaiseEvent Disableloading()
            RaiseEvent LoadComplete("", "SET")

            bIsGetWs = True
            tsTopMenu.Enabled = True
            If bLoaded Then
                PictureBox1.Refresh()
            End If
            PictureBox1.Focus()
        End Try

    End Sub

    ''' <summary>
    ''' A click before LoadControl has run only raises Activated; no fetch starts.
    ''' </summary>
    Private Sub tsbtnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnGo.Click
        RaiseEvent Activated()
        If bLoaded Then
            GetWebService()
        End If
    End Sub

    ''' <summary>
    ''' Wheel events on the control are passed to the grid so it can scroll.
    ''' </summary>
    Private Sub ProbabilityAnalysis_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        Try
            If oGridList Is Nothing = False Then
                oGridList.OnMouseWheel(sender, e)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ProbabilityAnalysis_MouseWheel", ex.Message)
        End Try
    End Sub
    Private Sub oGridList_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridList.MouseLeave
        Try
            If bLoaded Then
                If oGridList Is Nothing = False Then
                    RaiseEvent MouseLeaveColumn(False)
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridList_MouseLeave", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Over the header rows, non-numeric cell text is reported so the host can show a tooltip;
    ''' elsewhere an empty string is sent. The hand cursor marks the symbol column of real data
    ''' rows.
    ''' </summary>
    Private Sub oGridList_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList.MouseOver
        Try
            If oGridList Is Nothing = False Then
                If Row <= 2 Then
                    If oGridList.TextMatrix(Row, Col) <> "" AndAlso Not IsNumeric(oGridList.TextMatrix(Row, Col)) Then
                        RaiseEvent MouseOverColumn(Trim(oGridList.TextMatrix(Row, Col)))
                    Else
                        RaiseEvent MouseOverColumn("")
                    End If
                Else
                    RaiseEvent MouseOverColumn("")
                End If

                If Row > 2 AndAlso oGridList.TextMatrix(3, 1) <> "No Data." AndAlso Col = 1 Then
                    PictureBox1.Cursor = Cursors.Hand
                Else
                    PictureBox1.Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridList_MouseOver", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' OnMouseDown hit-tests the point and sets RowSel and ColSel. Only a double-click on the
    ''' symbol of a data row raises DoubleClickColumn, and only while no request is pending.
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        Try
            Dim iRow As Integer, iCol As Byte

            RaiseEvent Activated()
            If bLoaded Then
                If bIsGetWs AndAlso oGridList.OnMouseDown(e.X, e.Y) Then
                    iRow = oGridList.RowSel
                    iCol = oGridList.ColSel
                    If iRow > 2 AndAlso oGridList.TextMatrix(iRow, 1) <> "No Data." AndAlso iCol = 1 Then
                        RaiseEvent DoubleClickColumn(oGridList.TextMatrix(iRow, 1).Trim, iRow, 1)
                    End If

                End If

            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDoubleClick", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A left press on a data row's symbol starts a drag carrying the symbol and its text colour. A
    ''' right press raises OpenWith with the row's symbol, or with "" over headers, empty rows or
    ''' the placeholder.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Try
            RaiseEvent Activated()
            Dim iRow As Integer
            PictureBox1.Focus()
            If bIsGetWs Then
                If oGridList Is Nothing = False AndAlso oGridList.OnMouseDown(e.X, e.Y) Then
                    iRow = oGridList.RowSel
                    If iRow > 2 AndAlso oGridList.TextMatrix(iRow, 1) <> "" AndAlso oGridList.TextMatrix(3, 1) <> "No Data." Then
                        If e.Button = MouseButtons.Left AndAlso oGridList.ColSel = 1 Then
                            RaiseEvent Drag(oGridList.TextMatrix(iRow, 1).ToString.Trim, oGridList.ForeColorMatrix(iRow, 1))
                        ElseIf e.Button = MouseButtons.Right Then
                            RaiseEvent OpenWith(oGridList.TextMatrix(iRow, 1).ToString.Trim)
                        End If
                    Else
                        If e.Button = MouseButtons.Right Then
                            RaiseEvent OpenWith("")
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDown", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clicking any of these labels or separators only tells the host the control was activated.
    ''' </summary>
    Private Sub ToolStripSeparator1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tslblStartDate.Click, tslblTo.Click, tslblEndDate.Click, tslblDayAvg.Click, ToolStripSeparator1.Click, ToolStripSeparator2.Click, ToolStripSeparator3.Click
        RaiseEvent Activated()
    End Sub

    ''' <summary>
    ''' Enter in the day combo sends a new request with the current day count; GetWebService ignores
    ''' it while another request is pending.
    ''' </summary>
    Private Sub tscmbDayAvg_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tscmbDayAvg.KeyDown
        If e.KeyCode = Keys.Enter Then
            GetWebService()
        End If
    End Sub

    ''' <summary>
    ''' The selected Integer is stored as a string through implicit conversion. Changing the
    ''' selection does not fetch; Go or Enter does.
    ''' </summary>
    Private Sub tscmbDayAvg_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tscmbDayAvg.SelectedIndexChanged
        If bLoaded Then
            DayAvg = tscmbDayAvg.SelectedItem
        End If
    End Sub

    ''' <summary>
    ''' One options dialog is created and reused; it receives this control so it can read and change
    ''' its settings while shown modally.
    ''' </summary>
    Private Sub tsbtnOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbtnOptions.Click
        Try
            If frmOptions Is Nothing Then
                frmOptions = New frmOptionSetting
            End If
            frmOptions.RefProbability = Me
            frmOptions.ShowDialog()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub tsbtnOptions_Click", ex.Message)
        End Try
    End Sub
    Private Sub tsTopMenu_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tsTopMenu.MouseDown
        RaiseEvent Activated()
    End Sub
End Class
