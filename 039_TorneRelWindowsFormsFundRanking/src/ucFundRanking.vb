' Screens funds against a list of conditions and shows the matches in a grid. The toolbar combos
' supply the fund type, asset manager, indicator and saved criteria; the condition list becomes a
' JSON request that ws2 posts, and the reply fills a StockGridList drawn on PictureBox1.
' LoadControl builds the combos and the grid. The grid has fixed columns from arrColName plus one
' extra column per condition, and dictIncrease maps the last word of each condition tag to the
' grid column that receives its value. GetWebService clears the grid, sets bIsGetWs False and
' disables the toolbar; the completion handler fills oSymbols, dictSymbols and
' dictPainDataIncrease, AddDataToGrid paints them from row 2 down, and then the flag and toolbar
' are restored. Conditions are stored as text that AppendCondition writes and InitialConditions
' reads back, and colour or font changes repaint only after bLoaded is set.
Imports System.Math
Imports System.Web
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.StockGridView.StockGridList
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.WebServiceAPI
Imports RestSharp
Imports Newtonsoft.Json
Imports TorneRel.Libraries.EncryptCharacter
Imports TorneRel.Windows.Forms.StockChart
Imports System.Web.Services
Imports System.Web.Services.Protocols

Public Class ucFundRanking

    Private WithEvents ws As TorneRel.Libraries.WebService.wsRef.Service = Nothing
    ''' <summary>
    ''' GetWebService posts the JSON built by InitialParameter through this client to
    ''' /GetFundRanking, and ws2_GetDataValueAsyncCompleted turns the reply into rows. The proxy,
    ''' timeout, keep-alive and URL properties below forward their values to it when it exists.
    ''' </summary>
    Private WithEvents ws2 As TorneRel.Libraries.WebServiceAPI.RefAPI = Nothing
    ''' <summary>
    ''' Set only in LoadControl's Finally block, so it becomes True even when a loading step fails.
    ''' Property setters repaint only once it is True. DrawHeadTable and the period parsing in
    ''' InitialConditions run only while it is False.
    ''' </summary>
    Public bLoaded As Boolean = False
    ''' <summary>
    ''' Rows 0 and 1 are header rows: row 0 holds column names, and row 1 holds the condition text
    ''' of the extra columns. Fund data starts at row 2, which is why every data loop here begins at
    ''' 2.
    ''' </summary>
    Public WithEvents oGridlist As TorneRel.Libraries.StockGridView.StockGridList = Nothing
    ''' <summary>
    ''' Funds in the order the server returned them; fund j is painted on grid row j + 2 by
    ''' AddDataToGrid, and SetFontColor relies on the same mapping.
    ''' </summary>
    Private oSymbols As clsSymbols = Nothing
    ''' <summary>
    ''' Keyed by the decoded, trimmed, upper-cased symbol, the same form DataIn and the mouse
    ''' handlers look up. A symbol that appears twice in one reply makes Add throw; parsing stops
    ''' there, but the Finally block still draws the funds already added.
    ''' </summary>
    Public dictSymbols As Dictionary(Of String, clsSymbol)
    ''' <summary>
    ''' True while no request is in flight. GetWebService, the Screener button and the grid mouse
    ''' handlers do nothing while it is False, and the completion handlers set it back to True in
    ''' their Finally blocks.
    ''' </summary>
    Private bIsGetWs As Boolean = True
    Private m_ToolTip As Boolean = True
    Private intMaxPages As Integer = 1
    ''' <summary>
    ''' Reset to 0 in GetWebService's Finally block after every request attempt.
    ''' </summary>
    Private intCurPageIdx As Integer = 0
    Public dictIPO As Dictionary(Of String, Single)
    Public oConditions As clsConditions = Nothing
    Public oDefaultConditions As clsConditions = Nothing
    Public oProfileCondition As clsConditions = Nothing
    ''' <summary>
    ''' Lower bounds that ResizePictureBox applies to the fixed columns, indexed by the same column
    ''' number as arrColWidth.
    ''' </summary>
    Private arrMinColWidth As Double() = New Double(9) {} 'ค่า Min Width ของแต่ละ Column
    Private arrTextColWidth As String() = New String(10) {} 'Text Width ของแต่ละ Column
    Public oIncreaseCondition As clsConditions = Nothing
    ''' <summary>
    ''' Maps the last space-separated word of a condition's Tag to the grid column that shows that
    ''' value. SetSequentNewColumn fills it and MoveGridlist rebuilds it. Response values whose key
    ''' is not in it are dropped, and SetSortHeaderBgColor, DrawRow, DeleteRow and AddDataToGrid
    ''' style exactly the columns listed here.
    ''' </summary>
    Private dictIncrease As New Dictionary(Of String, clsColumnScan)
    Private DisplayReturnColumnName As String = ""
    Private strAssetManagement As String = ""
    ''' <summary>
    ''' Set True after a Screener run that had a profile, category, separator entry or indicator
    ''' selected. On the next open of the condition dialog, the conditions are rebuilt from the
    ''' period list and the dialog reloads them, and then the flag is cleared.
    ''' </summary>
    Public bCheckScreener As Boolean = False
    ''' <summary>
    ''' Keyed by the string form of ConvertToEnumIndicator's result for each display name, so every
    ''' indicator must map to a distinct key or Add throws.
    ''' </summary>
    Public dictIndicators As New Dictionary(Of String, clsIndicator)
    Public Event ItemChange()
    Public Event SendErrorMsg(strMethodName As String, strErrorMsg As String)
    Public Event MouseOverColumn(strColumn As String)
    Public Event MouseLeaveColumn(bTooltimActive As Boolean)
    Public Event Drag(strSymbol As String, oColor As Color)
    Public Event OpenWith(strSymbol As String)
    Public Event DoubleClickColumn(Symbol As String, Row As Integer, Col As Integer)
    Public Event Activated()
    Public Event EnableLoading()
    Public Event Disableloading()
    Public Event StartGetWs(Symbol As String, TypeSymbol As String) 'frmWatchListExtend (it run before GetStockData)
    Public Event LoadComplete(Symbol As String, TypeSymbol As String)
    Public Event AddProfile(oCriteria As clsCriteria)
    Public Event RemoveProfile(oCriteria As clsCriteria)
    Public Event SelectProfileChange(oCriteria As clsCriteria, oFundTypeId As String, oIndicatorId As clsIndicator)
    Private strUrl As String = ""
    Private strKeyAuth As String = ""
    Private bFlash As Boolean = False
    Private bAutoComplete As Boolean = False
    Private bToolTip As Boolean = False
    Private oUpColor As Drawing.Color
    Private oNoChgColor As Drawing.Color
    Private oDownColor As Drawing.Color
    Private oFlashColor As Drawing.Color
    Private oCeilingColor As Drawing.Color
    Private oFloorColor As Drawing.Color
    Private oNormalColor As Drawing.Color
    Private oBgColor As Drawing.Color
    Private oGridColor As Drawing.Color
    Private oHeaderBgColor As Drawing.Color
    Private oFontHeaderColor As Drawing.Color
    Private oSortHeaderBgColor As Drawing.Color
    Private oValueColor As Drawing.Color
    Private strPeriodId As String = "0"
    Private strFundTypeId As String = ""
    Private strFontName As String = ""
    Private intFontSize As Integer = 0
    Private intRows As Integer = 0
    Private oSubHeaderBgColor As Drawing.Color
    ''' <summary>
    ''' Read through DateResult, which reformats it when it parses as a date; GetWebService clears
    ''' it before each request.
    ''' </summary>
    Private strDateResult As String = ""
    Public Property FundTaxAllowance() As Dictionary(Of String, clsFundTaxAllowanceItem)
        Get
            Return dictFundTaxAllowance
        End Get
        Set(ByVal value As Dictionary(Of String, clsFundTaxAllowanceItem))
            dictFundTaxAllowance = value
        End Set
    End Property

    Public Property FundAssetManagement() As Dictionary(Of String, FundBrokerItem)
        Get
            Return dictAssetManagement
        End Get
        Set(ByVal value As Dictionary(Of String, FundBrokerItem))
            dictAssetManagement = value
        End Set
    End Property

    Public Property FundCategoryByAsset() As Dictionary(Of String, Dictionary(Of String, clsFundCategoryItem))
        Get
            Return dictFundCategoryByAsset
        End Get
        Set(ByVal value As Dictionary(Of String, Dictionary(Of String, clsFundCategoryItem)))
            dictFundCategoryByAsset = value
        End Set
    End Property
    ''' <summary>
    ''' Holds the UniqueId of the chosen asset manager, or "" for none. InitialAssetManagement
    ''' preselects the combo entry whose UniqueId matches it ignoring case and surrounding spaces,
    ''' and InitialParameter sends it as FundAssetManagement.
    ''' </summary>
    Public Property AssetManagement() As String
        Get
            Return strAssetManagement
        End Get
        Set(value As String)
            strAssetManagement = value
        End Set
    End Property
    Private strListOfIndustry As String = ""
    Public Property ListOfIndustry() As String
        Get
            Return strListOfIndustry
        End Get
        Set(value As String)
            If strListOfIndustry <> value Then
                strListOfIndustry = value
            End If
        End Set
    End Property

    Public Property ComboBoxProfile() As ToolStripComboBox
        Get
            Return tscmbProfile
        End Get
        Set(value As ToolStripComboBox)
            tscmbProfile = value
        End Set
    End Property
    Private strListOfSector As String = ""
    Public Property ListOfSector() As String
        Get
            Return strListOfSector
        End Get
        Set(value As String)
            If strListOfSector <> value Then
                strListOfSector = value
            End If
        End Set
    End Property

    Private strSector As String = ""
    Public Property Sector() As String
        Get
            Return strSector
        End Get
        Set(value As String)
            If strSector <> value Then
                strSector = value
            End If
        End Set
    End Property

    Private strIndustry As String = ""
    Public Property Industry() As String
        Get
            Return strIndustry
        End Get
        Set(value As String)
            If strIndustry <> value Then
                strIndustry = value
            End If
        End Set
    End Property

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
    ''' A change made after loading also tells the condition dialog, if it has been created, to
    ''' refresh its symbol type. tsbtnScreener_Click first blanks this and then sets it again, so
    ''' one click can trigger that refresh twice.
    ''' </summary>
    Public Property FundTypeId() As String
        Get
            Return strFundTypeId
        End Get
        Set(ByVal value As String)
            If strFundTypeId <> value Then
                strFundTypeId = value
                If bLoaded AndAlso frmConditionSetting IsNot Nothing Then
                    frmConditionSetting.SetSymbolType()
                End If
            End If
        End Set
    End Property
    Private stringDefaultPeriod As String = ""
    ''' <summary>
    ''' Text of period entries separated by ';', each entry being KeyId,ShowSelect,ShowColumn
    ''' separated by ','. For example "A,a1,a2;B,b1,b2" yields periods keyed A and B.
    ''' InitialConditions reads it only before loading and only when dictPeriod is empty.
    ''' </summary>
    Public Property DefaultPeriod() As String
        Get
            Return stringDefaultPeriod
        End Get
        Set(ByVal value As String)
            stringDefaultPeriod = value
        End Set
    End Property
    ''' <summary>
    ''' Name under which SetCriteriaDefault stores the default criteria, and the fallback selection
    ''' in InitialCriteriaProcess when the saved name is not found.
    ''' </summary>
    Private strDefaultProfileName As String = ""
    Public Property DefaultProfileName() As String
        Get
            Return strDefaultProfileName
        End Get
        Set(ByVal value As String)
            strDefaultProfileName = value
        End Set
    End Property
    ''' <summary>
    ''' Serialized condition list: entries end in '|', and each entry holds ';'-separated fields in
    ''' the order AppendCondition writes them. InitialConditions assigns it in its Finally block,
    ''' and tsbtnScreener_Click sets it from a chosen profile or from GetIndicatorList.
    ''' </summary>
    Public Property Condition() As String
        Get
            Return strCondition
        End Get
        Set(ByVal value As String)
            strCondition = value
        End Set
    End Property

    Public Property Criteria() As Dictionary(Of String, clsCriteria)
        Get
            Return dictCriteria
        End Get
        Set(ByVal value As Dictionary(Of String, clsCriteria))
            dictCriteria = value
        End Set
    End Property
    Private strSaveCriteria As String = ""
    ''' <summary>
    ''' "Select Criteria" and "" both mean that no saved criteria is active; SetShowCriteria then
    ''' shows "Unsaved Criteria".
    ''' </summary>
    Public Property SaveCriteria() As String
        Get
            Return strSaveCriteria
        End Get
        Set(ByVal value As String)
            strSaveCriteria = value
        End Set
    End Property

    Private strSaveFundTypeId As String = ""
    ''' <summary>
    ''' The value sent as FundType. For a header category or header tax entry, it holds the member
    ''' ids or descriptions joined with ", ", while FundTypeId holds the header's own text.
    ''' </summary>
    Public Property SaveFundTypeId() As String
        Get
            Return strSaveFundTypeId
        End Get
        Set(ByVal value As String)
            strSaveFundTypeId = value
        End Set
    End Property
    Private strSavePeriodId As String = ""
    Public Property SavePeriodId() As String
        Get
            Return strSavePeriodId
        End Get
        Set(ByVal value As String)
            strSavePeriodId = value
        End Set
    End Property

    Private strCondition As String = ""

    ''' <summary>
    ''' Text that IsDate accepts is returned as two-digit day/month/year, and anything else is
    ''' returned unchanged. Parsing follows the current culture, so the same stored text can convert
    ''' differently on another machine.
    ''' </summary>
    Public Property DateResult() As String
        Get
            If (IsDate(strDateResult)) Then
                Return CDate(strDateResult).ToString("dd/MM/yy")
            Else
                Return strDateResult
            End If
        End Get
        Set(ByVal value As String)
            strDateResult = value
        End Set
    End Property

    ''' <summary>
    ''' A change after loading restyles the extra header rows and the sort-header colours, then
    ''' repaints. Before loading, the new colour is only stored and is applied when LoadControl
    ''' formats the header.
    ''' </summary>
    Public Property SubHeaderBgColor() As System.Drawing.Color
        Get
            Return oSubHeaderBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oSubHeaderBgColor <> value Then
                oSubHeaderBgColor = value
                If bLoaded Then
                    SetHeadTableFormat()
                    SetSortHeaderBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property Rows() As Integer
        Get
            Return intRows
        End Get
        Set(ByVal value As Integer)
            If intRows <> value Then
                intRows = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The font is applied to the grid, and then the fixed columns are re-proportioned before the
    ''' repaint, because text measurement and the minimum widths depend on the font.
    ''' </summary>
    Public Property FontName() As String
        Get
            Return strFontName
        End Get
        Set(ByVal value As String)
            If strFontName <> value Then
                strFontName = value
                If bLoaded Then
                    SetFont()
                    ResizePictureBox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return intFontSize
        End Get
        Set(ByVal value As Integer)
            If intFontSize <> value Then
                intFontSize = value
                If bLoaded Then
                    SetFont()
                    ResizePictureBox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property


    Public Property PeriodId() As String
        Get
            Return strPeriodId
        End Get
        Set(ByVal value As String)
            If strPeriodId <> value Then
                strPeriodId = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes the profile combo of frmConditionSetting, which exists only after
    ''' SetFormSetting or the condition button has created it. Before that, both accessors fail on a
    ''' null reference.
    ''' </summary>
    Public Property ComboboxDealProfile() As ComboBox
        Get
            Return frmConditionSetting.cmbProfile
        End Get
        Set(ByVal value As ComboBox)
            frmConditionSetting.cmbProfile = value
        End Set
    End Property


    Public Property ComboBoxFundType() As ToolStripComboBox
        Get
            Return tscmbFund
        End Get
        Set(ByVal value As ToolStripComboBox)
            tscmbFund = value
        End Set
    End Property
    Public Property ComboBoxAssetManagement() As ToolStripComboBox
        Get
            Return cmbAssetMenagement
        End Get
        Set(ByVal value As ToolStripComboBox)
            cmbAssetMenagement = value
        End Set
    End Property
    Public Property ComboBoxPeriod() As ToolStripComboBox
        Get
            Return tscmbIndicator
        End Get
        Set(ByVal value As ToolStripComboBox)
            tscmbIndicator = value
        End Set
    End Property
    ''' <summary>
    ''' After loading, SetValueColor re-colours every extra indicator cell of every data row with
    ''' this colour.
    ''' </summary>
    Public Property ValueColor() As Drawing.Color
        Get
            Return oValueColor
        End Get
        Set(ByVal value As Drawing.Color)
            If oValueColor <> value Then
                oValueColor = value
                If bLoaded Then
                    SetValueColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' After loading, SetSortHeaderBgColor re-applies the header colours. Only columns whose
    ''' condition draws a sort arrow use this colour.
    ''' </summary>
    Public Property SortHeaderBgColor() As Drawing.Color
        Get
            Return oSortHeaderBgColor
        End Get
        Set(ByVal value As Drawing.Color)
            If oSortHeaderBgColor <> value Then
                oSortHeaderBgColor = value
                If bLoaded Then
                    SetSortHeaderBgColor()
                End If
            End If
        End Set
    End Property

    Public Property FontHeaderColor() As Drawing.Color
        Get
            Return oFontHeaderColor
        End Get
        Set(ByVal value As Drawing.Color)
            If oFontHeaderColor <> value Then
                oFontHeaderColor = value
                If bLoaded Then
                    SetHeadTableFormat()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property HeaderBgColor() As Drawing.Color
        Get
            Return oHeaderBgColor
        End Get
        Set(ByVal value As Drawing.Color)
            If oHeaderBgColor <> value Then
                oHeaderBgColor = value
                If bLoaded Then
                    SetHeadTableFormat()
                    SetSortHeaderBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property GridColor() As Drawing.Color
        Get
            Return oGridColor
        End Get
        Set(ByVal value As Drawing.Color)
            If oGridColor <> value Then
                oGridColor = value
                If bLoaded Then
                    SetGridColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property BgColor() As Drawing.Color
        Get
            Return oBgColor
        End Get
        Set(ByVal value As Drawing.Color)
            If oBgColor <> value Then
                oBgColor = value
                If bLoaded Then
                    SetBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FloorColor() As Drawing.Color
        Get
            Return oFloorColor
        End Get
        Set(ByVal value As Drawing.Color)
            If oFloorColor <> value Then
                oFloorColor = value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property CeilingColor() As Drawing.Color
        Get
            Return oCeilingColor
        End Get
        Set(ByVal value As Drawing.Color)
            If oCeilingColor <> value Then
                oCeilingColor = value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Forwarded to the grid as soon as the grid exists, without waiting for bLoaded as the other
    ''' colour setters do.
    ''' </summary>
    Public Property FlashColor() As Drawing.Color
        Get
            Return oFlashColor
        End Get
        Set(ByVal value As Drawing.Color)
            If oFlashColor <> value Then
                oFlashColor = value
                If oGridlist IsNot Nothing Then
                    oGridlist.FlashColor = oFlashColor
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' UpColor, DownColor and NoChgColor feed GetCompareColor, AddDataToGrid and DataIn. A change
    ''' after loading re-colours the NAV, change and return cells through SetFontColor.
    ''' </summary>
    Public Property DownColor() As Drawing.Color
        Get
            Return oDownColor
        End Get
        Set(ByVal value As Drawing.Color)
            If oDownColor <> value Then
                oDownColor = value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property
    Public Property NoChgColor() As Drawing.Color
        Get
            Return oNoChgColor
        End Get
        Set(ByVal value As Drawing.Color)
            If oNoChgColor <> value Then
                oNoChgColor = value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property
    Public Property ToolStripTopMenu() As ToolStrip
        Get
            Return tsTopMenu
        End Get
        Set(value As ToolStrip)
            tsTopMenu = value
        End Set
    End Property
    Public Property UpColor() As Drawing.Color
        Get
            Return oUpColor
        End Get
        Set(ByVal value As Drawing.Color)
            If oUpColor <> value Then
                oUpColor = value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property


    Public Property ToolTip() As Boolean
        Get
            Return bToolTip
        End Get
        Set(ByVal value As Boolean)
            If bToolTip <> value Then
                bToolTip = value
            End If
        End Set
    End Property

    Public Property AutoComplete() As Boolean
        Get
            Return bAutoComplete
        End Get
        Set(ByVal value As Boolean)
            If bAutoComplete <> value Then
                bAutoComplete = value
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

    Public Property PictureBox() As PictureBox
        Get
            Return PictureBox1
        End Get
        Set(value As PictureBox)
            PictureBox1 = value
        End Set
    End Property

    ''' <summary>
    ''' The value is not kept in a field, so only the clients that exist when it is set receive it.
    ''' The same holds for the timeout, keep-alive, SOAP and HTTP version setters below.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(value As System.Net.WebProxy)
            If ws IsNot Nothing Then
                ws.Proxy = value
            End If
            If ws2 IsNot Nothing Then
                ws2.Proxy = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(value As Integer)
            If ws IsNot Nothing Then
                ws.Timeout = value
            End If
            If ws2 IsNot Nothing Then
                ws2.Timeout = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(value As Boolean)
            If ws IsNot Nothing Then
                ws.MyKeepAlive = value
            End If
            If ws2 IsNot Nothing Then
                ws2.KeepAlive = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only applied to ws, since only that client is given a SOAP version here.
    ''' </summary>
    Public WriteOnly Property SetMySoapVersion() As SoapProtocolVersion
        Set(value As SoapProtocolVersion)
            If ws IsNot Nothing Then
                ws.SoapVersion = value
            End If
        End Set
    End Property
    Public WriteOnly Property SetMyHttpVersion() As System.Version
        Set(value As System.Version)
            If ws IsNot Nothing Then
                ws.MyHttpVersion = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' One URL is shared by both clients; a new value is pushed to each client that exists and is
    ''' ignored when unchanged.
    ''' </summary>
    Public Property Url() As String
        Get
            Return strUrl
        End Get
        Set(ByVal value As String)
            If strUrl <> value Then
                strUrl = value
                If ws IsNot Nothing Then
                    ws.Url = strUrl
                End If
                If ws2 IsNot Nothing Then
                    ws2.Url = strUrl
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Colour for the "No Matched." row, the risk-level column and a dividend shown as "-".
    ''' </summary>
    Public Property NormalColor() As Drawing.Color
        Get
            Return oNormalColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oNormalColor <> value Then
                oNormalColor = value
            End If
        End Set
    End Property

    Private strIndicatorId As String = "0"
    ''' <summary>
    ''' Text form of an enumIndicator value, where "0" or "" means no indicator. tsbtnScreener_Click
    ''' compares the old and new values to decide whether the conditions are re-read from Condition
    ''' or rebuilt from the period list.
    ''' </summary>
    Public Property IndicatorId() As String
        Get
            Return strIndicatorId
        End Get
        Set(ByVal value As String)
            If strIndicatorId <> value Then
                strIndicatorId = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Re-colours the indicator area, which starts at column arrColName.Length, the first column
    ''' after the fixed ones. Both loops use inclusive upper bounds equal to the grid's Rows and
    ''' Cols counts.
    ''' </summary>
    Private Sub SetValueColor()
        Dim i As Integer
        Dim j As Integer
        Try
            ' Row 2 is the first data row; header rows 0 and 1 keep their header colours.
            For i = 2 To oGridlist.Rows
                For j = arrColName.Length To oGridlist.Cols
                    RefreshFontColor(i, j, oValueColor)
                Next
            Next
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Three-way colour pick. With compare 1.00, an input of 1.05 gives UpColor, 0.95 gives
    ''' DownColor and 1.00 gives NoChgColor. SetFontColor passes 0 as the compare value to colour a
    ''' signed change.
    ''' </summary>
    Public Function GetCompareColor(ByVal dblCompareValue As Double, ByVal dblInputValue As Double) As Drawing.Color
        Dim oRetColor As New Drawing.Color
        Try
            If (dblInputValue < dblCompareValue) Then
                oRetColor = oDownColor
            Else
                If (dblInputValue > dblCompareValue) Then
                    oRetColor = oUpColor
                Else
                    oRetColor = oNoChgColor
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
        Return oRetColor
    End Function
    ''' <summary>
    ''' Writes and redraws one cell only when the text differs, so repeated refreshes with the same
    ''' value cost no drawing.
    ''' </summary>
    Private Sub RefreshTextMatrix(ByVal Row As Integer, ByVal Col As Integer, ByVal Value As String)
        Try
            If oGridlist.TextMatrix(Row, Col) <> Value Then
                oGridlist.TextMatrix(Row, Col) = Value
                oGridlist.DrawCell(Row, Col)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same write-if-changed rule as RefreshTextMatrix, applied to the cell's text colour.
    ''' </summary>
    Private Sub RefreshFontColor(ByVal Row As Integer, ByVal Col As Integer, ByVal Color As System.Drawing.Color)
        Try
            If oGridlist.ForeColorMatrix(Row, Col) <> Color Then
                oGridlist.ForeColorMatrix(Row, Col) = Color
                oGridlist.DrawCell(Row, Col)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub RefreshBgColor(ByVal Row As Integer, ByVal Col As Integer, ByVal Color As System.Drawing.Color)
        Try
            If oGridlist.BackColorMatrix(Row, Col) <> Color Then
                oGridlist.BackColorMatrix(Row, Col) = Color
                oGridlist.DrawCell(Row, Col)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Re-applies the up, down and unchanged colours from the stored fund values without re-reading
    ''' the server, so a colour change shows on existing rows.
    ''' </summary>
    Private Sub SetFontColor()
        Dim iRow As Integer
        Dim oColor As System.Drawing.Color
        Dim oSymbol As clsSymbol
        Dim i As Integer
        Try
            If oSymbols IsNot Nothing Then
                ' Fund i sits on grid row i + 2, matching the row order AddDataToGrid uses.
                iRow = 2
                oSymbol = Nothing
                oColor = New System.Drawing.Color
                For i = 0 To oSymbols.Symbols.Count - 1
                    If (i < oSymbols.Symbols.Count) Then
                        oSymbol = oSymbols.Symbols(i)
                        With oSymbol
                            ' Columns 1 and 2 share the NAV-versus-previous-NAV colour. For
                            ' example, PreNav 10.50 and Nav 10.20 give DownColor; column 3 follows
                            ' the sign of chg and column 4 the sign of ReturnPerCent.
                            oColor = GetCompareColor(.PreNav, .Nav)
                            RefreshFontColor(iRow, 1, oColor)
                            RefreshFontColor(iRow, 2, oColor)
                            RefreshFontColor(iRow, 3, GetCompareColor(0, .chg))
                            RefreshFontColor(iRow, 4, GetCompareColor(0, .ReturnPerCent))
                            iRow += 1
                        End With
                    End If
                Next
                ' With no funds, row 2 holds the merged "No Matched." cell, which is recoloured
                ' here.
                If dictSymbols.Count = 0 Then
                    RefreshFontColor(2, 1, oNoChgColor) 'No Data
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub SetBgColor()
        Try
            PictureBox1.BackColor = oBgColor
            oGridlist.BackColor = oBgColor
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sizes fixed columns 1 to arrColName.Length - 1 as a percentage of the picture box width,
    ''' with a floor from arrMinColWidth; the extra indicator columns keep their measured widths. It
    ''' does nothing before loading.
    ''' </summary>
    Private Sub ResizePictureBox()
        Dim dblColWidth As Double = 0
        Dim i As Integer
        Try
            If bLoaded Then
                dblColWidth = 0
                For i = 1 To arrColName.Length - 1
                    ' Math.Round rounds halves to the even neighbour. For example, arrColWidth 2.5
                    ' on a 500-pixel box gives 12.5, which becomes 12, while 15 on 800 pixels
                    ' gives 120.
                    dblColWidth = Round((arrColWidth(i) * PictureBox1.Width) / 100)

                    If dblColWidth < arrMinColWidth(i) Then
                        dblColWidth = arrMinColWidth(i)
                    End If
                    oGridlist.ColumnWidth(i) = dblColWidth
                Next
            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses the header colours of each extra column from its row-1 condition text and its sort
    ''' arrow. Run it after row 1 and DrawPolygon have been set (SetHeaderCondition), or it colours
    ''' from stale header text.
    ''' </summary>
    Private Sub SetSortHeaderBgColor()
        Dim bAddCase As Boolean = True
        Dim oColumnScan As clsColumnScan = Nothing
        Dim strTemp As String = ""
        Try
            For Each oColumnScan In dictIncrease.Values
                ' The column is found by its row-0 name. A shown column with real condition text
                ' and a sort arrow gets the sort colour in row 0 and the sub-header colour in row
                ' 1.
                If oColumnScan.ShowCol AndAlso oGridlist.TextMatrix(1, oColumnScan.IdxCol) <> "" AndAlso oGridlist.TextMatrix(1, oColumnScan.IdxCol).ToLower.Trim <> "none" AndAlso oGridlist.GetColumnByName(oGridlist.TextMatrix(0, oColumnScan.IdxCol)).DrawPolygon Then
                    RefreshBgColor(0, oColumnScan.IdxCol, SortHeaderBgColor)
                    RefreshBgColor(1, oColumnScan.IdxCol, SubHeaderBgColor)
                ElseIf oColumnScan.ShowCol AndAlso oGridlist.TextMatrix(1, oColumnScan.IdxCol) <> "" AndAlso oGridlist.TextMatrix(1, oColumnScan.IdxCol).ToLower.Trim = "none" Then
                    RefreshBgColor(0, oColumnScan.IdxCol, HeaderBgColor)
                    RefreshBgColor(1, oColumnScan.IdxCol, HeaderBgColor)
                Else
                    RefreshBgColor(0, oColumnScan.IdxCol, HeaderBgColor)
                    RefreshBgColor(1, oColumnScan.IdxCol, SubHeaderBgColor)
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' First sets whole-column header styling for the fixed columns, then styles rows 0 and 1 of
    ''' each extra column cell by cell. The cell-by-cell styling is needed because those columns mix
    ''' header cells with data cells.
    ''' </summary>
    Private Sub SetHeadTableFormat()
        Dim strText As String = ""
        Dim i As Integer
        Dim oColumnScan As clsColumnScan
        Try
            oGridlist.PolygonColor = oFontHeaderColor
            For i = 1 To UBound(arrColName)
                oGridlist.GetColumnByName(arrColName(i)).BackColorMatrix = oHeaderBgColor
                oGridlist.GetColumnByName(arrColName(i)).FontBoldMatrix = True
                oGridlist.GetColumnByName(arrColName(i)).FontAlign = TextAlign.alignCenterCenter
                oGridlist.GetColumnByName(arrColName(i)).ForeColorMatrix = oFontHeaderColor
            Next
            ' Row 1 of the extra columns gets colours only; its bold font and centring are set in
            ' DrawHeadTable, DrawRow and DeleteRow.
            For Each oColumnScan In dictIncrease.Values
                oGridlist.BackColorMatrix(0, oColumnScan.IdxCol) = oHeaderBgColor
                oGridlist.FontBoldMatrix(0, oColumnScan.IdxCol) = True
                oGridlist.TextAlignMatrix(0, oColumnScan.IdxCol) = TextAlign.alignCenterCenter
                oGridlist.ForeColorMatrix(0, oColumnScan.IdxCol) = oFontHeaderColor
                oGridlist.BackColorMatrix(1, oColumnScan.IdxCol) = oHeaderBgColor
                oGridlist.ForeColorMatrix(1, oColumnScan.IdxCol) = oFontHeaderColor
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Row selection is switched off here as well, because clicks on the grid are handled by the
    ''' picture box mouse handlers.
    ''' </summary>
    Private Sub SetGridColor()
        Try
            oGridlist.CanSelectionRow = False
            oGridlist.BorderColor = oGridColor
            oGridlist.Border = True
            oGridlist.ColumnBorderColor = oGridColor
            oGridlist.ColumnBorder = True
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub SetFont()
        Try
            oGridlist.FontName = strFontName
            oGridlist.FontSize = intFontSize
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds Rows empty, pre-formatted data rows; with Rows 20, rows 2 to 21 are created.
    ''' DrawRowForNoMatched calls it after DeleteRow so the grid shows blank lines while a request
    ''' runs.
    ''' </summary>
    Private Sub DrawRow()
        Dim iRow As Integer
        Dim iCol As Integer
        Dim oColumnScan As clsColumnScan
        Try
            ' The condition-text cells in header row 1 of every extra column are bold and centred.
            For iCol = arrColName.Length To oGridlist.Columns.Count
                oGridlist.TextAlignMatrix(1, iCol) = TextAlign.alignCenterCenter
                oGridlist.FontBoldMatrix(1, iCol) = True
            Next

            ' The upper bound is Rows + 1 because data starts at row 2.
            For iRow = 2 To Rows + 1
                oGridlist.AddItem("")
                'Rank Row
                oGridlist.FormatStringMatrix(iRow, 1) = ""                      'Rank
                oGridlist.TextAlignMatrix(iRow, 1) = TextAlign.alignLeftCenter 'Rank

                'Symbol Row
                oGridlist.TextAlignMatrix(iRow, 2) = TextAlign.alignRightCenter 'Symbol
                oGridlist.TextUnderlineMatrix(iRow, 2) = True                   'Symbol
                oGridlist.FormatStringMatrix(iRow, 2) = "#,##0.0000"            'Symbol

                'NAV Row
                oGridlist.TextAlignMatrix(iRow, 3) = TextAlign.alignRightCenter 'NAV
                oGridlist.FormatStringMatrix(iRow, 3) = "#,##0.0000"            'NAV
                oGridlist.TextUnderlineMatrix(iRow, 3) = True                   'NAV

                For Each oColumnScan In dictIncrease.Values
                    If oColumnScan.Permission = enumPermission.Useable Then
                        oGridlist.TextAlignMatrix(iRow, oColumnScan.IdxCol) = TextAlign.alignRightCenter
                    End If
                Next
            Next

        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Pixel width needed for a header caption in the control's current font. The measured text
    ''' width gets 120 extra pixels for "Symbol" and 60 for any other caption. For example, a
    ''' caption measuring 50 pixels gets 110.
    ''' </summary>
    Private Function GetWidthColumnByString(ByVal InputWidth As String) As Decimal
        Dim oRetWidth As Decimal = 0
        Dim oFont As System.Drawing.Font = Nothing
        Dim oSizeF As New System.Drawing.SizeF

        Try
            ' The font uses FontName and FontSize. A FontSize of 0 makes the Font constructor
            ' throw, the handler reports it and the method returns 0.
            oFont = New System.Drawing.Font(FontName, FontSize)
            oSizeF = New System.Drawing.SizeF
            oSizeF = System.Windows.Forms.TextRenderer.MeasureText(InputWidth, oFont)
            If InputWidth = "Symbol" Then
                oRetWidth = oSizeF.Width + 120
            Else
                oRetWidth = oSizeF.Width + 60 'Padding 30 + Sortcaret 30
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        Finally
            ' Disposed in Finally so the GDI font is released even when measuring fails.
            If oFont IsNot Nothing Then
                oFont.Dispose()
            End If
        End Try
        Return oRetWidth

    End Function

    ''' <summary>
    ''' Builds the column layout once, before loading. The fixed columns come from arrColName
    ''' starting at index 1, and the extra columns come from oConditions. The order matters: all
    ''' columns must exist before rows are merged and before SetSequentNewColumn sets widths by
    ''' column index.
    ''' </summary>
    Private Sub DrawHeadTable()
        Dim i As Integer
        Dim j As Integer
        Dim dblTextColWidth As Decimal = 0

        Try
            ' Runs only on the first load; later header changes go through DeleteRow, MoveGridlist
            ' and SetHeaderCondition instead.
            If Not bLoaded AndAlso oGridlist IsNot Nothing Then
                dblTextColWidth = 0
                For i = 1 To UBound(arrColName)
                    oGridlist.AddColumn(arrColName(i), Round((arrColWidth(i) * PictureBox1.Width) / 100))
                    dblTextColWidth = GetWidthColumnByString(arrColName(i))
                    ' Only fixed columns 1 and 3 are set up for ascending and descending sorting;
                    ' the others take no sort type.
                    If i = 1 OrElse i = 3 Then
                        oGridlist.InitialEditColumn(arrColName(i), dblTextColWidth, TypeColumnSort.AscDsc)
                    Else
                        oGridlist.InitialEditColumn(arrColName(i), dblTextColWidth, TypeColumnSort.None)
                    End If
                Next
                ' Adds one column per condition after the fixed ones.
                DrawHeadTable_New()
                MergeRowAndColumn()
                ' Attaching the picture box gives the grid its drawing surface; the scrolling,
                ' header and border settings that follow apply to that surface.
                oGridlist.PictureBox = PictureBox1
                oGridlist.AutoScrollBar = True
                oGridlist.SortStartRow = 1
                oGridlist.ColumnHeaderVisible = True
                oGridlist.ColumnBorder3D = Border3DStyle.RaisedOuter
                oGridlist.CanResizeColumn = True
                oGridlist.CanSortByColumn = False
                oGridlist.CanSwapColumn = False

                'Validate  Column ตัวเพิ่ม
                For j = arrColName.Length To oGridlist.Columns.Count
                    ' The loop runs from the first extra column to the grid's column count,
                    ' inclusive.
                    oGridlist.TextAlignMatrix(1, j) = TextAlign.alignCenterCenter
                    oGridlist.FontBoldMatrix(1, j) = True
                Next
                ' Needs the extra columns added by DrawHeadTable_New, because it sets their widths
                ' and header text by index.
                SetSequentNewColumn()
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one column per condition, named by its strDisplay text and as wide as that caption
    ''' measures. Display names need to be unique, because GetColumnByName later finds columns by
    ''' that text.
    ''' </summary>
    Private Sub DrawHeadTable_New()
        Dim dblColWidth As Decimal = 0
        Dim oCondition As clsCondition
        Try
            For Each oCondition In oConditions.Conditions
                dblColWidth = GetWidthColumnByString(oCondition.strDisplay)
                oGridlist.AddColumn(oCondition.strDisplay, dblColWidth)
                oGridlist.InitialEditColumn(oCondition.strDisplay, dblColWidth, TypeColumnSort.None)
            Next
            Exit Sub
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the first item row and fixes the fixed columns so they cannot be swapped or sorted.
    ''' Each fixed column's row-0 header is merged across two rows.
    ''' </summary>
    Private Sub MergeRowAndColumn()
        Dim i As Integer = 0
        Try
            oGridlist.AddItem("") 'Rank
            For i = 1 To UBound(arrColName)
                oGridlist.GetColumnByName(arrColName(i)).CanSwapColumn = False
                oGridlist.GetColumnByName(arrColName(i)).CanSort = False
                Select Case i
                    Case 1 To UBound(arrColName)
                        ' A merge of 2 lets a fixed column's caption cover both header rows, while
                        ' extra columns keep row 1 free for their condition text.
                        oGridlist.MergeRowMatrix(0, i) = 2
                End Select
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills only the first three entries (0 to 2) of the 11-entry array.
    ''' </summary>
    Private Sub SetTextColWidth()
        Try
            arrTextColWidth(0) = ""
            arrTextColWidth(1) = "Symbol"
            arrTextColWidth(2) = "0,000.0000"

        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Gives each condition a dictIncrease entry whose column is Seq + arrColName.Length. Hidden or
    ''' unusable conditions keep their column but have it hidden.
    ''' </summary>
    Private Sub SetSequentNewColumn()
        Dim oCondition As clsCondition
        Dim oColumnScan As clsColumnScan = Nothing
        Dim intNewIdxCol As Integer = arrColName.Length
        Dim dGetWidth As Decimal = 0
        Try
            For Each oCondition In oConditions.Conditions
                oColumnScan = New clsColumnScan
                oColumnScan.NameCol = oCondition.strDisplay
                ' Worked case: if arrColName has 7 entries, Seq 0 maps to column 7 and Seq 2 to
                ' column 9, right after the last fixed column.
                oColumnScan.IdxCol = CInt(oCondition.Seq) + intNewIdxCol
                oColumnScan.ShowCol = oCondition.Display
                oColumnScan.Permission = oCondition.Permission
                ' The key is the Tag's last space-separated word; for example, "Return (%) P1"
                ' gives "P1". Two conditions ending in the same word make Add throw, which stops
                ' the loop and skips the width pass below.
                dictIncrease.Add(oCondition.Tag.Split(CChar(" ")).Last, oColumnScan)
            Next


            'Column Width of New Column
            For Each oColumnScan In dictIncrease.Values
                dGetWidth = GetWidthColumnByString(oColumnScan.NameCol)
                oGridlist.ColumnWidth(oColumnScan.IdxCol) = dGetWidth
                oGridlist.TextMatrix(0, oColumnScan.IdxCol) = oColumnScan.NameCol
                ' A column stays visible only when the condition is displayed and its permission
                ' is Useable.
                If Not oColumnScan.ShowCol OrElse oColumnScan.Permission <> enumPermission.Useable Then
                    oGridlist.GetColumnByName(oColumnScan.NameCol).Visible = False
                End If
            Next
            'End Column Width of New Column

        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs its setup once: combos first, then colours, grid lines and fonts, then the header
    ''' layout, and finally the first request. GetWebService is called while bLoaded is still False,
    ''' so it only builds parameters and sends, without the repaint steps it does after loading.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If Not bLoaded Then
                tslbshowrow.Text = ""
                ' Both combos are filled before the first request, because InitialParameter reads
                ' AssetManagement and IndicatorId, which these steps select.
                InitialAssetManagement()
                InitialIndicatorProcess()
                SetBgColor()
                SetGridColor()
                SetTextColWidth()
                SetFont()
                DrawHeadTable()
                SetHeadTableFormat()
                GetWebService()
            End If

        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        Finally
            ' Set in Finally so later calls skip setup even if a step threw; the repaint that
            ' follows shows whatever was built.
            bLoaded = True
            PictureBox1.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Creates both web clients, the grid model and every collection before any property or
    ''' LoadControl runs, so later code can use them without null checks. It also stores itself in
    ''' mdlMain.RefMainApp.
    ''' </summary>
    Public Sub New()
        Try
            ' This call is required by the designer.
            InitializeComponent()
            mdlMain.RefMainApp = Me

            ' Created here so that the proxy, timeout and URL setters find the clients in place.
            ws = New TorneRel.Libraries.WebService.wsRef.Service
            ws2 = New TorneRel.Libraries.WebServiceAPI.RefAPI
            oGridlist = New TorneRel.Libraries.StockGridView.StockGridList

            oSymbols = New clsSymbols
            dictSymbols = New Dictionary(Of String, clsSymbol)
            dictIPO = New Dictionary(Of String, Single)

            oConditions = New clsConditions
            oDefaultConditions = New clsConditions
            oIncreaseCondition = New clsConditions
            oProfileCondition = New clsConditions

        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Replays, in order, the profile changes queued while the condition dialog was open. ADD and
    ''' REPLACE both raise AddProfile, and REMOVE raises RemoveProfile. The queue is then cleared so
    ''' nothing is replayed twice.
    ''' </summary>
    Private Sub ReplayToDoAction()
        Dim oTempConditions As List(Of clsTemp) = Nothing
        Dim oTemp As clsTemp
        Try
            If frmConditionSetting IsNot Nothing Then
                oTempConditions = Nothing
                oTempConditions = frmConditionSetting.Temp
                ' If the dialog's Temp list is Nothing, this line throws and the handler reports
                ' it; the queue is then neither replayed nor cleared.
                If oTempConditions.Count > 0 Then
                    For Each oTemp In oTempConditions
                        Select Case oTemp.Action
                            Case enumAction.ADD, enumAction.REPLACE
                                RaiseEvent AddProfile(oTemp.Criteria)
                            Case enumAction.REMOVE
                                RaiseEvent RemoveProfile(oTemp.Criteria)
                        End Select
                    Next
                End If
                frmConditionSetting.Temp.Clear()
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Reads the optional 14th condition field. "YES", "Y" and "1" map to Yes after trimming and
    ''' ignoring case; anything else, including Nothing or "", maps to No.
    ''' </summary>
    Public Function ConvertStringToHideCol(ByVal strRet As String) As enumHideCol
        Dim oRet As enumHideCol = enumHideCol.Yes
        If strRet Is Nothing Then strRet = ""
        strRet = strRet.Trim.ToUpper
        Select Case strRet
            Case "YES", "Y", "1"
                oRet = enumHideCol.Yes
            Case Else
                oRet = enumHideCol.No
        End Select
        Return oRet
    End Function

    ''' <summary>
    ''' Same accepted spellings as ConvertStringToHideCol; Nothing, blank or any other text gives
    ''' False.
    ''' </summary>
    Public Function ConvertStringToDisplay(ByVal strRet As String) As Boolean
        Dim oRet As Boolean = True
        If strRet Is Nothing Then strRet = ""
        strRet = strRet.Trim.ToUpper
        Select Case strRet
            Case "YES", "Y", "1"
                oRet = True
            Case Else
                oRet = False
        End Select
        Return oRet
    End Function

    ''' <summary>
    ''' Nothing, empty or whitespace gives 0. Other text is converted by Visual Basic's implicit
    ''' string-to-Double conversion in the current culture, so "12.5" gives 12.5, and text that is
    ''' not a number throws to the caller.
    ''' </summary>
    Public Function ConvertStringToDouble(ByVal strRet As String) As Double
        Dim oRet As Double = 0
        If Not String.IsNullOrWhiteSpace(strRet) Then
            oRet = strRet
        End If
        Return oRet
    End Function

    ''' <summary>One condition in the field order InitialConditions parses, ending in "|".</summary>
    Friend Sub AppendCondition(ByVal sb As System.Text.StringBuilder, ByVal Seq As String, ByVal oCondition As clsCondition)
        ' Seq is the first field because Sequent and Sort read it to reject duplicates and to
        ' order the list.
        sb.Append(Seq)
        sb.Append(";"c).Append(oCondition.Tag)
        ' Enums are written as their integer values so InitialConditions can turn them back with
        ' CInt. Booleans are written through GetFlagByBoolean and read back by GetBooleanByString.
        ' Text containing ';' or '|' would shift the fields when read back.
        sb.Append(";"c).Append(CInt(oCondition.Comparision))
        sb.Append(";"c).Append(oCondition.Value1)
        sb.Append(";"c).Append(oCondition.Value2)
        sb.Append(";"c).Append(CInt(oCondition.SortType))
        sb.Append(";"c).Append(GetFlagByBoolean(oCondition.Display))
        sb.Append(";"c).Append(CInt(oCondition.Permission))
        sb.Append(";"c).Append(CInt(oCondition.ControlType))
        sb.Append(";"c).Append(GetFlagByBoolean(oCondition.Sortable))
        sb.Append(";"c).Append(oCondition.ConditionList)
        sb.Append(";"c).Append(oCondition.ValueList)
        sb.Append(";"c).Append(oCondition.strDisplay)
        sb.Append(";"c).Append(GetHideColToString(oCondition.HideCol))
        ' Each entry ends in '|'. Splitting on '|' therefore leaves an empty last piece, which
        ' InitialConditions skips.
        sb.Append("|"c)
    End Sub

    ''' <summary>
    ''' The inverse of ConvertStringToHideCol: No is written as "N", and every other value, Yes
    ''' included, as "Y", which reads back as Yes.
    ''' </summary>
    Public Function GetHideColToString(ByVal oRet As enumHideCol) As String
        Dim strRet As String = "Y"
        Select Case oRet
            Case enumHideCol.No
                strRet = "N"
            Case Else
                strRet = "Y"
        End Select
        Return strRet
    End Function
    ''' <summary>
    ''' Replaces oConditions in one of two ways. With flash True, it builds one ordering condition
    ''' per period in dictPeriod. Otherwise it parses strConditions in AppendCondition's format. In
    ''' both cases the list is then sorted with Sort, and Condition is set to strConditions even if
    ''' parsing failed.
    ''' </summary>
    Public Sub InitialConditions(ByVal strConditions As String, Optional ByVal flash As Boolean = False)

        Dim arrData() As String
        Dim arrConditions() As String

        Dim oPeriod As clsPeriods
        Dim oConPeriod As clsCondition
        Dim strPeroid As String = ""
        Dim strShowName As String = ""
        Dim i As Integer = 0

        Dim oCondition As clsCondition
        Dim strCondition As String
        Dim arrCondition As String()
        Dim arrValueCondition As String()
        Dim strData As String
        Dim j As Integer
        Dim oConditionNew As clsCondition

        Try
            ' dictPeriod is filled from DefaultPeriod only before loading and only when it is
            ' empty, so later calls keep the existing periods.
            If Not bLoaded AndAlso oGridlist IsNot Nothing Then
                If dictPeriod Is Nothing OrElse dictPeriod.Count <= 0 Then
                    If DefaultPeriod <> "" Then
                        For Each strPeroid In DefaultPeriod.Split(CChar(";"))
                            ' Each entry needs three comma-separated fields. A shorter entry
                            ' throws here, which ends the parse and skips the condition building
                            ' below.
                            arrData = strPeroid.Split(CChar(","))
                            oPeriod = New clsPeriods
                            oPeriod.KeyId = arrData(0).Trim
                            oPeriod.ShowSelect = arrData(1).Trim
                            oPeriod.ShowColumn = arrData(2).Trim
                            dictPeriod.Add(oPeriod.KeyId, oPeriod)
                        Next
                    End If
                End If
            End If

            ' Flash mode ignores strConditions, and the Finally block still stores that string in
            ' Condition; tsbtnScreener_Click replaces it with GetIndicatorList afterwards.
            If flash Then
                oConditions.Conditions.Clear()
                strShowName = "Return (%)"
                i = 0
                Dim indicator As Integer = 0

                ' The column name is the selected indicator's text when one is chosen, otherwise
                ' "Return (%)". With an indicator chosen, the first two periods are marked HideCol
                ' No.
                If TypeOf tscmbIndicator.SelectedItem Is clsIndicator Then
                    strShowName = tscmbIndicator.SelectedItem.ToString
                    indicator = 2
                End If


                ' Seq numbers follow dictPeriod's key order from 0. For periods A, B and C with
                ' indicator X, the conditions are "X A", "X B" and "X C" with Seq 0, 1 and 2.
                For Each strPeroid In dictPeriod.Keys
                    oConPeriod = New clsCondition
                    With oConPeriod
                        .Seq = i
                        .Tag = strShowName & " " & strPeroid
                        .Comparision = enumComparisons.None
                        .Value1 = FormatNumber("")
                        .Value2 = FormatNumber("")
                        .SortType = enumSortType.None
                        .Display = GetBooleanByString("Y")
                        .Permission = enumPermission.Useable
                        .ControlType = enumControlType.Ordering
                        .Sortable = GetBooleanByString("Y")
                        .ConditionList = ""
                        .ValueList = ""
                        .strDisplay = strShowName & " " & strPeroid
                        ' Without an indicator the limit is 0, so HideCol keeps whatever default
                        ' clsCondition gives it. GetIndicatorList sets Yes explicitly in that
                        ' case.
                        If i < indicator Then
                            .HideCol = enumHideCol.No
                        End If
                    End With
                    oConditions.Conditions.Add(oConPeriod)
                    i += 1
                Next
            Else
                ' An empty string in this mode leaves the existing conditions in place instead of
                ' clearing them.
                If strConditions <> "" Then
                    arrValueCondition = Nothing
                    ' Splitting on '|' leaves an empty piece after the last entry, which the check
                    ' below skips.
                    arrCondition = Split(strConditions, "|")
                    oConditions.Conditions.Clear()
                    strData = ""
                    For j = 0 To UBound(arrCondition)
                        If arrCondition(j) <> "" Then
                            arrValueCondition = Split(arrCondition(j), ";")
                            ' Entries whose Seq or Tag is already in the list are dropped, so the
                            ' first occurrence wins.
                            If Sequent(arrValueCondition(0), arrValueCondition(1), oConditions) Then
                                oConditionNew = New clsCondition
                                With oConditionNew
                                    .Seq = arrValueCondition(0)
                                    .Tag = arrValueCondition(1)
                                    ' Fields 2 to 12 must all be present; an entry with fewer
                                    ' fields throws on the first missing index. The conditions
                                    ' added so far stay, but the sort below is skipped.
                                    .Comparision = CInt(arrValueCondition(2))
                                    .Value1 = FormatNumber(arrValueCondition(3))
                                    .Value2 = FormatNumber(arrValueCondition(4))
                                    .SortType = CInt(arrValueCondition(5))
                                    .Display = GetBooleanByString(arrValueCondition(6))
                                    .Permission = CInt(arrValueCondition(7))
                                    .ControlType = CInt(arrValueCondition(8))
                                    .Sortable = GetBooleanByString(arrValueCondition(9))
                                    .ConditionList = arrValueCondition(10)
                                    .ValueList = arrValueCondition(11)
                                    .strDisplay = arrValueCondition(12)
                                    ' Field 13 is optional, so strings written before HideCol
                                    ' existed still parse.
                                    If arrValueCondition.Length >= 14 Then
                                        .HideCol = ConvertStringToHideCol(arrValueCondition(13))
                                    End If
                                End With
                                oConditions.Conditions.Add(oConditionNew)
                            End If
                        End If
                    Next

                End If
            End If
            ' Sorting by Seq keeps the condition order consistent with the column order that
            ' SetSequentNewColumn and MoveGridlist assign.
            If oConditions IsNot Nothing Then
                oConditions.Conditions.Sort(AddressOf Sort)
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        Finally
            Condition = strConditions
        End Try
    End Sub

    ''' <summary>
    ''' Returns False for a blank tag, or when any existing condition has the same numeric Seq or
    ''' the same Tag ignoring case. For example, with "1;X A" present, "1;Y B" and "2;x a" are both
    ''' rejected.
    ''' </summary>
    Private Function Sequent(ByVal strSeq As String, ByVal strName As String, ByVal oConSeq As clsConditions) As Boolean
        Try
            If strName = "" Then
                Return False
            End If
            For Each oCheckCon As clsCondition In oConSeq.Conditions
                ' A Seq that CInt cannot convert throws; the handler reports it, and the method
                ' then falls through to return True.
                If CInt(strSeq) = CInt(oCheckCon.Seq) OrElse oCheckCon.Tag.ToLower = strName.ToLower Then
                    Return False
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Comparison for List.Sort. The zero branches place Seq 0 after negative and before positive
    ''' values, so the result is plain numeric order by Seq. Non-zero ties are broken by Tag using
    ''' culture-aware string comparison, so two conditions with Seq 3 and tags "B" and "A" sort as
    ''' "A", "B".
    ''' </summary>
    Public Function Sort(ByVal x As clsCondition, ByVal y As clsCondition) As Integer
        Dim dSeqy As Double = 0
        Dim dSeqX As Double = 0
        Try
            dSeqy = CDbl(y.Seq)
            dSeqX = CDbl(x.Seq)
            ' Two conditions that both have Seq 0 compare equal without looking at their tags.
            If dSeqX = 0 Then
                If dSeqy = 0 Then
                    Return 0
                Else
                    If dSeqy > 0 Then
                        Return -1
                    Else
                        Return 1
                    End If
                End If
            Else
                If dSeqy = 0 AndAlso dSeqX > 0 Then
                    Return 1
                ElseIf dSeqy = 0 AndAlso dSeqX < 0 Then
                    Return -1

                Else
                    Dim intRet As Integer = dSeqX.CompareTo(dSeqy)
                    If intRet <> 0 Then Return intRet
                    Return (x.Tag.CompareTo(y.Tag))
                End If
            End If
        Catch ex As Exception
            ' Any failure, such as a Seq that is not numeric, is rethrown with a prefix. List.Sort
            ' wraps it again, and the handler of the caller, such as InitialConditions, reports
            ' it.
            Throw New Exception("frmCondition Function Sort " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the asset-manager combo with a placeholder at index 0 followed by every broker, and
    ''' preselects the broker whose UniqueId matches AssetManagement.
    ''' </summary>
    Public Sub InitialAssetManagement()
        Dim iRet As Integer = 0
        Dim iPos As Integer = 0
        Try
            cmbAssetMenagement.AutoCompleteCustomSource.Clear()
            cmbAssetMenagement.Items.Clear()
            cmbAssetMenagement.Items.Add("Select Asset Management")
            iRet = 0
            iPos = 0
            If dictAssetManagement IsNot Nothing AndAlso dictAssetManagement.Count > 0 Then
                ' Broker positions start at 1 because of the placeholder. For brokers A, B and C,
                ' an AssetManagement of "b" selects index 2, and no match leaves index 0. If
                ' several brokers match, the last one wins.
                iRet = 1
                For Each oRet As FundBrokerItem In dictAssetManagement.Values
                    cmbAssetMenagement.Items.Add(oRet)
                    If oRet.UniqueId.Trim.ToUpper = AssetManagement.Trim.ToUpper Then
                        iPos = iRet
                    End If
                    iRet += 1
                Next
            End If
            cmbAssetMenagement.SelectedIndex = iPos
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the indicator combo from the enumIndicator names. Names with no display text are
    ''' skipped, and each remaining one is stored in dictIndicators and added as a clsIndicator item
    ''' after the placeholder.
    ''' </summary>
    Public Sub InitialIndicatorProcess()
        Dim enumValues As [Array] = [Enum].GetNames(GetType(enumIndicator))
        Dim strValueName As String = ""
        Dim strDisplayIndicator As String = ""
        Try
            tscmbIndicator.AutoCompleteCustomSource.Clear()
            tscmbIndicator.Items.Clear()
            tscmbIndicator.Items.Add("Select Indicator")


            Dim koi As clsIndicator
            For Each strValueName In enumValues
                strDisplayIndicator = GetDispayIndicatorName(strValueName.ToUpper)
                If strDisplayIndicator <> "" Then
                    koi = New clsIndicator
                    koi.ShowSelect = strDisplayIndicator
                    koi.ShowColumn = koi.ShowSelect
                    ' The key comes from the display name, not from the enum name, so
                    ' ConvertToEnumIndicator must accept every name GetDispayIndicatorName
                    ' returns.
                    koi.KeyId = ConvertToEnumIndicator(koi.ShowSelect)
                    dictIndicators.Add(koi.KeyId, koi)
                    tscmbIndicator.Items.Add(dictIndicators(koi.KeyId))
                    ' The combo's Tag ends up holding the last indicator added.
                    tscmbIndicator.Tag = koi
                End If
            Next

            ' Only a numeric IndicatorId that is a defined enum value, other than "0", is
            ' preselected. Text CInt cannot convert throws inside this test, and the handler
            ' leaves the selection as it was.
            If IndicatorId IsNot Nothing AndAlso IndicatorId <> "" AndAlso IndicatorId.Trim <> "0" AndAlso [Enum].IsDefined(GetType(enumIndicator), CInt(IndicatorId)) = True Then
                tscmbIndicator.SelectedItem = dictIndicators(IndicatorId.ToString)
            Else
                tscmbIndicator.SelectedIndex = 0
            End If

        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts or replaces the criteria named DefaultProfileName with the given condition string,
    ''' flagged as default, with no fund type and indicator "0". Repeated calls therefore keep a
    ''' single default entry.
    ''' </summary>
    Public Sub SetCriteriaDefault(ByVal strDefault As String)
        Dim oCriDefault As clsCriteria
        Try
            oCriDefault = New clsCriteria
            oCriDefault.CriteriaName = DefaultProfileName
            oCriDefault.Conditions = strDefault
            oCriDefault.FundTypeId = ""
            oCriDefault.FundIndicator = "0"
            oCriDefault.IsDefault = True

            If dictCriteria.ContainsKey(oCriDefault.CriteriaName) Then
                dictCriteria(oCriDefault.CriteriaName) = oCriDefault
            Else
                dictCriteria.Add(oCriDefault.CriteriaName, oCriDefault)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' The worker thread only hands InitialCriteriaProcess to the UI thread with Invoke, because it
    ''' touches the profile combo. Invoke waits until the UI thread has run it.
    ''' </summary>
    Private Sub InitialCriteriaBgWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Try
            Me.Invoke(New InitialCriteriaHandler(AddressOf InitialCriteriaProcess))

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try

    End Sub
    Public Delegate Sub InitialCriteriaHandler()
    ''' <summary>
    ''' Disposes the worker that InitialCriteria created, after its work has finished.
    ''' </summary>
    Private Sub InitialCriteriaBgWorker_Complate(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)
        CType(sender, System.ComponentModel.BackgroundWorker).Dispose()
    End Sub

    ''' <summary>
    ''' Rebuilds the profile combo: the placeholder first, then default criteria, then a separator
    ''' and the user criteria if any exist. Each group is ordered by name. Afterwards it selects an
    ''' entry and raises the criteria caption.
    ''' </summary>
    Public Sub InitialCriteriaProcess()
        Dim olstSortCriteria As New SortedList(Of String, clsCriteria)
        Dim olstSortDefault As New SortedList(Of String, clsCriteria)
        Dim strKey As String
        Dim oCriteria As clsCriteria = Nothing
        Try
            tscmbProfile.AutoCompleteCustomSource.Clear()
            tscmbProfile.Items.Clear()
            tscmbProfile.Items.Add("Select Criteria")
            If Criteria IsNot Nothing Then
                For Each strKey In Criteria.Keys
                    oCriteria = Criteria.Item(strKey)
                    ' SortedList.Add throws if two criteria share a CriteriaName. The handler
                    ' reports it, and the combo stays partly filled with no caption update.
                    If oCriteria.IsDefault Then
                        olstSortDefault.Add(oCriteria.CriteriaName, oCriteria)
                    Else
                        olstSortCriteria.Add(oCriteria.CriteriaName, oCriteria)
                    End If
                Next
                For Each oCriteria In olstSortDefault.Values
                    tscmbProfile.Items.Add(oCriteria)
                Next
                If olstSortCriteria.Count > 0 Then
                    tscmbProfile.Items.Add("--------------------------------")
                    For Each oCriteria In olstSortCriteria.Values
                        tscmbProfile.Items.Add(oCriteria)
                    Next
                End If
                ' The placeholder is chosen when the saved name is the placeholder, or when no
                ' name is saved but a fund type is set. For example, SaveCriteria "" with
                ' FundTypeId "" falls through to the default profile below.
                If strSaveCriteria = "Select Criteria" OrElse (strSaveCriteria = "" AndAlso FundTypeId <> "") Then
                    SaveCriteria = "Select Criteria"
                    tscmbProfile.SelectedIndex = 0
                ElseIf (strSaveCriteria <> "" AndAlso dictCriteria.ContainsKey(strSaveCriteria)) Then
                    tscmbProfile.Text = strSaveCriteria
                Else
                    ' The default profile becomes both the selection and SaveCriteria, so the
                    ' caption names it.
                    tscmbProfile.Text = strDefaultProfileName
                    SaveCriteria = strDefaultProfileName
                End If

            End If
            SetShowCriteria()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    Public Event SetDisplayCriteria(ByVal strRet As String)
    ''' <summary>
    ''' Raises the caption text "Criteria : [ name ]", or "[ Unsaved Criteria ]" for a blank or
    ''' placeholder name. Nothing is raised before loading.
    ''' </summary>
    Private Sub SetShowCriteria()
        Dim strCriteria As String
        Try
            strCriteria = ""
            If SaveCriteria = "Select Criteria" OrElse SaveCriteria = "" Then
                strCriteria = "Criteria : [ Unsaved Criteria ]"
            Else
                strCriteria = "Criteria : [ " & SaveCriteria & " ]"
            End If
            If bLoaded Then
                RaiseEvent SetDisplayCriteria(strCriteria)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Starts a one-off worker and returns at once; the combo refresh runs on the UI thread
    ''' afterwards, so callers cannot rely on the new items right after this call.
    ''' </summary>
    Public Sub InitialCriteria()
        Try
            Dim _WorkerCriteria As New System.ComponentModel.BackgroundWorker
            AddHandler _WorkerCriteria.DoWork, AddressOf InitialCriteriaBgWorker_DoWork
            AddHandler _WorkerCriteria.RunWorkerCompleted, AddressOf InitialCriteriaBgWorker_Complate
            _WorkerCriteria.RunWorkerAsync()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try


    End Sub

    Private Sub ucFundRanking_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Creates the condition dialog once, loads its indicator list, and adds one control per
    ''' condition that has a Tag. Later calls keep the existing dialog.
    ''' </summary>
    Public Sub SetFormSetting()
        Dim oCondition As clsCondition
        Try
            If frmConditionSetting Is Nothing Then
                frmConditionSetting = New frmConditionScan(Me)
                frmConditionSetting.InitialIndicatorProcess()
                For Each oCondition In oConditions.Conditions
                    If oCondition.Tag IsNot Nothing Then
                        frmConditionSetting.NewControlCondition(oCondition)
                    End If
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' One-shot timer handler: adds the condition carried in the timer's Tag to the dialog, then
    ''' stops and disposes the timer, so it never fires twice. The timer is reached through late
    ''' binding on sender.
    ''' </summary>
    Private Sub timer_condition_Tick(sender As Object, e As System.EventArgs)
        Try
            frmConditionSetting.NewControlCondition(sender.Tag)
            sender.stop()
            sender.dispose()
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the condition dialog modally. Changes queued while it was open are replayed as profile
    ''' events only after it closes, and then the profile combo is refreshed.
    ''' </summary>
    Private Sub tsbtnCondition_Click(sender As System.Object, e As System.EventArgs) Handles tsbtnSetCondition.Click
        RaiseEvent Activated()
        If frmConditionSetting Is Nothing Then
            frmConditionSetting = New frmConditionScan(Me)
            frmConditionSetting.InitialIndicatorProcess()
        End If
        ' After a Screener run with a selection, the conditions are first rebuilt from the period
        ' list for the current indicator, and the dialog reloads them, before it opens.
        If bCheckScreener Then
            InitialConditions(Condition, True)
            frmConditionSetting.LoadConditionSetting()
            bCheckScreener = False
        End If
        frmConditionSetting.SeletedIndicator(tscmbIndicator.SelectedIndex)
        frmConditionSetting.wcFundRanking = Me
        ' ShowDialog blocks until the dialog closes, so the replay below sees every queued action.
        frmConditionSetting.ShowDialog()
        ReplayToDoAction()
        InitialCriteria()
    End Sub

    ''' <summary>
    ''' Adds row 2 as one cell merged across every column that says "No Matched." in NormalColor.
    ''' Callers remove the existing rows first.
    ''' </summary>
    Private Sub AddRowNoMatched()
        Try
            With oGridlist
                .AddItem("")
                ' The merge count is the full column count, so the message spans the whole table
                ' width.
                .MergeColumnMatrix(2, 1) = oGridlist.Cols
                .TextMatrix(2, 1) = "No Matched."
                .ForeColorMatrix(2, 1) = NormalColor
                .TextAlignMatrix(2, 1) = TextAlign.alignLeftCenter
            End With
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the rows with the "No Matched." row when a reply brought no funds. bRemoveRow is
    ''' set True when a request starts and False when a reply has data. If oSymbols is Nothing, the
    ''' rows are replaced as well.
    ''' </summary>
    Private Sub RemoveRowForNoMatched()
        Dim bRemoveRow As Boolean = False
        Try
            If oSymbols IsNot Nothing Then
                If oSymbols.Symbols.Count = 0 AndAlso Me.bRemoveRow Then
                    bRemoveRow = True
                Else
                    bRemoveRow = False
                End If
            Else
                bRemoveRow = True
            End If
            If bRemoveRow Then
                DeleteRow()
                AddRowNoMatched()
                PictureBox1.Refresh()
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Puts blank placeholder rows back after DeleteRow, when the grid reports two rows while
    ''' bRemoveRow is True, or when oSymbols is Nothing. GetWebService calls it so the table is not
    ''' empty during a request.
    ''' </summary>
    Private Sub DrawRowForNoMatched()
        Dim bDrawRow As Boolean = False
        Try
            If oSymbols IsNot Nothing Then
                If oGridlist.Rows = 2 AndAlso Me.bRemoveRow Then
                    bDrawRow = True
                Else
                    bDrawRow = False
                End If
            Else
                bDrawRow = True
            End If
            If bDrawRow Then
                DeleteRow()
                DrawRow()
                PictureBox1.Refresh()
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a screening request, and only when conditions exist and no request is already
    ''' running. The order matters: reset the rows, relabel the extra columns (MoveGridlist), build
    ''' the JSON and headers (InitialParameter), blank the old values, clear the stored funds, then
    ''' send.
    ''' </summary>
    Public Sub GetWebService()
        Try
            If oConditions IsNot Nothing AndAlso oConditions.Conditions.Count > 0 AndAlso bIsGetWs Then
                Dim strParam As String = ""
                ' Rows are rebuilt before MoveGridlist and InitialParameter write the header text,
                ' because DeleteRow rewrites rows 0 and 1.
                DeleteRow()
                DrawRowForNoMatched()
                ' The first call, from LoadControl, comes before bLoaded is set. It skips
                ' relabelling, scroll reset, blanking and the status text, and only builds the
                ' parameters.
                If bLoaded Then
                    MoveGridlist()
                    oGridlist.SetDefaultScrollBar()
                    strParam = InitialParameter()
                    ClearGridList()
                    PictureBox1.Refresh()
                    tslbshowrow.Text = "Screening, please wait..."

                Else
                    strParam = InitialParameter()
                End If
                ' The stored funds are cleared before sending, so the completion handler starts
                ' from empty collections and Add does not meet keys left from the last run.
                oSymbols.Symbols.Clear()
                dictSymbols.Clear()
                dictPainDataIncrease.Clear()
                ' If InitialParameter failed, it returns "" and nothing is sent. bIsGetWs then
                ' stays True and the toolbar stays enabled, but EnableLoading below is still
                ' raised.
                If strParam <> "" Then
                    bRemoveRow = True
                    DateResult = ""
                    ws2.ClearParameters()
                    ws2.SetRawBody(strParam, "application/json")
                    ' bIsGetWs and the toolbar stay off until the completion handler restores them,
                    ' so they are cleared before the call, which may already raise it. Until then
                    ' the Screener button and grid clicks are ignored.
                    bIsGetWs = False
                    tsTopMenu.Enabled = False
                    ws2.GetDataValueAsync("", "/GetFundRanking", Method.Post)
                End If
                ' These events are raised whether or not a request went out.
                RaiseEvent EnableLoading()
                RaiseEvent StartGetWs("", "FUND")
                RaiseEvent ItemChange()

                ' The sort column is cleared and the grid unsorted, so AddDataToGrid re-sorts only
                ' if a sort column is chosen after this point. If the completion handler runs
                ' before this line, it sees the previous sort column.
                oGridlist.CurrentColumnSort = Nothing
                oGridlist.UnSorted()
                oGridlist.SortStartRow = 1
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        Finally
            ' Runs in Finally, so the page index returns to 0 even when the request could not be
            ' sent.
            intCurPageIdx = 0
        End Try
    End Sub
    ''' <summary>
    ''' Writes each displayed condition's text into header row 1 and sets its column width and
    ''' visibility. Comparisons with an ascending or descending sort type get a sort arrow. It then
    ''' hides surplus columns and re-applies the header colours.
    ''' </summary>
    Private Sub SetHeaderCondition()
        Dim oCondition As clsCondition = Nothing
        Dim oPeriods As clsPeriods
        Dim strColSeq As String = ""
        Dim bShow As Boolean = True
        Dim strName As String = ""
        Dim dblColWidth As Decimal = 0
        Dim bSortable As Boolean = True
        Dim oPeriod As clsPeriods = Nothing
        Try
            For Each oCondition In oConditions.Conditions
                strName = oCondition.strDisplay
                If oCondition.Display Then
                    ' The column is Seq + Cols - Count + 1, so conditions with Seq 0 to Count - 1
                    ' fill the last Count columns. For example, 11 columns and 5 conditions put
                    ' Seq 0 at column 7 and Seq 4 at column 11.
                    strColSeq = CStr(CDbl(oCondition.Seq) + oGridlist.Cols - oConditions.Conditions.Count + 1)
                    dblColWidth = GetWidthColumnByString(strName)
                    oGridlist.ColumnWidth(CInt(strColSeq)) = dblColWidth
                    If strColSeq <> "" Then
                        oGridlist.TextMatrix(1, CInt(strColSeq)) = ConvertConditionToString(oCondition)
                        ' HideCol Yes makes the column visible and No hides it, as the code reads.
                        If oCondition.HideCol = enumHideCol.Yes Then
                            oGridlist.GetColumnByName(strName).Visible = True
                        Else
                            oGridlist.GetColumnByName(strName).Visible = False
                        End If
                        ' A sort arrow is drawn only when the condition has a comparison and its
                        ' sort type is Ascending or Descending; every other case clears the arrow.
                        If oCondition.Comparision <> enumComparisons.None Then
                            If oCondition.SortType = enumSortType.Ascending Then
                                If oGridlist.GetColumnByName(strName) IsNot Nothing Then
                                    oGridlist.GetColumnByName(strName).TypeDrawPolygon = Libraries.StockGridView.StockGridList.TypeSort.ASC
                                    oGridlist.GetColumnByName(strName).DrawPolygon = True
                                    bSortable = False
                                End If
                            ElseIf oCondition.SortType = enumSortType.Descending Then
                                If oGridlist.GetColumnByName(strName) IsNot Nothing Then
                                    oGridlist.GetColumnByName(strName).TypeDrawPolygon = Libraries.StockGridView.StockGridList.TypeSort.DESC
                                    oGridlist.GetColumnByName(strName).DrawPolygon = True
                                    bSortable = False
                                End If
                            Else
                                oGridlist.GetColumnByName(strName).DrawPolygon = False
                            End If
                        Else
                            oGridlist.GetColumnByName(strName).DrawPolygon = False
                        End If
                    End If
                Else
                    oGridlist.GetColumnByName(oCondition.strDisplay).Visible = False
                End If
            Next
            ' Columns numbered from Count + 4 to the last are hidden by their row-0 name whenever
            ' there are fewer conditions than Cols - 3.
            If oConditions.Conditions.Count < oGridlist.Cols - 3 Then
                For i As Integer = oConditions.Conditions.Count + 4 To oGridlist.Cols
                    Dim strnameofcolumn As String = oGridlist.TextMatrix(0, i)
                    oGridlist.GetColumnByName(strnameofcolumn).Visible = False
                Next
            End If

            SetSortHeaderBgColor()
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Relabels the extra columns, starting at arrColName.Length, with the conditions in list
    ''' order. It keeps the dictIncrease entries whose tag keys still exist, but rebuilds the map
    ''' from the first unknown key onward.
    ''' </summary>
    Private Sub MoveGridlist()
        Dim iPos As Integer
        Dim bAddNewValCol As Boolean
        Dim oColumnScan As clsColumnScan = Nothing
        Dim strTag As String
        Try
            iPos = arrColName.Length
            bAddNewValCol = False

            For Each oCondition As clsCondition In oConditions.Conditions
                oGridlist.TextMatrix(0, iPos) = oCondition.strDisplay
                strTag = oCondition.Tag.Split(CChar(" ")).Last
                ' Worked case: with keys P1 and P2 in the map and conditions ending in P1 and P3,
                ' P1 is updated in place. P3 is unknown, so the map is cleared and only P3 is
                ' added, and P1's entry is lost.
                If dictIncrease.ContainsKey(strTag) AndAlso bAddNewValCol = False Then
                    dictIncrease(strTag).NameCol = strTag
                    dictIncrease(strTag).IdxCol = iPos
                    dictIncrease(strTag).ShowCol = oCondition.Display
                    dictIncrease(strTag).Permission = oCondition.Permission
                Else
                    ' The map is cleared only once, at the first unknown key; every later
                    ' condition is added as a new entry.
                    If Not bAddNewValCol Then
                        bAddNewValCol = True
                        dictIncrease.Clear()
                    End If
                End If
                If bAddNewValCol Then
                    oColumnScan = New clsColumnScan
                    oColumnScan.NameCol = strTag
                    oColumnScan.IdxCol = iPos
                    oColumnScan.ShowCol = oCondition.Display
                    oColumnScan.Permission = oCondition.Permission
                    dictIncrease.Add(strTag, oColumnScan)
                End If
                iPos = iPos + 1
                ' Stops once the next column would be past the grid's column count, so extra
                ' conditions get no column or map entry.
                If iPos > oGridlist.Columns.Count Then Exit For
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the row-1 header text for a condition. Numeric values are shown with two decimals and
    ''' thousands separators, so a Value1 of "1234.5" appears as "1,234.50".
    ''' </summary>
    Private Function ConvertConditionToString(ByVal oCondition As clsCondition) As String
        Dim strConRet As String = ""
        Dim strComRet As String = ""
        Dim strValue1 As String = oCondition.Value1
        Dim strValue2 As String = oCondition.Value2
        ' Formatting happens before the Try, so a value that IsNumeric accepts but CDbl cannot
        ' convert would throw to the caller.
        If IsNumeric(strValue1) Then
            strValue1 = Format(CDbl(strValue1), "#,##0.00")
        End If
        If IsNumeric(strValue2) Then
            strValue2 = Format(CDbl(strValue2), "#,##0.00")
        End If
        Try
            strComRet = GetComparisionString(oCondition.Comparision)
            ' Between gives "low - high", for example "1.00 - 5.00"; NotBetween gives "<> 1.00 -
            ' 5.00". Other comparisons put their comparison text before Value1, and None shows the
            ' comparison text alone.
            If oCondition.Comparision = enumComparisons.Between Then
                strConRet = strValue1 & " - " & strValue2
            Else
                If oCondition.Comparision = enumComparisons.NotBetween Then
                    strConRet = "<> " & strValue1 & " - " & strValue2
                Else
                    If oCondition.Comparision <> enumComparisons.None Then
                        strConRet = strComRet & " " & strValue1
                    Else
                        strConRet = strComRet
                    End If
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
        Return strConRet
    End Function

    ''' <summary>
    ''' Resets the grid to header rows only and rewrites the header text. The fixed columns are
    ''' re-merged, each displayed condition's caption and condition text goes back into rows 0 and
    ''' 1, and every mapped column's row 1 is restyled.
    ''' </summary>
    Private Sub DeleteRow()
        Dim strColSeq As String
        Dim strName As String
        Try
            strColSeq = ""
            strName = ""
            With oGridlist
                ' Works only on a grid that already has rows; an empty grid is left untouched.
                If .Rows > 0 Then ' Delete Row
                    .RemoveAllItem()
                    .AddItem("")
                    Dim i As Integer
                    For i = 1 To UBound(arrColName)
                        ' RemoveAllItem drops the row merges, so they are set again for every
                        ' fixed column.
                        .MergeRowMatrix(0, i) = 2
                    Next

                    Dim old_name As String = ""
                    Dim check As New Dictionary(Of String, String)
                    For Each oCondition In oConditions.Conditions
                        strName = oCondition.strDisplay
                        If oCondition.Display Then
                            ' This places Seq n at column n + 4, which is not the formula
                            ' SetHeaderCondition uses; SetHeaderCondition writes row 1 again later
                            ' in GetWebService.
                            strColSeq = CStr(CDbl(oCondition.Seq) + 3 + 1)
                            If strColSeq <> "" Then
                                .TextMatrix(1, CInt(strColSeq)) = ConvertConditionToString(oCondition)
                                .TextMatrix(0, CInt(strColSeq)) = oCondition.strDisplay
                            End If
                            old_name = oCondition.strDisplay
                            If (Not check.ContainsKey(old_name)) Then
                                check.Add(old_name, old_name)
                            End If
                        End If
                    Next
                    ' Row 1 of a mapped column gets the sub-header colour when it is shown and
                    ' holds condition text other than "none", otherwise the plain header colour,
                    ' with bold, centred header-coloured text.
                    For Each oColumn As clsColumnScan In dictIncrease.Values
                        If oColumn.ShowCol AndAlso oGridlist.TextMatrix(1, oColumn.IdxCol) <> "" AndAlso oGridlist.TextMatrix(1, oColumn.IdxCol).ToLower.Trim <> "none" Then
                            RefreshBgColor(1, oColumn.IdxCol, SubHeaderBgColor)
                        Else
                            RefreshBgColor(1, oColumn.IdxCol, HeaderBgColor)
                        End If
                        .FontBoldMatrix(1, oColumn.IdxCol) = True
                        .ForeColorMatrix(1, oColumn.IdxCol) = oFontHeaderColor
                        .TextAlignMatrix(1, oColumn.IdxCol) = TextAlign.alignCenterCenter
                    Next
                End If

            End With
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Blanks the text of every data cell from row 2 while keeping the cell formats and colours, so
    ''' the old values disappear at once while a request runs.
    ''' </summary>
    Private Sub ClearGridList()
        Dim i As Integer
        Dim j As Integer
        Try
            For i = 2 To oGridlist.Rows
                For j = 1 To oGridlist.Cols
                    oGridlist.TextMatrix(i, j) = ""
                Next
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the JSON request body from the conditions, asset manager, SaveFundTypeId and
    ''' IndicatorId. As a side effect it refreshes the header row through SetHeaderCondition. It
    ''' returns "" if anything fails, and GetWebService then sends nothing.
    ''' </summary>
    Private Function InitialParameter() As String
        Dim strRet As String = ""
        Dim oCondition As clsCondition = Nothing
        Dim strTag As String = ""
        Dim oConditionRequest As List(Of ConditionItem) = Nothing
        Dim oRequest As clsFundRankingPlayload = Nothing
        Dim oSort As enumSortType = enumSortType.None

        Try

            oConditionRequest = New List(Of ConditionItem)
            Dim conditionItem As ConditionItem
            For Each oCondition In oConditions.Conditions

                ' A condition without a comparison is sent with no sort order, whatever its
                ' SortType says, matching the header, which draws no arrow in that case.
                If oCondition.Comparision = enumComparisons.None Then
                    oSort = enumSortType.None
                Else
                    oSort = oCondition.SortType
                End If

                conditionItem = New ConditionItem
                ' IndicatorsType is the Tag's last word, the same key dictIncrease uses, so reply
                ' values can be matched back to columns.
                conditionItem.IndicatorsType = oCondition.Tag.ToString.Split(CChar(" ")).Last
                conditionItem.display = oCondition.Display
                conditionItem.condition = CInt(oCondition.Comparision)
                conditionItem.order = CInt(oSort)
                conditionItem.vale = New ValeItem With {
                     .value1 = oCondition.Value1,
                     .value2 = oCondition.Value2
                }

                oConditionRequest.Add(conditionItem)
            Next

            ' A non-numeric IndicatorId is sent as 0; FundType is SaveFundTypeId, which may be a
            ' ", "-joined list.
            oRequest = New clsFundRankingPlayload With {
                .FundAssetManagement = AssetManagement,
                .FundType = SaveFundTypeId,
                .Indicators = If(IsNumeric(IndicatorId), CInt(IndicatorId), 0),
                .Condition = oConditionRequest
            }

            ' Indented formatting only adds whitespace; the body is posted as application/json.
            strRet = JsonConvert.SerializeObject(oRequest, Formatting.Indented)

            ' Headers are written after the payload is built, so a serialization failure leaves
            ' the header unchanged.
            SetHeaderCondition()
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
        Return strRet
    End Function
    ''' <summary>
    ''' True from the start of a request until a reply with funds arrives; RemoveRowForNoMatched and
    ''' DrawRowForNoMatched replace the rows only while it is True.
    ''' </summary>
    Private bRemoveRow As Boolean = True
    ''' <summary>
    ''' For each symbol, the indicator cells to fill, given as grid column and raw value. The
    ''' completion handlers fill it and AddDataToGrid reads it; GetWebService clears it before each
    ''' request.
    ''' </summary>
    Dim dictPainDataIncrease As New Dictionary(Of String, List(Of clsDataIncrease))
    Dim listDataInc As List(Of clsDataIncrease) = Nothing
    ''' <summary>
    ''' Symbols in both reply formats pass through its Decode before being trimmed or upper-cased
    ''' and stored.
    ''' </summary>
    Private oEncryptDecrypt As New TorneRel.Libraries.EncryptCharacter.EncryptCharacter

    ''' <summary>
    ''' Turns the JSON list returned by the /GetFundRanking post into funds. Unreadable JSON, an
    ''' empty list, or a body containing "exception" or "error" anywhere (case ignored) takes the
    ''' no-match path. The Finally block always draws, re-enables the toolbar and raises the
    ''' completion events.
    ''' </summary>
    Private Sub ws2_GetDataValueAsyncCompleted(sender As Object, e As Libraries.WebServiceAPI.ApiCallEventArgs) Handles ws2.GetDataValueAsyncCompleted
        Dim strData As String = ""
        Dim arrAllData As String() = Nothing
        Dim arrParam As String() = Nothing
        Dim arrParam2 As String() = Nothing
        Dim oDataIncrease As clsDataIncrease = Nothing
        Dim oFundIndicatorResult As List(Of FundIndicatorResult) = Nothing
        Dim arrRows As String() = Nothing
        Dim arrCols As String() = Nothing
        Dim dictParam As New Dictionary(Of String, String)
        Dim strParameter As String = ""

        Try
            ' A parse failure is swallowed and leaves the list Nothing, which sends the reply down
            ' the no-match branch.
            Try
                strData = e.Data
                oFundIndicatorResult = JsonConvert.DeserializeObject(Of List(Of FundIndicatorResult))(strData)
            Catch ex As Exception
            End Try
            ' The text check covers the whole body, so a fund field containing "error" also counts
            ' as a failed reply.
            If Not oFundIndicatorResult Is Nothing AndAlso oFundIndicatorResult.Count > 0 AndAlso InStr(strData.ToLower, "exception") <= 0 AndAlso InStr(strData.ToLower, "error") <= 0 Then
                bRemoveRow = False
                arrAllData = Split(strData, "|")
                Dim iCount As Integer = 0
                For Each oResult In oFundIndicatorResult
                    Dim oSymbol As New clsSymbol
                    With oSymbol
                        .Symbol = Trim(oEncryptDecrypt.Decode(oResult.Symbol)).ToUpper
                        .Nav = ConvertStringToDouble(oResult.Nav)
                        .chg = ConvertStringToDouble(oResult.Chg)
                        .PreNav = ConvertStringToDouble(oResult.PreNav)
                        listDataInc = New List(Of clsDataIncrease)
                        For Each oData In oResult.dataModel
                            ' Only values whose key is an extra column in dictIncrease are kept;
                            ' other keys in dataModel are ignored.
                            If dictIncrease.ContainsKey(oData.key) Then
                                oDataIncrease = New clsDataIncrease
                                oDataIncrease.SymbolInc = oSymbol.Symbol
                                oDataIncrease.ColInc = dictIncrease(oData.key).IdxCol
                                oDataIncrease.ValInc = oData.value
                                listDataInc.Add(oDataIncrease)
                            End If
                        Next

                    End With
                    ' Keyed by symbol like dictSymbols, so a symbol repeated in the reply throws
                    ' here and ends the loop; the funds added before it are still drawn.
                    dictPainDataIncrease.Add(oSymbol.Symbol, listDataInc)

                    oSymbols.Symbols.Add(oSymbol)
                    dictSymbols.Add(oSymbol.Symbol, oSymbol)
                    iCount += 1
                Next

                If oFundIndicatorResult.Count < 1 Then
                    RemoveRowForNoMatched()
                    tslbshowrow.Text = "Matched 0 Record(s)"
                Else
                    tslbshowrow.Visible = True
                    tslbshowrow.Text = "Matched " & oFundIndicatorResult.Count.ToString("#,##0") & " Record(s)"
                End If
            Else
                RemoveRowForNoMatched()
                tslbshowrow.Text = "Matched 0 Record(s)"
            End If
            ' Exit Sub inside Try still runs the Finally block, so the grid is drawn and the UI
            ' unlocked on every path.
            Exit Sub
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        Finally
            ' AddDataToGrid runs on failure too; it draws whatever funds were parsed before the
            ' error.
            AddDataToGrid()
            bIsGetWs = True
            tsTopMenu.Enabled = True
            RaiseEvent Disableloading()
            RaiseEvent LoadComplete("", "FUND")
            SetShowCriteria()
        End Try
    End Sub
    ''' <summary>
    ''' Parses the FundRankingResult format: a Param header maps short keys to indicator names, and
    ''' each row carries a "key:value#key:value" string. The mapped names are matched against
    ''' dictIncrease, and each row's fields fill a clsSymbol.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(sender As Object, e As Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Dim strData As String = ""
        Dim arrAllData As String() = Nothing
        Dim arrParam As String() = Nothing
        Dim arrParam2 As String() = Nothing
        Dim oDataIncrease As clsDataIncrease = Nothing
        Dim oResultJson As FundRankingResult = Nothing
        Dim arrRows As String() = Nothing
        Dim arrCols As String() = Nothing
        Dim dictParam As New Dictionary(Of String, String)
        Dim strParameter As String = ""
        Try
            strData = e.Result
            ' Empty text or text containing "exception" or "error" is treated as no match, before
            ' any JSON parsing.
            If strData <> "" AndAlso InStr(strData.ToLower, "exception") <= 0 AndAlso InStr(strData.ToLower, "error") <= 0 Then
                Dim oResult As FundRankingSymbol
                Dim oSymbol As clsSymbol
                Dim iCount As Integer = 0
                Try
                    oResultJson = JsonConvert.DeserializeObject(Of FundRankingResult)(strData)
                Catch ex As Exception
                End Try
                ' The match count is shown before the rows are parsed, so it reports the server's
                ' row count even if parsing stops early.
                If oResultJson.Rows.Count < 1 Then
                    RemoveRowForNoMatched()
                    tslbshowrow.Text = "Matched 0 Record(s)"

                Else
                    tslbshowrow.Visible = True
                    tslbshowrow.Text = "Matched " & oResultJson.Rows.Count.ToString("#,##0") & " Record(s)"
                End If

                bRemoveRow = False
                arrAllData = Split(strData, "|")
                iCount = 0
                ' Param entries are "name:key". The map is keyed by the part after the colon and
                ' returns the part before it; repeated keys keep the first name.
                arrCols = Split(oResultJson.Param, "|", -1, CompareMethod.Text)
                Dim intCol As Integer
                For intCol = 0 To UBound(arrCols)
                    If Trim(arrCols(intCol)) <> "" Then
                        arrParam2 = Split(arrCols(intCol).Trim, ":", -1, CompareMethod.Text)
                        ' An entry with no colon makes this index throw, which ends the whole
                        ' handler's parsing.
                        If Not dictParam.ContainsKey(arrParam2(1).Trim) Then
                            dictParam.Add(arrParam2(1).Trim, arrParam2(0).Trim)
                        End If
                    End If
                Next

                ' Row values are assigned to the clsSymbol fields as they arrive; prev_nav goes
                ' through CDbl, so a value it cannot convert ends parsing at that row.
                For Each oResult In oResultJson.Rows
                    oSymbol = New clsSymbol
                    With oSymbol
                        .Symbol = oEncryptDecrypt.Decode(oResult.symbol).ToUpper
                        .FundType = oResult.fund_type_id
                        .Nav = oResult.nav
                        .chg = oResult.chg
                        .PChg = oResult.pchg
                        .ReturnPerCent = oResult.return_percent
                        'Change Dd.03.06.2014 Processing No Data Risk_Level
                        If oResult.risk_level = "" Then
                            .risk_level = "-"
                        Else
                            .risk_level = oResult.risk_level
                        End If
                        .risk_level = oResult.risk_level
                        .Date = oResult.timestamp
                        If oResult.dividend = "" Then
                            .Dividend = "-"
                        Else
                            .Dividend = oResult.dividend
                        End If
                        .AssetManagement = oResult.asset_management
                        .FundTypeAsset = oResult.fund_type_asset
                        .FundTypeName = oResult.fund_type_name
                        .IsDividend = oResult.is_dividend

                        .PreNav = CDbl(oResult.prev_nav)
                        .Uniqueid = oResult.unique_id
                        .Projectid = oResult.proj_id
                        .FullName = oResult.fullname
                        ' Worked case: with Param "P1:a|P2:b", a row param of "a:1.5#b:" maps a to
                        ' P1 with 1.5, and maps b to P2 with the empty value replaced by "0". A
                        ' key missing from the Param map is used as it stands.
                        arrParam = Split(oResult.param, "#", -1, CompareMethod.Text)
                        listDataInc = New List(Of clsDataIncrease)
                        For intCol = 0 To UBound(arrParam)
                            arrParam2 = arrParam(intCol).Split(CChar(":"))
                            ' Each piece needs a colon too; without one, arrParam2(1) below
                            ' throws.
                            If dictParam.ContainsKey(arrParam2(0)) Then
                                strParameter = dictParam(arrParam2(0))
                            Else
                                strParameter = arrParam2(0)
                            End If
                            If dictIncrease.ContainsKey(strParameter) Then
                                oDataIncrease = New clsDataIncrease
                                oDataIncrease.SymbolInc = oSymbol.Symbol
                                oDataIncrease.ColInc = dictIncrease(strParameter).IdxCol
                                If arrParam2(1) <> "" Then
                                    oDataIncrease.ValInc = arrParam2(1)
                                Else
                                    oDataIncrease.ValInc = "0"
                                End If
                                listDataInc.Add(oDataIncrease)
                            End If
                        Next
                    End With
                    ' Same duplicate rule as the other handler: a repeated symbol throws here, and
                    ' the funds before it are still drawn by the Finally block.
                    dictPainDataIncrease.Add(oSymbol.Symbol, listDataInc)

                    oSymbols.Symbols.Add(oSymbol)
                    dictSymbols.Add(oSymbol.Symbol, oSymbol)
                    iCount += 1
                Next
            Else
                RemoveRowForNoMatched()
                tslbshowrow.Text = "Matched 0 Record(s)"
            End If
            Exit Sub
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        Finally
            AddDataToGrid()
            bIsGetWs = True
            tsTopMenu.Enabled = True
            RaiseEvent Disableloading()
            RaiseEvent LoadComplete("", "FUND")
            SetShowCriteria()
        End Try
    End Sub
    ''' <summary>
    ''' Appends one grid row per stored fund, starting at row 2 in oSymbols order. Columns 1 to 6
    ''' get the symbol, NAV, change, return, dividend and risk level with up, down or unchanged
    ''' colours, and each fund's extra cells come from dictPainDataIncrease.
    ''' </summary>
    Private Sub AddDataToGrid()
        Dim i As Integer = 0
        Dim oSymbol As clsSymbol
        Dim j As Integer
        Dim oColumnScan As clsColumnScan
        Dim strDateTime As String
        Dim oValue As Object = Nothing
        Dim oColor As Drawing.Color
        Dim oDivColor As Drawing.Color
        Dim oColorChg As Color, oColorPChg As Color
        Dim oColor_D_Chg As Drawing.Color = Nothing
        Dim oDataIncrease As clsDataIncrease
        Try
            If oSymbols IsNot Nothing Then
                i = 2
                oSymbol = Nothing
                ' An empty oSymbols adds no rows, leaving whatever DeleteRow or
                ' RemoveRowForNoMatched put there.
                For j = 0 To oSymbols.Symbols.Count - 1
                    oGridlist.AddItem("")

                    'Rank Row
                    oGridlist.FormatStringMatrix(i, 1) = ""                      'Rank
                    oGridlist.TextAlignMatrix(i, 1) = TextAlign.alignLeftCenter 'Rank

                    'Symbol Row
                    oGridlist.TextUnderlineMatrix(i, 2) = True                   'Symbol

                    'NAV Row
                    oGridlist.TextAlignMatrix(i, 3) = TextAlign.alignRightCenter 'NAV
                    oGridlist.TextUnderlineMatrix(i, 3) = True                   'NAV

                    For Each oColumnScan In dictIncrease.Values
                        If oColumnScan.Permission = enumPermission.Useable Then
                            oGridlist.TextAlignMatrix(i, oColumnScan.IdxCol) = TextAlign.alignRightCenter
                        End If
                    Next
                    oSymbol = oSymbols.Symbols(j)
                    With oSymbol
                        'Symbol Row
                        oGridlist.FormatStringMatrix(i, 2) = "#,##0.0000"
                        'NAV Row
                        oGridlist.FormatStringMatrix(i, 3) = "#,##0.0000"
                        '% Chg. Row
                        oGridlist.FormatStringMatrix(i, 4) = "#,##0.0000"
                        ' The fund's row number is i, which starts at 2 and rises with j, so row =
                        ' j + 2, the mapping SetFontColor assumes.
                        oGridlist.TextMatrix(i, 1) = .Symbol 'Symbol
                        oGridlist.TextMatrix(i, 2) = CStr(.Nav)  'Nav
                        oGridlist.TextMatrix(i, 3) = .chg.ToString("#,##0.0000")  'Chg

                        oGridlist.TextMatrix(i, 4) = CStr(.ReturnPerCent)  'Return (%)
                        oGridlist.TextMatrix(i, 5) = .Dividend  'TPD
                        If oSymbol.risk_level = "" Then
                            oGridlist.TextMatrix(i, 6) = "-"
                        Else
                            oGridlist.TextMatrix(i, 6) = CStr(.risk_level) 'Risk_level
                        End If
                        'Align Right
                        oGridlist.TextAlignMatrix(i, 2) = TextAlign.alignRightCenter
                        oGridlist.TextAlignMatrix(i, 4) = TextAlign.alignRightCenter
                        oGridlist.TextAlignMatrix(i, 3) = TextAlign.alignRightCenter

                        ' Symbol and NAV share one colour from NAV versus previous NAV; for
                        ' example, Nav 10.20 and PreNav 10.50 give DownColor. Change and return
                        ' are coloured by their own sign against 0.
                        If .Nav > .PreNav Then
                            oColorChg = UpColor
                        ElseIf .Nav < .PreNav Then
                            oColorChg = DownColor
                        Else
                            oColorChg = NoChgColor
                        End If
                        oGridlist.ForeColorMatrix(i, 1) = oColorChg
                        oGridlist.ForeColorMatrix(i, 2) = oColorChg
                        If .chg > 0.0 Then
                            oColorChg = UpColor
                        ElseIf .chg < 0.0 Then
                            oColorChg = DownColor
                        Else
                            oColorChg = NoChgColor
                        End If
                        If .ReturnPerCent > 0 Then
                            oColorPChg = UpColor
                        ElseIf .ReturnPerCent < 0 Then
                            oColorPChg = DownColor
                        Else
                            oColorPChg = NoChgColor
                        End If
                        oGridlist.ForeColorMatrix(i, 3) = oColorChg
                        oGridlist.ForeColorMatrix(i, 4) = oColorPChg

                        oGridlist.ForeColorMatrix(i, 6) = NormalColor

                        ' A dividend of "-" is neutral; otherwise IsDividend picks the up or down
                        ' colour.
                        If .Dividend = "-" Then
                            oDivColor = NormalColor
                        Else
                            If oSymbol.IsDividend = True Then
                                oDivColor = UpColor
                            Else
                                oDivColor = DownColor
                            End If
                        End If
                        oGridlist.ForeColorMatrix(i, 5) = oDivColor
                        If dictPainDataIncrease.ContainsKey(.Symbol) Then
                            listDataInc = dictPainDataIncrease.Item(.Symbol)
                            For Each oDataIncrease In listDataInc
                                ' Numeric values are shown with five decimals, so "1234.5" becomes
                                ' "1,234.50000"; other text is shown as received, all in
                                ' ValueColor.
                                If IsNumeric(oDataIncrease.ValInc) Then

                                    oGridlist.TextMatrix(i, oDataIncrease.ColInc) = Format(CDec(oDataIncrease.ValInc), "#,##0.00000")
                                Else

                                    oGridlist.TextMatrix(i, oDataIncrease.ColInc) = oDataIncrease.ValInc
                                End If

                                oGridlist.ForeColorMatrix(i, oDataIncrease.ColInc) = ValueColor
                            Next
                        End If

                        i += 1
                    End With
                Next

                ' Re-applies an active column sort to the new rows. TypeSorting is switched before
                ' SortProcess is called with the current sort column.
                If oGridlist.CurrentColumnSort IsNot Nothing Then
                    If oGridlist.TypeSorting = Libraries.StockGridView.StockGridList.TypeSort.DESC Then
                        oGridlist.TypeSorting = Libraries.StockGridView.StockGridList.TypeSort.ASC
                    Else
                        oGridlist.TypeSorting = Libraries.StockGridView.StockGridList.TypeSort.DESC
                    End If
                    oGridlist.SortProcess(oGridlist.CurrentColumnSort)
                End If
            End If

        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        Finally
            ' Before loading, nothing is painted here; LoadControl's Finally block repaints
            ' instead.
            If bLoaded Then
                PictureBox1.Refresh()
            End If

        End Try
    End Sub
    ''' <summary>
    ''' A trade (LE) of a fund on the list: its NAV column takes the traded price, and its change
    ''' column the change from the previous NAV, coloured as AddDataToGrid colours them. Other
    ''' messages and funds not listed change nothing.
    ''' </summary>
    Public Sub DataIn(ByVal strMessage As String)
        Try
            Dim oMsg As New Libraries.BroadcastMsg.Message
            oMsg.DataInMsg(strMessage)
            If oMsg.MsgType <> "LE" Then Exit Sub
            Dim strSymbol As String = oMsg.GetValue(Libraries.BroadcastMsg.Message.SET_LE.Share).Trim.ToUpper
            ' Keys in dictSymbols are trimmed upper-case symbols, so the message symbol is
            ' normalised the same way. Symbols not in the last screening result stop here.
            If Not dictSymbols.ContainsKey(strSymbol) Then Exit Sub
            With dictSymbols(strSymbol)
                ' The price goes through ConvertStringToDouble, so a blank price sets Nav to 0,
                ' and text that is not a number throws to the handler before any cell changes. For
                ' example, PreNav 10.0000 and a price of 10.25 give chg 0.25, shown as 0.2500 in
                ' UpColor.
                .Nav = ConvertStringToDouble(oMsg.GetValue(Libraries.BroadcastMsg.Message.SET_LE.ExcPrice))
                .chg = .Nav - .PreNav
                Dim oColor As Color = If(.chg > 0, UpColor, If(.chg < 0, DownColor, NoChgColor))
                ' Sorting moves the rows, so the fund's row is found by its symbol.
                For i As Integer = 2 To oGridlist.Rows
                    ' Every row showing the symbol is updated, not just the first one found.
                    If oGridlist.TextMatrix(i, 1) = strSymbol Then
                        oGridlist.TextMatrix(i, 2) = CStr(.Nav)
                        oGridlist.TextMatrix(i, 3) = .chg.ToString("#,##0.0000")
                        ' Only columns 1 to 3 take the new colour; the return and indicator
                        ' columns keep the values and colours from the last screening.
                        For j As Integer = 1 To 3
                            oGridlist.ForeColorMatrix(i, j) = oColor
                        Next
                    End If
                Next
            End With
            ' One repaint after all matching rows change, and none before the control has loaded.
            If bLoaded Then PictureBox1.Refresh()
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Forwards an error to the host through SendErrorMsg; an exception thrown by a handler of that
    ''' event is swallowed so error reporting cannot raise a new error.
    ''' </summary>
    Public Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal strErrorMsg As String)
        Try
            RaiseEvent SendErrorMsg(strMethodName, strErrorMsg)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Turns the toolbar selections into a new screening run, only when loaded and idle. It resets
    ''' the ids, then a first matching branch picks the fund type, indicator and profile. It then
    ''' chooses how to rebuild the conditions, sends the request and tells the host which selection
    ''' was used.
    ''' </summary>
    Private Sub tsbtnScreener_Click(sender As System.Object, e As System.EventArgs) Handles tsbtnScreener.Click
        Dim bResult As Boolean = False
        Dim oSelected As clsCriteria
        Dim oSelectedFundBroker As FundBrokerItem
        Dim oSelectFundCategory As clsFundCategoryItem
        Dim oSelectHeaderCategory As clsFundHeaderCategoryItem
        Dim oSelectHeaderTax As clsFundHeaderTaxItem
        Dim oSelectFundTax As clsFundTaxAllowanceItem
        Dim oSelectIndicator As clsIndicator
        Dim oPeriod As clsPeriods
        Dim strIndicatorId As String
        Try
            bResult = False
            ' Ignored while a request is in flight, so a second click cannot start an overlapping
            ' request.
            If bLoaded AndAlso bIsGetWs Then
                oSelectFundCategory = Nothing
                oSelectFundTax = Nothing
                oSelected = Nothing
                oPeriod = Nothing
                oSelectedFundBroker = Nothing
                oSelectHeaderCategory = Nothing
                oSelectHeaderTax = Nothing
                oSelectIndicator = Nothing
                ' The previous indicator is remembered so the code can tell below whether it
                ' changed, which decides how the conditions are rebuilt.
                strIndicatorId = IndicatorId
                IndicatorId = ""
                FundTypeId = ""
                SaveFundTypeId = ""
                SavePeriodId = ""
                PeriodId = ""
                AssetManagement = ""
                ' Only a FundBrokerItem counts; the placeholder text leaves no broker chosen, and
                ' AssetManagement is then sent as "".
                If cmbAssetMenagement.SelectedItem IsNot Nothing AndAlso TypeOf cmbAssetMenagement.SelectedItem Is FundBrokerItem Then
                    oSelectedFundBroker = DirectCast(cmbAssetMenagement.SelectedItem, FundBrokerItem)
                End If
                ' The indicator is read here for every path; "0" means the placeholder or no
                ' indicator.
                If tscmbIndicator.SelectedItem IsNot Nothing AndAlso TypeOf tscmbIndicator.SelectedItem Is clsIndicator Then
                    oSelectIndicator = DirectCast(tscmbIndicator.SelectedItem, clsIndicator)
                    IndicatorId = oSelectIndicator.KeyId.ToString()

                Else
                    IndicatorId = "0"
                End If
                If tscmbFund.SelectedItem IsNot Nothing Then
                    ' The empty Then branch takes plain text entries that contain neither "----"
                    ' nor "other", as well as blank ones; they set nothing here. Category and tax
                    ' items, and entries whose text contains "----" or "other", go to the branch
                    ' below.
                    If Not TypeOf tscmbFund.SelectedItem Is clsFundCategoryItem AndAlso Not TypeOf tscmbFund.SelectedItem Is clsFundTaxAllowanceItem AndAlso (tscmbFund.SelectedItem.ToString.Trim = "" OrElse InStr(tscmbFund.SelectedItem.ToString, "----", CompareMethod.Text) <= 0) AndAlso (tscmbFund.SelectedItem.ToString.Trim = "" OrElse InStr(tscmbFund.SelectedItem.ToString.ToLower, "other", CompareMethod.Text) <= 0) Then


                    ElseIf Not bResult Then
                        ' A tax item sends its description as FundType and keeps its type as
                        ' FundTypeId; a category item uses CatId for both.
                        If TypeOf tscmbFund.SelectedItem Is clsFundTaxAllowanceItem Then
                            oSelectFundTax = DirectCast(tscmbFund.SelectedItem, clsFundTaxAllowanceItem)
                            SaveFundTypeId = oSelectFundTax.tax_allowance_desc
                            FundTypeId = oSelectFundTax.tax_allowance_type
                        ElseIf TypeOf tscmbFund.SelectedItem Is clsFundCategoryItem Then
                            oSelectFundCategory = DirectCast(tscmbFund.SelectedItem, clsFundCategoryItem)
                            SaveFundTypeId = oSelectFundCategory.CatId
                            FundTypeId = oSelectFundCategory.CatId
                        ElseIf TypeOf tscmbFund.SelectedItem Is clsFundHeaderCategoryItem Then
                            oSelectHeaderCategory = DirectCast(tscmbFund.SelectedItem, clsFundHeaderCategoryItem)
                            SaveFundTypeId = ""
                            ' A header category sends all its member CatIds joined with ", ", for
                            ' example "1, 2, 3", while FundTypeId keeps the header's own text.
                            For Each oCategoryItem As clsFundCategoryItem In oSelectHeaderCategory.cate_symbol.Values
                                SaveFundTypeId = SaveFundTypeId & oCategoryItem.CatId & ", "
                            Next
                            ' The trailing ", " is cut off. A header with no members gives a
                            ' negative length, which throws, and the click ends in the handler
                            ' without a request.
                            SaveFundTypeId = SaveFundTypeId.Substring(0, SaveFundTypeId.Length - 2)
                            FundTypeId = tscmbFund.SelectedItem.ToString.Trim
                        ElseIf TypeOf tscmbFund.SelectedItem Is clsFundHeaderTaxItem Then
                            oSelectHeaderTax = DirectCast(tscmbFund.SelectedItem, clsFundHeaderTaxItem)
                            SaveFundTypeId = ""
                            For Each oTaxItem As clsFundTaxAllowanceItem In oSelectHeaderTax.tax_symbol.Values
                                SaveFundTypeId = SaveFundTypeId & oTaxItem.tax_allowance_desc & ", "
                            Next
                            SaveFundTypeId = SaveFundTypeId.Substring(0, SaveFundTypeId.Length - 2)
                            FundTypeId = tscmbFund.SelectedItem.ToString.Trim
                        Else
                            SaveFundTypeId = tscmbFund.SelectedItem.ToString.Trim
                            FundTypeId = tscmbFund.SelectedItem.ToString.Trim
                        End If
                        ' This first branch records the profile name but not its conditions, so
                        ' Condition keeps its current value.
                        If tscmbProfile.SelectedItem IsNot Nothing AndAlso TypeOf tscmbProfile.SelectedItem Is clsCriteria Then
                            oSelected = DirectCast(tscmbProfile.SelectedItem, clsCriteria)
                            SaveCriteria = oSelected.CriteriaName
                        End If
                        bResult = True
                    End If
                End If

                ' Reached only when the fund branch did not apply and an indicator is chosen. Here
                ' a profile's conditions do replace Condition.
                If tscmbIndicator.SelectedItem IsNot Nothing AndAlso TypeOf tscmbIndicator.SelectedItem Is clsIndicator AndAlso Not bResult Then
                    oSelectIndicator = DirectCast(tscmbIndicator.SelectedItem, clsIndicator)
                    IndicatorId = oSelectIndicator.KeyId.ToString

                    If tscmbFund.SelectedItem IsNot Nothing Then
                        ' Only a category item or a "----" separator entry sets the fund type
                        ' here; other entries leave it blank.
                        If TypeOf tscmbFund.SelectedItem Is clsFundCategoryItem OrElse (tscmbFund.SelectedItem.ToString.Trim <> "" AndAlso InStr(tscmbFund.SelectedItem.ToString, "----", CompareMethod.Text) > 0) Then
                            If TypeOf tscmbFund.SelectedItem Is clsFundCategoryItem Then
                                oSelectFundCategory = DirectCast(tscmbFund.SelectedItem, clsFundCategoryItem)
                                SaveFundTypeId = oSelectFundCategory.CatId
                                FundTypeId = oSelectFundCategory.CatId
                            Else
                                SaveFundTypeId = tscmbFund.SelectedItem.ToString.Trim
                                FundTypeId = tscmbFund.SelectedItem.ToString.Trim
                            End If
                        End If
                    End If
                    If tscmbProfile.SelectedItem IsNot Nothing AndAlso TypeOf tscmbProfile.SelectedItem Is clsCriteria Then
                        oSelected = DirectCast(tscmbProfile.SelectedItem, clsCriteria)
                        SaveCriteria = oSelected.CriteriaName
                        Condition = oSelected.Conditions
                    End If
                    bResult = True

                End If

                'Asset management
                If oSelectedFundBroker IsNot Nothing Then
                    ' The broker choice is applied on every path, independent of which branch
                    ' matched.
                    AssetManagement = oSelectedFundBroker.UniqueId
                Else
                    AssetManagement = ""
                End If

                ' Last resort when no earlier branch matched and only a profile is chosen. No fund
                ' selection clears the fund type, and the indicator is read again.
                If tscmbProfile.SelectedItem IsNot Nothing AndAlso TypeOf tscmbProfile.SelectedItem Is clsCriteria AndAlso Not bResult Then
                    oSelected = DirectCast(tscmbProfile.SelectedItem, clsCriteria)
                    SaveCriteria = oSelected.CriteriaName
                    Condition = oSelected.Conditions
                    ' Without a fund selection, both fund ids are cleared.
                    If tscmbFund.SelectedItem IsNot Nothing Then
                        If TypeOf tscmbFund.SelectedItem Is clsFundCategoryItem OrElse (tscmbFund.SelectedItem.ToString.Trim <> "" AndAlso InStr(tscmbFund.SelectedItem.ToString, "----", CompareMethod.Text) > 0) Then
                            If TypeOf tscmbFund.SelectedItem Is clsFundCategoryItem Then
                                oSelectFundCategory = DirectCast(tscmbFund.SelectedItem, clsFundCategoryItem)
                                SaveFundTypeId = oSelectFundCategory.CatId
                                FundTypeId = oSelectFundCategory.CatId
                            Else
                                SaveFundTypeId = tscmbFund.SelectedItem.ToString.Trim
                                FundTypeId = tscmbFund.SelectedItem.ToString.Trim
                            End If
                        End If
                    Else
                        SaveFundTypeId = ""
                        FundTypeId = ""
                    End If
                    If tscmbIndicator.SelectedItem IsNot Nothing AndAlso TypeOf tscmbIndicator.SelectedItem Is clsIndicator Then
                        oSelectIndicator = DirectCast(tscmbIndicator.SelectedItem, clsIndicator)
                        IndicatorId = oSelectIndicator.KeyId.ToString
                    Else
                        IndicatorId = "0"
                    End If
                    bResult = True
                End If

                ' When the indicator is unchanged, the conditions are parsed from Condition. When
                ' it changed, they are rebuilt per period for the new indicator, and Condition is
                ' regenerated from that list, so the request and any later save use the new
                ' columns.
                If IndicatorId = strIndicatorId Then
                    InitialConditions(Condition)
                Else
                    InitialConditions(Condition, True)
                    Condition = GetIndicatorList()
                End If
                ' Sent after the conditions are rebuilt, because InitialParameter serializes
                ' oConditions.
                GetWebService()
                ' The host is told only when something concrete was chosen; bCheckScreener makes
                ' the next condition-dialog open reload from the period list.
                If oSelected IsNot Nothing OrElse oSelectFundCategory IsNot Nothing OrElse (TypeOf tscmbFund.SelectedItem Is String AndAlso InStr(tscmbFund.SelectedItem.ToString, "----", CompareMethod.Text) > 0) OrElse oSelectIndicator IsNot Nothing Then
                    bCheckScreener = True
                    RaiseEvent SelectProfileChange(oSelected, FundTypeId, oSelectIndicator)
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' A double-click on a data row that shows a symbol raises DoubleClickColumn with the trimmed
    ''' symbol and the clicked row and column. It does nothing during a request.
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        Dim lRow As Integer = 0
        RaiseEvent Activated()
        If bIsGetWs AndAlso oGridlist.OnMouseDown(e.X, e.Y) Then
            lRow = oGridlist.RowSel
            ' Row 1 is the condition-text header row, so only rows from 2 can raise the event.
            If lRow > 1 AndAlso oGridlist.TextMatrix(lRow, 1) <> "" Then
                RaiseEvent DoubleClickColumn(oGridlist.TextMatrix(lRow, 1).Trim, oGridlist.RowSel, oGridlist.ColSel)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Left-clicking a symbol in column 1 starts a drag with the symbol and its current text
    ''' colour. Right-clicking anywhere raises OpenWith, with the row's symbol on a data row or ""
    ''' elsewhere. Clicks during a request only raise OpenWith("") on right-click.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Dim lRow As Integer = 0
        RaiseEvent Activated()
        PictureBox1.Focus()
        If bIsGetWs AndAlso oGridlist IsNot Nothing AndAlso oGridlist.OnMouseDown(e.X, e.Y) Then
            lRow = oGridlist.RowSel
            If lRow >= 2 AndAlso oGridlist.TextMatrix(lRow, 1) <> "" Then
                ' Dragging starts only from the symbol column; left clicks on other columns of a
                ' data row do nothing beyond activation.
                If e.Button = System.Windows.Forms.MouseButtons.Left AndAlso oGridlist.ColSel = 1 Then
                    RaiseEvent Drag(oGridlist.TextMatrix(lRow, 1).ToString.Trim, oGridlist.ForeColorMatrix(lRow, 1))
                ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then
                    RaiseEvent OpenWith(oGridlist.TextMatrix(lRow, 1).ToString.Trim)
                End If
            Else
                ' A right-click on a header or blank row still raises OpenWith, with no symbol.
                If e.Button = System.Windows.Forms.MouseButtons.Right Then
                    RaiseEvent OpenWith("")
                End If
            End If
        Else
            If e.Button = System.Windows.Forms.MouseButtons.Right Then
                RaiseEvent OpenWith("")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hides the symbol tooltip when the pointer leaves a symbol cell. The Finally block turns the
    ''' tooltip off on every path, including the early exits.
    ''' </summary>
    Private Sub oGridlist_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridlist.MouseLeave
        Dim bRemoveTooltip As Boolean = False
        Try
            If Not oGridlist Is Nothing Then
                RaiseEvent MouseLeaveColumn(False)

                ' Nothing more is done when the tooltip is already off, during a request, or above
                ' the header rows; Finally still deactivates it.
                If ToolTip1.Active Then
                    If Not bIsGetWs Then
                        Exit Sub
                    ElseIf Row < 1 Then
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If

                ' The cursor reset applies only when leaving a column-1 cell whose symbol is in
                ' dictSymbols.
                If Row > 1 AndAlso Col = 1 AndAlso oGridlist.TextMatrix(Row, Col).Trim <> "" Then
                    If Not dictSymbols Is Nothing AndAlso dictSymbols.ContainsKey(oGridlist.TextMatrix(Row, Col).Trim.ToUpper) Then
                        bRemoveTooltip = True
                        PictureBox1.Cursor = Cursors.Default
                    End If
                End If
                If bRemoveTooltip Then
                    ToolTip1.Active = False
                    ToolTip1.SetToolTip(PictureBox1, "") 'Clear Text
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        Finally
            ' Runs even after an early Exit Sub, so the tooltip ends up off after every leave.
            ToolTip1.Active = False
        End Try
    End Sub
    ''' <summary>
    ''' Reports header captions to the host and sets the pointer: a hand over the NAV and change
    ''' cells, and a fund-name tooltip over listed symbols. Because Finally turns the tooltip on
    ''' after every move outside the header, a new name is set only after MouseLeave or a header
    ''' move has turned it off.
    ''' </summary>
    Private Sub oGridlist_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridlist.MouseOver
        Dim bReturn As Boolean = False
        Dim strFullName As String = ""
        Dim bShow As Boolean = False
        Try
            If Not oGridlist Is Nothing Then
                strFullName = ""
                bShow = False
                ' Over the header row the tooltip is cleared and turned off. Non-numeric header
                ' text is reported, and the early exit skips the re-activation in Finally.
                If Row <= 0 Then
                    bReturn = True
                    ToolTip1.SetToolTip(PictureBox1, "") 'Clear Text
                    ToolTip1.Active = False
                    If oGridlist.TextMatrix(Row, Col) <> "" AndAlso Not IsNumeric(oGridlist.TextMatrix(Row, Col)) Then
                        RaiseEvent MouseOverColumn(Trim(oGridlist.TextMatrix(Row, Col)))
                    End If
                    Exit Sub
                End If
                ' Column 3 on any row, and column 2 on a row that has a symbol, show a hand
                ' cursor, matching the underlined cells set by AddDataToGrid.
                If (Row >= 1 AndAlso Col = 3) OrElse (Col = 2 AndAlso oGridlist.TextMatrix(Row, 1) <> "") Then
                    PictureBox1.Cursor = Cursors.Hand
                ElseIf Row >= 1 AndAlso Col = 1 AndAlso oGridlist.TextMatrix(Row, Col).Trim <> "" AndAlso Not dictSymbols Is Nothing AndAlso dictSymbols.ContainsKey(oGridlist.TextMatrix(Row, Col).Trim.ToUpper) Then
                    strFullName = dictSymbols.Item(oGridlist.TextMatrix(Row, Col).Trim.ToUpper).FullName
                    bShow = True
                    PictureBox1.Cursor = Cursors.Default
                Else
                    PictureBox1.Cursor = Cursors.Default
                End If
                'Column
                If Row <= 0 AndAlso oGridlist.TextMatrix(Row, Col) <> "" AndAlso Not IsNumeric(oGridlist.TextMatrix(Row, Col)) Then
                    RaiseEvent MouseOverColumn(Trim(oGridlist.TextMatrix(Row, Col)))
                Else
                    RaiseEvent MouseOverColumn("")
                End If
                'Hide ToolTips
                If ToolTip1.Active Then Exit Sub
                'Show ToolTips
                If bShow AndAlso m_ToolTip Then
                    ' The tooltip is shown only when a symbol was found and m_ToolTip is on.
                    ToolTip1.SetToolTip(PictureBox1, strFullName)
                    ToolTip1.Active = True
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        Finally
            ' Every path except the header-row exit leaves the tooltip active.
            If Not bReturn Then
                ToolTip1.Active = True
            End If
        End Try
    End Sub
    Private Sub ToolStripSeparator1_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles ToolStripSeparator1.MouseDown
        RaiseEvent Activated()
    End Sub

    Private Sub tsTopMenu_Click(sender As System.Object, e As System.EventArgs) Handles tslblFilter.Click, tsTopMenu.Click
        RaiseEvent Activated()
    End Sub

    Private Sub ucFundRanking_MouseWheel(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseWheel

        ' The control's own wheel events are passed to the grid so that it scrolls.
        oGridlist.OnMouseWheel(sender, e)
    End Sub
    ''' <summary>
    ''' Selects the indicator combo entry at index, and only when it differs, so
    ''' SelectedIndexChanged is not raised for the item already selected.
    ''' </summary>
    Public Sub SelectedIndicator(ByVal index As Integer)
        Try
            If index <> tscmbIndicator.SelectedIndex Then
                tscmbIndicator.SelectedIndex = index
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds oConditions with one ordering condition per period for the selected indicator, and
    ''' returns them in the text form AppendCondition writes. tsbtnScreener_Click stores the result
    ''' in Condition after the indicator changes.
    ''' </summary>
    Public Function GetIndicatorList()
        Dim oCondition As clsCondition = Nothing
        Dim oConditionControl As ConditionControl = Nothing

        Dim strRet As String = ""
        Dim strReturn As String = ""
        Dim sb As System.Text.StringBuilder
        sb = New System.Text.StringBuilder
        Try
            oConditions.Conditions.Clear()
            Dim strName = "Return (%)"
            Dim intIndicator = 0
            ' With an indicator chosen, the first two periods get HideCol No and the rest Yes;
            ' with none, every period is named "Return (%)" and gets Yes. For periods A, B and C
            ' and indicator X, the text holds "X A", "X B" and "X C" entries with Seq 0, 1 and 2.
            If TypeOf tscmbIndicator.SelectedItem Is clsIndicator Then
                strName = tscmbIndicator.SelectedItem.ToString
                intIndicator = 2
            End If
            Dim strPeriod As String
            Dim i = 0
            For Each strPeriod In dictPeriod.Keys
                Dim oConPeriod = New clsCondition

                With oConPeriod
                    .Seq = i
                    .Tag = strName & " " & strPeriod
                    .Comparision = enumComparisons.None
                    .Value1 = FormatNumber("")
                    .Value2 = FormatNumber("")
                    .SortType = enumSortType.None
                    .Display = GetBooleanByString("Y")
                    .Permission = enumPermission.Useable
                    .ControlType = enumControlType.Ordering
                    .Sortable = GetBooleanByString("Y")
                    .ConditionList = "0"
                    .ValueList = ""
                    .strDisplay = strName & " " & strPeriod
                    If i < intIndicator Then
                        .HideCol = enumHideCol.No
                    Else
                        .HideCol = enumHideCol.Yes
                    End If
                End With

                ' The text and the in-memory list are built in the same pass, so they always
                ' describe the same conditions.
                AppendCondition(sb, i, oConPeriod)

                oConditions.Conditions.Add(oConPeriod)
                i = i + 1
            Next
            strReturn = sb.ToString
            NormalizeString(strReturn)

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try

        Return strReturn
    End Function

    ''' <summary>
    ''' Choosing a saved profile moves the indicator combo to that profile's indicator, which the
    ''' Screener click then reads.
    ''' </summary>
    Private Sub tscmbProfile_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles tscmbProfile.SelectedIndexChanged
        Try
            Dim oSelected As clsCriteria = Nothing
            If tscmbProfile.SelectedItem IsNot Nothing AndAlso TypeOf tscmbProfile.SelectedItem Is clsCriteria Then
                oSelected = DirectCast(tscmbProfile.SelectedItem, clsCriteria)
                ' FundIndicator is used as a combo index, so "0" selects the placeholder. A value
                ' that is not a number or is past the last item throws, the handler reports it,
                ' and the indicator stays as it was.
                tscmbIndicator.SelectedIndex = CInt(oSelected.FundIndicator)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
End Class
