' Runs a scan screen that asks a web service for the symbols matching a list of fundamental
' conditions and shows them in a StockGridList drawn onto PictureBox1. The host sets the
' properties and a condition string, then calls LoadControl, which builds the header and sends the
' first request through GetWebService. ws_ReturnValueCompleted parses the reply into oSymbols,
' dictSymbols and dictPainDataIncrease, and AddDataToGrid paints the rows; DataIn then updates
' prices of listed symbols from broadcast "LE" messages. bIsGetWs is shared state that blocks
' clicks, paging, loads and live updates while a request is outstanding. Criteria profiles are
' listed in tscmbProfile and edited in a modal frmConditionScan whose changes are passed back as
' events.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.WebService.wsRef
Imports TorneRel.Libraries.BroadcastMsg
Imports System.Drawing.Drawing2D
Imports TorneRel.Libraries.EncryptCharacter

''' <summary>
''' Grid layout used throughout: row 0 holds column names, row 1 holds each condition's text, and
''' symbol rows start at 2. Columns count from 1: column 1 is the symbol, 2 the last price, 3 the
''' change, and condition columns start at arrColName.Length.
''' </summary>
Public Class wcScanTopFundamental

#Region "Variable"

    'Webservice
    Private WithEvents ws As Service

    'Message
    Private oMsg As TorneRel.Libraries.BroadcastMsg.Message

    'Loaded
    Public bLoaded As Boolean

    'Grid
    Public WithEvents oGridlist As StockGridList
    ''' <summary>
    ''' Symbols of the current result in the order the service returned them; this order decides the
    ''' grid rows, while dictSymbols holds the same objects keyed by symbol for lookups in DataIn.
    ''' </summary>
    Private oSymbols As clsSymbols
    Public dictSymbols As Dictionary(Of String, clsSymbol)    'Keep Data by using dictionary
    ''' <summary>
    ''' True when no request is in flight. GetWebService sets it false once a request is sent and
    ''' ws_ReturnValueCompleted sets it back; while it is false, mouse actions, paging, the Load
    ''' button, new requests and DataIn updates are all ignored.
    ''' </summary>
    Private bIsGetWs As Boolean = True

    'Paging
    Private intMaxPages As Integer = 1
    ''' <summary>
    ''' Zero-based index of the checked page button; the page button text is this index plus one.
    ''' GetWebService resets it to 0 on every request.
    ''' </summary>
    Private intCurPageIdx As Integer

    'Industry
    Public dictIndustry As Dictionary(Of String, clsSymbolType)

    'Sector
    Public dictSectors As Dictionary(Of String, clsSymbolType)

    'Condition & Criteria
    Public dictIPO As Dictionary(Of String, Single)
    ''' <summary>
    ''' The active conditions, filled and sorted by InitialConditions; they decide the condition
    ''' columns, the request string and the sub-header text in row 1.
    ''' </summary>
    Public oConditions As clsConditions
    Public oDefaultConditions As clsConditions
    Public oProfileCondition As clsConditions

    'Column Width
    Private arrMinColWidth(9) As Double
    ''' <summary>
    ''' Eleven slots, 0 to 10; SetTextColWidth fills the first four.
    ''' </summary>
    Private arrTextColWidth(10) As String

    'Increase
    Public oIncreaseCondition As clsConditions
    ''' <summary>
    ''' Maps each condition tag, lower-cased, to its grid column. Built once by SetSequentNewColumn,
    ''' renumbered by MoveGridlist, and used to place the extra values of a reply.
    ''' </summary>
    Private dictIncrease As Dictionary(Of String, clsColumnScan) = New Dictionary(Of String, clsColumnScan)

    'Property
    Private strUrl As String
    ''' <summary>
    ''' Sent as the first argument of every scan request.
    ''' </summary>
    Private strKeyAuth As String
    Private bAutoComplete As Boolean
    Private bFlash As Boolean
    Private bToolTip As Boolean
    Private oUpColor As System.Drawing.Color
    Private oNoChgColor As System.Drawing.Color
    Private oDownColor As System.Drawing.Color
    Private oFlashColor As System.Drawing.Color
    Private oCeilingColor As System.Drawing.Color
    Private oFloorColor As System.Drawing.Color
    Private oBgColor As System.Drawing.Color
    Private oGridColor As System.Drawing.Color
    Private oHeaderBgColor As System.Drawing.Color
    Private oFontHeaderColor As System.Drawing.Color
    Private oSortHeaderBgColor As System.Drawing.Color
    Private oValueColor As System.Drawing.Color
    Private eSymbolType As enumSymbolType = enumSymbolType.TypeAll
    ''' <summary>
    ''' Second part of the request string; for industry and sector scans InitialParameter replaces
    ''' it with the number looked up by name.
    ''' </summary>
    Private strSubSymbolType As String = "0"
    Private strListOfIndustry As String
    Private strListOfSector As String
    Private strSector As String
    Private strIndustry As String
    Private strFontName As String
    Private intFontSize As Integer
    Private intRows As Integer
    Private oSubHeaderBgColor As System.Drawing.Color
    ''' <summary>
    ''' Cleared before each request and filled from the first record of the reply.
    ''' </summary>
    Private strDateResult As String
    ''' <summary>
    ''' Name of the selected profile; "Select Criteria" or an empty value means the conditions are
    ''' not a saved profile.
    ''' </summary>
    Private strSaveCriteria As String
    Private strCondition As String
    Private strDefaultProfileName As String

    'Page Button
    Private dictRemove As Dictionary(Of Object, Object)

    'Result
    Private bRemoveRow As Boolean = True
    ''' <summary>
    ''' Decodes the symbol field of each reply record.
    ''' </summary>
    Private oEncryptDecrypt As New TorneRel.Libraries.EncryptCharacter.EncryptCharacter
    ''' <summary>
    ''' Symbol to the extra condition values of the last reply, each with its target column; cleared
    ''' before each request and read by AddDataToGrid when painting rows.
    ''' </summary>
    Private dictPainDataIncrease As New Dictionary(Of String, List(Of clsDataIncrease))
    ''' <summary>
    ''' Working list shared by ws_ReturnValueCompleted, which makes a new one per record, and
    ''' AddDataToGrid, which reads it back.
    ''' </summary>
    Private listDataInc As List(Of clsDataIncrease)

#End Region

#Region "Event"
    Public Event ItemChange()                       'Change from scrollbar,paging button
    Public Event SendErrorMsg(ByVal strMethodName As String, ByVal strErrorMsg As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event Drag(ByVal strSymbol As String, ByVal oColor As System.Drawing.Color)
    Public Event OpenWith(ByVal strSymbol As String)
    ''' <summary>
    ''' Raised on a double click over a symbol row, with the trimmed symbol and the clicked row and
    ''' column.
    ''' </summary>
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer)
    Public Event Activated()
    ''' <summary>
    ''' EnableLoading is raised when a request goes out and Disableloading when its reply has been
    ''' handled.
    ''' </summary>
    Public Event EnableLoading()
    Public Event Disableloading()
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event AddProfile(ByVal oCriteria As clsCriteria)
    Public Event RemoveProfile(ByVal oCriteria As clsCriteria)
    ''' <summary>
    ''' Raised by the Load button after a chosen profile has been applied and its scan requested.
    ''' </summary>
    Public Event SelectProfileChange(ByVal oCriteria As clsCriteria)
#End Region

#Region "Property"
    Public Property DefaultProfileName As String
        Get
            Return strDefaultProfileName
        End Get
        Set(ByVal value As String)
            strDefaultProfileName = value
        End Set
    End Property

    Public Property IsSupportDRGroup As Boolean
        Get
            Return bIsSupportDRGroup
        End Get
        Set(ByVal value As Boolean)
            bIsSupportDRGroup = value
        End Set
    End Property

    Public Property IsSupportDRxGroup As Boolean
        Get
            Return bIsSupportDRxGroup
        End Get
        Set(ByVal value As Boolean)
            bIsSupportDRxGroup = value
        End Set
    End Property

    Public Property IsSupportSETTHSIChangeName As Boolean
        Get
            Return bIsSupportSETTHSIChangeName
        End Get
        Set(ByVal value As Boolean)
            bIsSupportSETTHSIChangeName = value
        End Set
    End Property

    Public Property IsSupportSET50FF As Boolean
        Get
            Return bIsSupportSET50FF
        End Get
        Set(ByVal value As Boolean)
            bIsSupportSET50FF = value
        End Set
    End Property

    Public Property IsSupportSET100FF As Boolean
        Get
            Return bIsSupportSET100FF
        End Get
        Set(ByVal value As Boolean)
            bIsSupportSET100FF = value
        End Set
    End Property
    ''' <summary>
    ''' Label that GetConditionText shows for TypeSETTHSI when IsSupportSETTHSIChangeName is set;
    ''' SET50FFUseName and SET100FFUseName are shown for their types without such a switch.
    ''' </summary>
    Public Property SETTHSIUseName As String
        Get
            Return strSETTHSIUseName
        End Get
        Set(ByVal value As String)
            strSETTHSIUseName = value
        End Set
    End Property

    Public Property SET50FFUseName As String
        Get
            Return strSET50FFUseName
        End Get
        Set(ByVal value As String)
            strSET50FFUseName = value
        End Set
    End Property

    Public Property SET100FFUseName As String
        Get
            Return strSET100FFUseName
        End Get
        Set(ByVal value As String)
            strSET100FFUseName = value
        End Set
    End Property

    ''' <summary>
    ''' Raw condition string last given to InitialConditions, which stores it even when parsing
    ''' fails; the Load button re-parses it when no profile object is selected.
    ''' </summary>
    Public Property Condition As String
        Get
            Return strCondition
        End Get
        Set(ByVal value As String)
            strCondition = value
        End Set
    End Property

    ''' <summary>
    ''' Profiles by name, read by InitialCriteriaProcess to fill the profile list;
    ''' SetCriteriaDefault writes the default profile into the same dictionary.
    ''' </summary>
    Public Property Criteria As Dictionary(Of String, clsCriteria)
        Get
            Return dictCriteria
        End Get
        Set(ByVal value As Dictionary(Of String, clsCriteria))
            dictCriteria = value
        End Set
    End Property

    Public Property SaveCriteria As String
        Get
            Return strSaveCriteria
        End Get
        Set(ByVal value As String)
            strSaveCriteria = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the stored date as dd/MM/yy when it parses as a date and the raw text otherwise, so
    ''' an empty value comes back empty; ws_ReturnValueCompleted relies on that to set the date once
    ''' per reply.
    ''' </summary>
    Public Property DateResult As String
        Get
            Dim oTemp As String = ""
            If IsDate(strDateResult) Then
                oTemp = CDate(strDateResult).ToString("dd/MM/yy")
            Else
                oTemp = strDateResult
            End If
            Return oTemp
        End Get
        Set(ByVal value As String)
            strDateResult = value
        End Set
    End Property

    Public Property SubHeaderBgColor As System.Drawing.Color
        Get
            Return oSubHeaderBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Colour changes made before LoadControl are only stored and applied later during
            ' loading; after loading, the header colours are re-applied and the box repainted.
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

    ''' <summary>
    ''' Number of blank rows DrawRow lays out and the page size used by CalPagesAndAddButton;
    ''' changing it redraws nothing by itself.
    ''' </summary>
    Public Property Rows As Integer
        Get
            Return intRows
        End Get
        Set(ByVal value As Integer)
            If intRows <> value Then
                intRows = value
            End If
        End Set
    End Property

    Public Property FontName As String
        Get
            Return strFontName
        End Get
        Set(ByVal value As String)
            ' After loading, a new font is pushed to the grid, the fixed column widths are
            ' recomputed and the box repainted; GetWidthColumnByString measures header text with
            ' this same font.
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

    Public Property FontSize As Integer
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

    Public Property SymbolType As enumSymbolType
        Get
            Return eSymbolType
        End Get
        Set(ByVal value As enumSymbolType)
            ' After loading, the condition form, if it exists, is told to refresh its symbol type
            ' view; the scan itself only changes on the next GetWebService.
            If eSymbolType <> value Then
                eSymbolType = value
                If bLoaded Then
                    If frmConditionSetting IsNot Nothing Then
                        frmConditionSetting.SetSymbolType()
                    End If
                End If
            End If
        End Set
    End Property

    Public Property SubSymbolType As String
        Get
            Return strSubSymbolType
        End Get
        Set(ByVal value As String)
            If strSubSymbolType <> value Then
                strSubSymbolType = value
            End If
        End Set
    End Property

    Public Property ListOfIndustry As String
        Get
            Return strListOfIndustry
        End Get
        Set(ByVal value As String)
            If strListOfIndustry <> value Then
                strListOfIndustry = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the profile combo of frmConditionSetting, so that form must already exist;
    ''' SetFormSetting and the Condition button create it.
    ''' </summary>
    Public Property ComboboxDealProfile As ComboBox
        Get
            Return frmConditionSetting.cmbProfile
        End Get
        Set(ByVal value As ComboBox)
            frmConditionSetting.cmbProfile = value
        End Set
    End Property

    Public Property ComboBoxProfile As ToolStripComboBox
        Get
            Return tscmbProfile
        End Get
        Set(ByVal value As ToolStripComboBox)
            tscmbProfile = value
        End Set
    End Property

    Public Property ListOfSector As String
        Get
            Return strListOfSector
        End Get
        Set(ByVal value As String)
            If strListOfSector <> value Then
                strListOfSector = value
            End If
        End Set
    End Property

    Public Property ValueColor As System.Drawing.Color
        Get
            Return oValueColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Recolours only the condition columns of symbol rows; the fixed columns take their
            ' colours from the price-change rule instead.
            If oValueColor <> value Then
                oValueColor = value
                If bLoaded Then
                    SetValueColor()
                End If
            End If
        End Set
    End Property

    Public Property SortHeaderBgColor As System.Drawing.Color
        Get
            Return oSortHeaderBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oSortHeaderBgColor <> value Then
                oSortHeaderBgColor = value
                If bLoaded Then
                    SetSortHeaderBgColor()
                End If
            End If
        End Set
    End Property

    Public Property Sector As String
        Get
            Return strSector
        End Get
        Set(ByVal value As String)
            If strSector <> value Then
                strSector = value
            End If
        End Set
    End Property

    Public Property Industry As String
        Get
            Return strIndustry
        End Get
        Set(ByVal value As String)
            If strIndustry <> value Then
                strIndustry = value
            End If
        End Set
    End Property

    Public Property FontHeaderColor As System.Drawing.Color
        Get
            Return oFontHeaderColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oFontHeaderColor <> value Then
                oFontHeaderColor = value
                If bLoaded Then
                    SetHeadTableFormat()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property HeaderBgColor As System.Drawing.Color
        Get
            Return oHeaderBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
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

    Public Property GridColor As System.Drawing.Color
        Get
            Return oGridColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oGridColor <> value Then
                oGridColor = value
                If bLoaded Then
                    SetGridColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property BgColor As System.Drawing.Color
        Get
            Return oBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oBgColor <> value Then
                oBgColor = value
                If bLoaded Then
                    SetBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FloorColor As System.Drawing.Color
        Get
            Return oFloorColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oFloorColor <> value Then
                ' Floor, Ceiling, Up, Down and NoChg colour changes all re-run SetFontColor, which
                ' recolours the fixed columns of every listed symbol.
                oFloorColor = value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property CeilingColor As System.Drawing.Color
        Get
            Return oCeilingColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oCeilingColor <> value Then
                oCeilingColor = value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property FlashColor As System.Drawing.Color
        Get
            Return oFlashColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oFlashColor <> value Then
                oFlashColor = value
                ' Unlike the other colours this is pushed to the grid straight away, whether or
                ' not the control is loaded.
                If oGridlist IsNot Nothing Then
                    oGridlist.FlashColor = oFlashColor
                End If
            End If
        End Set
    End Property

    Public Property DownColor As System.Drawing.Color
        Get
            Return oDownColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oDownColor <> value Then
                oDownColor = value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property NoChgColor As System.Drawing.Color
        Get
            Return oNoChgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oNoChgColor <> value Then
                oNoChgColor = value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property ToolStripTopMenu As ToolStrip
        Get
            Return tsTopMenu
        End Get
        Set(ByVal value As ToolStrip)
            tsTopMenu = value
        End Set
    End Property

    Public Property UpColor As System.Drawing.Color
        Get
            Return oUpColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oUpColor <> value Then
                oUpColor = value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property ToolTip As Boolean
        Get
            Return bToolTip
        End Get
        Set(ByVal value As Boolean)
            If bToolTip <> value Then
                bToolTip = value
            End If
        End Set
    End Property

    Public Property Flash As Boolean
        Get
            Return bFlash
        End Get
        Set(ByVal value As Boolean)
            If bFlash <> value Then
                bFlash = value
            End If
        End Set
    End Property

    Public Property AutoComplete As Boolean
        Get
            Return bAutoComplete
        End Get
        Set(ByVal value As Boolean)
            If bAutoComplete <> value Then
                bAutoComplete = value
            End If
        End Set
    End Property

    Public Property KeyAuth As String
        Get
            Return strKeyAuth
        End Get
        Set(ByVal value As String)
            If strKeyAuth <> value Then
                strKeyAuth = value
            End If
        End Set
    End Property

    Public Property PictureBox As PictureBox
        Get
            Return PictureBox1
        End Get
        Set(ByVal value As PictureBox)
            PictureBox1 = value
        End Set
    End Property

    Public WriteOnly Property SetIProxy As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            ' Connection setters forward their value to ws and are ignored while ws is Nothing.
            If ws IsNot Nothing Then
                ws.Proxy = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyTimeOut As Integer
        Set(ByVal value As Integer)
            If ws IsNot Nothing Then
                ws.Timeout = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive As Boolean
        Set(ByVal value As Boolean)
            If ws IsNot Nothing Then
                ws.MyKeepAlive = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            If ws IsNot Nothing Then
                ws.SoapVersion = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion As System.Version
        Set(ByVal value As System.Version)
            If ws IsNot Nothing Then
                ws.MyHttpVersion = value
            End If
        End Set
    End Property
    Public Property Url As String
        Get
            Return strUrl
        End Get
        Set(ByVal value As String)
            ' Stored and forwarded to ws only when it differs from the current value.
            If strUrl <> value Then
                strUrl = value
                If ws IsNot Nothing Then
                    ws.Url = strUrl
                End If
            End If
        End Set
    End Property

#End Region

#Region "Function"
    ''' <summary>
    ''' Lets other code report through the SendErrorMsg event; an exception thrown by a handler is
    ''' swallowed here.
    ''' </summary>
    Public Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal strErrorMsg As String)
        Try
            RaiseEvent SendErrorMsg(strMethodName, strErrorMsg)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Recolours columns 1 to 3 of each listed symbol, walking oSymbols in order with the row
    ''' counter starting at 2, so it matches rows by position. Columns 1 and 2 use the status
    ''' colour, column 3 only the sign of the change.
    ''' </summary>
    Private Sub SetFontColor()
        Dim i As Integer
        Dim oColor As Color
        Dim oSymbol As clsSymbol
        Try
            If oSymbols Is Nothing = False Then
                i = 2
                For intIndexRow As Integer = 0 To oSymbols.Symbols.Count - 1
                    If intIndexRow < oSymbols.Symbols.Count Then
                        oSymbol = oSymbols.Symbols(intIndexRow)
                        With oSymbol
                            ' Status colour rule shared with DataIn and AddDataToGrid: a zero last
                            ' price, or no previous close and no IPO price, counts as no change;
                            ' next a price at the ceiling or floor wins over the change sign.
                            ' Example: Last 15.00 equal to Ceiling 15.00 gives CeilingColor even
                            ' though Chg is positive.
                            If .Last = 0 OrElse (.Prev = 0 AndAlso .IPO = 0) Then
                                oColor = NoChgColor
                            ElseIf .Last = .Ceiling Then
                                oColor = CeilingColor
                            ElseIf .Last = .Floor Then
                                oColor = FloorColor
                            Else
                                oColor = GetCompareColor(0, .Chg)
                            End If
                            RefreshFontColor(i, 1, oColor)
                            RefreshFontColor(i, 2, oColor)

                            oColor = GetCompareColor(0, .Chg)
                            RefreshFontColor(i, 3, oColor)

                            i += 1
                        End With
                    End If
                Next
                ' With an empty result only the "No Matched." cell in row 2 is recoloured.
                If dictSymbols.Count = 0 Then
                    RefreshFontColor(2, 1, oNoChgColor)
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub SetBgColor()
        Try
            PictureBox1.BackColor = oBgColor
            oGridlist.BackColor = oBgColor
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        Try
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            RefMainApp = Me
            ' All collections and helpers are created here, before any property setter or
            ' LoadControl can use them.
            ws = New Service
            oGridlist = New StockGridList
            oMsg = New TorneRel.Libraries.BroadcastMsg.Message
            oSymbols = New clsSymbols
            dictSymbols = New Dictionary(Of String, clsSymbol)
            dictIPO = New Dictionary(Of String, Single)
            oConditions = New clsConditions
            oDefaultConditions = New clsConditions
            dictIndustry = New Dictionary(Of String, clsSymbolType)
            dictSectors = New Dictionary(Of String, clsSymbolType)
            oIncreaseCondition = New clsConditions
            oProfileCondition = New clsConditions
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Besides the grid colours it switches row selection off and cell and column borders on each
    ''' time it runs.
    ''' </summary>
    Private Sub SetGridColor()
        Try
            oGridlist.CanSelectionRow = False
            oGridlist.BorderColor = oGridColor
            oGridlist.Border = True
            oGridlist.ColumnBorderColor = oGridColor
            oGridlist.ColumnBorder = True
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub SetFont()
        Try
            oGridlist.FontName = strFontName
            oGridlist.FontSize = intFontSize
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lays out Rows blank rows from row 2 with the same cell formats AddDataToGrid gives real
    ''' rows, so an empty scan still shows an empty table; condition columns without Useable
    ''' permission keep their default alignment. The first loop re-applies the centred bold style to
    ''' row 1 of the condition columns.
    ''' </summary>
    Private Sub DrawRow()
        Dim j As Integer
        Dim intIndex As Integer
        Dim oColumnScan As clsColumnScan
        Try
            For j = arrColName.Length To oGridlist.Columns.Count
                oGridlist.TextAlignMatrix(1, j) = StockGridList.TextAlign.taCenterBottom
                oGridlist.FontBoldMatrix(1, j) = True
            Next
            'Draw Row
            For intIndex = 2 To Me.Rows + 1
                oGridlist.AddItem("")
                oGridlist.FormatStringMatrix(intIndex, 1) = ""
                oGridlist.TextAlignMatrix(intIndex, 1) = StockGridList.TextAlign.taLeft
                oGridlist.TextAlignMatrix(intIndex, 2) = StockGridList.TextAlign.taRightBottom
                oGridlist.TextUnderlineMatrix(intIndex, 2) = True
                oGridlist.FormatStringMatrix(intIndex, 2) = "#,##0.00"
                oGridlist.TextAlignMatrix(intIndex, 3) = StockGridList.TextAlign.taRightBottom
                oGridlist.FormatStringMatrix(intIndex, 3) = "#,##0.00"
                oGridlist.TextUnderlineMatrix(intIndex, 3) = True
                For Each oColumnScan In dictIncrease.Values
                    If oColumnScan.Permission = enumPermission.Useable Then
                        oGridlist.TextAlignMatrix(intIndex, oColumnScan.IdxCol) = StockGridList.TextAlign.taRightBottom
                    End If
                Next
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Measures the text with the current FontName and FontSize and adds 60 pixels of padding: a
    ''' header measuring 80 pixels gets 140. Returns 0 when measuring fails.
    ''' </summary>
    Private Function GetWidthColumnByString(ByVal InputWidth As String) As Decimal
        Dim oReturn As Decimal = 0
        Try
            Dim stringSize As New SizeF
            Using font As New Font(FontName, FontSize)
                stringSize = TextRenderer.MeasureText(InputWidth, font)
            End Using
            oReturn = CDec(stringSize.Width + 60)
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
        Return oReturn
    End Function

    ''' <summary>
    ''' Appends one column per condition, in the current order of oConditions, named by its display
    ''' text and sized from that text; these columns sort as numbers.
    ''' </summary>
    Private Sub DrawHeadTable_New()
        Dim oCondition As clsCondition
        Dim oReturn As Decimal = 0
        Try
            For Each oCondition In oConditions.Conditions
                oReturn = GetWidthColumnByString(oCondition.strDisplay)
                oGridlist.AddColumn(oCondition.strDisplay, Convert.ToInt32(oReturn))
                oGridlist.InitialEditColumn(oCondition.strDisplay, oReturn, StockGridList.TypeColumnSort.NumberColumn)
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Records each condition's column in dictIncrease under the lower-cased tag at Seq plus
    ''' arrColName.Length: with a length of 4, Seq 2 goes to column 6. It then sizes and titles
    ''' those columns and hides the ones not displayed or not Useable. A repeated tag makes Add
    ''' throw, which ends the loop.
    ''' </summary>
    Private Sub SetSequentNewColumn()
        Dim oColumnScan As clsColumnScan
        Dim intStartIdxCol As Integer = arrColName.Length
        Dim oReturn As Decimal
        Dim oCondition As clsCondition
        Try
            For Each oCondition In oConditions.Conditions
                oColumnScan = New clsColumnScan
                oColumnScan.NameCol = oCondition.strDisplay
                oColumnScan.IdxCol = CInt(oCondition.Seq) + intStartIdxCol
                oColumnScan.ShowCol = oCondition.Display
                oColumnScan.Permission = oCondition.Permission
                dictIncrease.Add(oCondition.Tag.ToLower, oColumnScan)
            Next

            For Each oColumnScan In dictIncrease.Values
                oReturn = GetWidthColumnByString(oColumnScan.NameCol)
                oGridlist.ColumnWidth(oColumnScan.IdxCol) = Convert.ToInt32(oReturn)
                oGridlist.TextMatrix(0, oColumnScan.IdxCol) = oColumnScan.NameCol

                If oColumnScan.ShowCol = False OrElse oColumnScan.Permission <> enumPermission.Useable Then
                    oGridlist.GetColumnByName(oColumnScan.NameCol).Visible = False
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds header row 1 for condition texts, locks the fixed columns against swapping and sorting,
    ''' and merges rows 0 and 1 of fixed columns 1 to 5 so their names span both header rows.
    ''' </summary>
    Private Sub MergeRowAndColumn()
        Dim intIndex As Integer
        Try
            oGridlist.AddItem("")
            For intIndex = 1 To UBound(arrColName)
                oGridlist.GetColumnByName(arrColName(intIndex)).CanSwapColumn = False
                oGridlist.GetColumnByName(arrColName(intIndex)).CanSort = False
                Select Case intIndex
                    Case 1 To 5
                        oGridlist.MergeRowMatrix(0, intIndex) = 2
                End Select
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the column set once, before bLoaded is set: fixed columns, condition columns, header
    ''' row 1, grid options, and last the dictIncrease map, which needs the condition columns to
    ''' exist already.
    ''' </summary>
    Private Sub DrawHeadTable()
        Dim i, j As Integer
        Dim oReturn As Decimal = 0.0
        Try
            If bLoaded = False Then
                If oGridlist Is Nothing = False Then
                    'Draw Column
                    For i = 1 To UBound(arrColName)
                        ' Initial fixed width is a percentage of the box width, so 25 percent of a
                        ' 600-pixel box gives 150 pixels; the edit width passed next is measured
                        ' from the column name instead. Columns 1 and 3 get the Normal sort type,
                        ' the others NumberColumn.
                        oGridlist.AddColumn(arrColName(i), CInt(Math.Round(arrColWidth(i) * Me.PictureBox1.Width / 100)))
                        oReturn = GetWidthColumnByString(arrColName(i))
                        If i = 1 Or i = 3 Then
                            oGridlist.InitialEditColumn(arrColName(i), oReturn, StockGridList.TypeColumnSort.Normal)
                        Else
                            oGridlist.InitialEditColumn(arrColName(i), oReturn, StockGridList.TypeColumnSort.NumberColumn)
                        End If
                    Next

                    DrawHeadTable_New()
                    MergeRowAndColumn()

                    'Assign PictureBox to StockGrid
                    oGridlist.PictureBox = Me.PictureBox1
                    oGridlist.AutoScrollBar = True

                    oGridlist.SortStartRow = 1
                    oGridlist.ColumnHeaderVisible = True
                    oGridlist.ColumnBorder3D = Border3DStyle.RaisedOuter
                    oGridlist.CanResizeColumn = True

                    oGridlist.CanSortByColumn = False
                    oGridlist.CanSwapColumn = False
                    ' Row 1 of the condition columns is centred and bold; DrawRow and DeleteRow
                    ' repeat this whenever rows are rebuilt.
                    For j = arrColName.Length To oGridlist.Columns.Count
                        oGridlist.TextAlignMatrix(1, j) = StockGridList.TextAlign.taCenterBottom
                        oGridlist.FontBoldMatrix(1, j) = True
                    Next
                    SetSequentNewColumn()
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies header colours to whole fixed columns and to rows 0 and 1 of the condition columns;
    ''' PolygonColor, used for the sort arrows, follows the header font colour. SetSortHeaderBgColor
    ''' later overrides the condition header background where a condition is active.
    ''' </summary>
    Private Sub SetHeadTableFormat()
        Dim strValue As String = ""
        Dim intIndexCol As Integer
        Dim oColumnScan As clsColumnScan
        Try
            'Header Text
            oGridlist.PolygonColor = oFontHeaderColor
            For intIndexCol = 1 To UBound(arrColName)
                oGridlist.GetColumnByName(arrColName(intIndexCol)).BackColorMatrix = oHeaderBgColor
                oGridlist.GetColumnByName(arrColName(intIndexCol)).FontBoldMatrix = True
                oGridlist.GetColumnByName(arrColName(intIndexCol)).FontAlign = StockGridList.TextAlign.taCenterBottom
                oGridlist.GetColumnByName(arrColName(intIndexCol)).ForeColorMatrix = oFontHeaderColor
            Next

            For Each oColumnScan In dictIncrease.Values
                oGridlist.BackColorMatrix(0, oColumnScan.IdxCol) = oHeaderBgColor
                oGridlist.FontBoldMatrix(0, oColumnScan.IdxCol) = True
                oGridlist.TextAlignMatrix(0, oColumnScan.IdxCol) = StockGridList.TextAlign.taCenterBottom
                oGridlist.ForeColorMatrix(0, oColumnScan.IdxCol) = oFontHeaderColor

                oGridlist.BackColorMatrix(1, oColumnScan.IdxCol) = oHeaderBgColor
                oGridlist.ForeColorMatrix(1, oColumnScan.IdxCol) = oFontHeaderColor
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

#Region "BgWorker_InitialCriteria"
    Private Sub InitialCriteriaBgWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            ' Runs on a pool thread but at once marshals InitialCriteriaProcess onto the UI thread
            ' with Invoke, which blocks this thread until it finishes, so the combo box is only
            ' touched on its own thread.
            Me.Invoke(New InitialCriteriaHandler(AddressOf InitialCriteriaProcess))
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub InitialCriteriaBgWorker_Complate(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        ' Disposes the worker once its work has ended; each call of InitialCriteria makes a new
        ' one.
        CType(sender, System.ComponentModel.BackgroundWorker).Dispose()
    End Sub

    Delegate Sub InitialCriteriaHandler()

    ''' <summary>
    ''' Returns before the list is rebuilt; the rebuild runs when the UI thread processes the
    ''' invoked call.
    ''' </summary>
    Public Sub InitialCriteria()
        Try
            Try
                Dim InitialCriteriaBgWorker As New System.ComponentModel.BackgroundWorker
                AddHandler InitialCriteriaBgWorker.DoWork, AddressOf Me.InitialCriteriaBgWorker_DoWork
                AddHandler InitialCriteriaBgWorker.RunWorkerCompleted, AddressOf Me.InitialCriteriaBgWorker_Complate
                InitialCriteriaBgWorker.RunWorkerAsync()
            Catch ex As Exception
                RaiseEvent SendErrorMsg("Sub InitialCriteria", ex.Message)
            End Try
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds tscmbProfile as "Select Criteria", then default profiles sorted by name, then a
    ''' dashed separator and the other profiles sorted by name. Two profiles with the same name in
    ''' one group make SortedList.Add throw, leaving the list part-built.
    ''' </summary>
    Public Sub InitialCriteriaProcess()
        Dim sortedConditions As New SortedList(Of String, clsCriteria)
        Dim sortedDefaultConditions As New SortedList(Of String, clsCriteria)
        Dim oCriteria As clsCriteria = Nothing
        Dim strKey As String
        Try
            tscmbProfile.AutoCompleteCustomSource.Clear()
            tscmbProfile.Items.Clear()
            tscmbProfile.Items.Add("Select Criteria")
            If Not Criteria Is Nothing Then
                For Each strKey In Criteria.Keys
                    oCriteria = Criteria.Item(strKey)
                    If oCriteria.IsDefault Then
                        sortedDefaultConditions.Add(oCriteria.CriteriaName, oCriteria)
                    Else
                        sortedConditions.Add(oCriteria.CriteriaName, oCriteria)
                    End If
                Next
                'Copy from Unsorted Dictionary to Sorted List
                For Each oCriteria In sortedDefaultConditions.Values
                    tscmbProfile.Items.Add(oCriteria)
                Next
                If sortedConditions.Count > 0 Then
                    tscmbProfile.Items.Add("--------------------------------")
                    For Each oCriteria In sortedConditions.Values
                        tscmbProfile.Items.Add(oCriteria)
                    Next
                End If
                ' Choosing the entry: an explicit "Select Criteria", or no saved name while a
                ' filtered symbol type is in use, selects the first item; a saved name still in
                ' dictCriteria is re-selected by text; anything else falls back to the default
                ' profile, which also becomes SaveCriteria. Example: a saved name removed from
                ' dictCriteria leads to DefaultProfileName.
                If strSaveCriteria = "Select Criteria" OrElse (strSaveCriteria = "" AndAlso SymbolType <> enumSymbolType.TypeAll) Then
                    SaveCriteria = "Select Criteria"
                    tscmbProfile.SelectedIndex = 0
                ElseIf strSaveCriteria <> "" AndAlso dictCriteria.ContainsKey(strSaveCriteria) Then
                    tscmbProfile.Text = strSaveCriteria
                Else
                    tscmbProfile.Text = strDefaultProfileName
                    SaveCriteria = strDefaultProfileName
                End If
            End If
            ' Runs even when Criteria is Nothing, so the label is refreshed either way.
            SetShowCriteria()
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
#End Region

    Public Event SetDisplayCriteria(ByVal strRet As String)
    ''' <summary>
    ''' Builds the criteria label from SaveCriteria, showing the unsaved text for "Select Criteria"
    ''' or no name, and raises it only after loading.
    ''' </summary>
    Private Sub SetShowCriteria()
        Dim oReturn As String
        Try
            oReturn = ""
            If SaveCriteria = "Select Criteria" OrElse SaveCriteria = "" Then
                oReturn = "Criteria : " & "[ Unsaved Criteria ]"
            Else
                oReturn = "Criteria : " & "[ " & SaveCriteria & " ]"
            End If

            If bLoaded Then
                RaiseEvent SetDisplayCriteria(oReturn)
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Public Sub SetParameter(ByVal strParam As String)
        Try

        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Parses the condition string: records separated by "|", each with 13 ";"-separated fields in
    ''' the order assigned below. An empty input leaves the current conditions untouched; any other
    ''' input replaces them.
    ''' </summary>
    Public Sub InitialConditions(ByVal strConditions As String)
        Dim i As Integer
        Dim strConditionValues() As String
        Dim strTemp() As String = Nothing
        Dim oCondition As clsCondition
        Try
            If strConditions <> "" Then
                strTemp = Nothing
                strConditionValues = Split(strConditions, "|")
                oConditions.Conditions.Clear()
                For i = 0 To UBound(strConditionValues)
                    If strConditionValues(i) <> "" Then
                        strTemp = Split(strConditionValues(i), ";")
                        ' Records with an empty tag, or repeating an earlier sequence number or
                        ' tag, are dropped, so the first occurrence wins. A record with fewer than
                        ' 13 fields throws and ends parsing, keeping the records read so far
                        ' unsorted.
                        If Sequent(strTemp(0), strTemp(1), oConditions) Then
                            oCondition = New clsCondition
                            With oCondition
                                .Seq = strTemp(0)
                                .Tag = strTemp(1)
                                .Comparision = CInt(strTemp(2))
                                .Value1 = FormatNumber(strTemp(3))
                                .Value2 = FormatNumber(strTemp(4))
                                .SortType = CInt(strTemp(5))
                                .Display = GetBooleanByString(strTemp(6))
                                .Permission = CInt(strTemp(7))
                                .ControlType = CInt(strTemp(8))
                                .Sortable = GetBooleanByString(strTemp(9))
                                .ConditionList = strTemp(10)
                                .ValueList = strTemp(11)
                                .strDisplay = strTemp(12)
                            End With
                            oConditions.Conditions.Add(oCondition)
                        End If
                    End If
                Next
            End If
            If oConditions IsNot Nothing Then
                ' Later column positions follow the order produced by this sort.
                oConditions.Conditions.Sort(AddressOf Sort)
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        Finally
            ' Stored even after a parse failure, so Condition always holds the last input.
            Condition = strConditions
        End Try
    End Sub

    ''' <summary>
    ''' Adds or replaces the default profile under DefaultProfileName, covering the whole market
    ''' with no industry or sector, so DefaultProfileName must be set first; a later call overwrites
    ''' the earlier one.
    ''' </summary>
    Public Sub SetCriteriaDefault(ByVal strDefault As String)
        Dim oCriteria As New clsCriteria
        Try
            oCriteria.CriteriaName = DefaultProfileName
            oCriteria.Conditions = strDefault
            oCriteria.SymbolType = enumSymbolType.TypeAll
            oCriteria.Industry = ""
            oCriteria.Sector = ""
            oCriteria.IsDefault = True
            If dictCriteria.ContainsKey(oCriteria.CriteriaName) Then
                dictCriteria.Item(oCriteria.CriteriaName) = oCriteria
            Else
                dictCriteria.Add(oCriteria.CriteriaName, oCriteria)
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when a new condition may be added: its tag is non-empty and neither its
    ''' sequence number nor its tag, ignoring case, is already in oConSeq. Example: Seq "3" is
    ''' refused when an existing condition has Seq "03", since both convert to 3. A non-numeric
    ''' sequence throws in CInt, is reported, and the function still returns True.
    ''' </summary>
    Private Function Sequent(ByVal strSeq As String, ByVal strName As String, ByVal oConSeq As clsConditions) As Boolean
        Dim oCondition As clsCondition
        Try
            If strName = "" Then
                Return False
            Else
                For Each oCondition In oConSeq.Conditions
                    If CInt(strSeq) = CInt(oCondition.Seq) OrElse oCondition.Tag.ToLower = strName.ToLower Then
                        Return False
                    End If
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
        Return True
    End Function

    Private Sub SetTextColWidth()
        Try
            arrTextColWidth(0) = ""
            arrTextColWidth(1) = "Symbol"
            arrTextColWidth(2) = "0,000.00"
            arrTextColWidth(3) = "000.00"
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds dictSectors from "name;number" pairs separated by "|", skipping entries with an
    ''' empty name. An empty list leaves the dictionary as it was, and a repeated name makes Add
    ''' throw and stops the rebuild part-way. InitialParameter looks the number up by name.
    ''' </summary>
    Private Sub InitialdictSector()
        Dim strValue() As String
        Dim strList() As String = Nothing
        Dim i As Integer
        Dim oSectorcls As clsSymbolType
        Try
            If ListOfSector <> "" Then
                strList = Nothing
                dictSectors.Clear()
                strValue = Split(ListOfSector, "|")
                For i = 0 To strValue.Length - 1
                    If strValue(i) <> "" Then
                        strList = Split(strValue(i), ";")
                        If strList(0) <> "" Then
                            oSectorcls = New clsSymbolType
                            oSectorcls.Name = strList(0)
                            oSectorcls.No = strList(1)
                            dictSectors.Add(oSectorcls.Name, oSectorcls)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same parsing as InitialdictSector, filling dictIndustry from ListOfIndustry.
    ''' </summary>
    Private Sub InitialdictIndustry()
        Dim strValue() As String
        Dim strList() As String = Nothing
        Dim i As Integer
        Dim oIndustrycls As clsSymbolType
        Try
            If ListOfIndustry <> "" Then
                dictIndustry.Clear()
                strList = Nothing
                strValue = Split(ListOfIndustry, "|")
                For i = 0 To strValue.Length - 1
                    If strValue(i) <> "" Then
                        strList = Split(strValue(i), ";")
                        If strList(0) <> "" Then
                            oIndustrycls = New clsSymbolType
                            oIndustrycls.Name = strList(0)
                            oIndustrycls.No = strList(1)
                            dictIndustry.Add(oIndustrycls.Name, oIndustrycls)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Produces the sub-header text of a condition column. Numeric values show two decimals and
    ''' thousands separators; between prints "low - high", not-between adds a "&lt;&gt;" prefix,
    ''' other comparisons put the operator before the first value, and None shows only the operator
    ''' text. Example: Between with 1000 and 2500 gives "1,000.00 - 2,500.00".
    ''' </summary>
    Private Function ConvertConditionToString(ByVal oCondition As clsCondition) As String
        Dim strReturn As String = ""
        Dim strCondition As String = ""
        Dim strValue1 As String = oCondition.Value1
        Dim strValue2 As String = oCondition.Value2
        If IsNumeric(strValue1) Then
            strValue1 = Format(CDbl(strValue1), "#,##0.00")
        End If
        If IsNumeric(strValue2) Then
            strValue2 = Format(CDbl(strValue2), "#,##0.00")
        End If
        Try
            strCondition = GetComparisionString(oCondition.Comparision)
            If oCondition.Comparision = enumComparisons.Between Then
                strReturn = strValue1 & " - " & strValue2
            ElseIf oCondition.Comparision = enumComparisons.NotBetween Then
                strReturn = "<> " & strValue1 & " - " & strValue2
            ElseIf oCondition.Comparision <> enumComparisons.None Then
                strReturn = strCondition & " " & strValue1
            Else
                strReturn = strCondition
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
        Return strReturn
    End Function

    ''' <summary>
    ''' Loops rows 2 to Rows and columns from arrColName.Length to Cols, so only condition cells of
    ''' symbol rows change.
    ''' </summary>
    Private Sub SetValueColor()
        Dim i As Integer
        Dim j As Integer
        Try
            For i = 2 To oGridlist.Rows
                For j = arrColName.Length To oGridlist.Cols
                    RefreshFontColor(i, j, oValueColor)
                Next
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes and redraws the cell only when the text differs, so repeated broadcasts with the same
    ''' value cause no repaint; RefreshFontColor and RefreshBgColor follow the same rule for
    ''' colours.
    ''' </summary>
    Private Sub RefreshTextMatrix(ByVal Row As Integer, ByVal Col As Integer, ByVal Value As String)
        Try
            If oGridlist.TextMatrix(Row, Col) <> Value Then
                oGridlist.TextMatrix(Row, Col) = Value
                oGridlist.DrawCell(Row, Col)
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub RefreshFontColor(ByVal Row As Integer, ByVal Col As Integer, ByVal Color As System.Drawing.Color)
        Try
            If oGridlist.ForeColorMatrix(Row, Col) <> Color Then
                oGridlist.ForeColorMatrix(Row, Col) = Color
                oGridlist.DrawCell(Row, Col)
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub RefreshBgColor(ByVal Row As Integer, ByVal Col As Integer, ByVal Color As System.Drawing.Color)
        Try
            If oGridlist.BackColorMatrix(Row, Col) <> Color Then
                oGridlist.BackColorMatrix(Row, Col) = Color
                oGridlist.DrawCell(Row, Col)
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the request string "symbolType|subType|conditions", where conditions are Useable
    ''' entries "tag;value1;value2;comparison;sortType" joined by "#". Example: two usable
    ''' conditions give "T|S|a;1;2;3;0#b;5;;1;1" after the trailing "#" is cut; with none, only
    ''' "T|S" is sent. It also refreshes the condition headers as a side effect.
    ''' </summary>
    Private Function InitialParameter() As String
        Dim strReturn As String = ""
        Dim strCondition As String = ""
        Dim oCondition As clsCondition
        Try
            If SymbolType = enumSymbolType.TypeIndustry Then
                ' For industry and sector scans the sub-type becomes the number found by name; an
                ' unknown name keeps the previous sub-type.
                If (dictIndustry.ContainsKey(Industry)) Then SubSymbolType = dictIndustry(Industry).No
            ElseIf SymbolType = enumSymbolType.TypeSector Then
                If (dictSectors.ContainsKey(Sector)) Then SubSymbolType = dictSectors(Sector).No
            End If
            strReturn = CInt(SymbolType) & "|" & SubSymbolType

            For Each oCondition In oConditions.Conditions
                If oCondition.Permission = enumPermission.Useable Then
                    strCondition &= oCondition.Tag & ";" & oCondition.Value1 & ";" & oCondition.Value2 & ";" & CInt(oCondition.Comparision) & ";" & CInt(oCondition.SortType) & "#"
                End If
            Next
            If strCondition <> "" Then
                strReturn &= "|" & strCondition.Remove(strCondition.Length - 1, 1)
            End If
            SetHeaderCondition()
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
        Return strReturn
    End Function

    ''' <summary>
    ''' For each displayed condition it sizes the column, writes its text into row 1, shows it and
    ''' sets the sort arrow: Increase for ascending, Decrease otherwise, none when the comparison is
    ''' None. Conditions not displayed are hidden.
    ''' </summary>
    Private Sub SetHeaderCondition()
        Dim oCondition As clsCondition = Nothing
        Dim intCol As String = ""
        Dim Visible As Boolean = True
        Dim strColName As String = ""
        Dim oReturn As Decimal = 0.0
        Try
            For Each oCondition In oConditions.Conditions
                strColName = oCondition.strDisplay
                If oCondition.Display Then
                    ' Position counts back from the end of the grid: Seq plus the number of
                    ' non-condition columns plus one. Example: 8 columns with 5 conditions put Seq
                    ' 0 in column 4.
                    intCol = CDbl(oCondition.Seq) + (oGridlist.Cols - oConditions.Conditions.Count) + 1
                    oReturn = GetWidthColumnByString(strColName)
                    oGridlist.ColumnWidth(intCol) = Convert.ToInt32(oReturn)
                    If intCol <> "" Then
                        oGridlist.TextMatrix(1, intCol) = ConvertConditionToString(oCondition)
                        oGridlist.GetColumnByName(strColName).Visible = True
                        If oCondition.Comparision <> enumComparisons.None Then
                            If oCondition.SortType = enumSortType.Ascending Then
                                If Not oGridlist.GetColumnByName(strColName) Is Nothing Then
                                    oGridlist.GetColumnByName(strColName).TypeDrawPolygon = TorneRel.Libraries.StockGridView.StockGridList.TypeSort.Increase
                                    oGridlist.GetColumnByName(strColName).DrawPolygon = True
                                End If
                            ElseIf Not oGridlist.GetColumnByName(strColName) Is Nothing Then
                                oGridlist.GetColumnByName(strColName).TypeDrawPolygon = TorneRel.Libraries.StockGridView.StockGridList.TypeSort.Decrease
                                oGridlist.GetColumnByName(strColName).DrawPolygon = True
                            End If
                        Else
                            oGridlist.GetColumnByName(strColName).DrawPolygon = False
                        End If
                    End If
                Else
                    oGridlist.GetColumnByName(oCondition.strDisplay).Visible = False
                End If
            Next
            SetSortHeaderBgColor()
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' A condition column counts as active when displayed and its row-1 text is neither empty nor
    ''' "none"; active columns get the sort colours in rows 0 and 1, the rest the plain header
    ''' colour. It reads the text SetHeaderCondition or DeleteRow wrote, so it must run after them.
    ''' </summary>
    Private Sub SetSortHeaderBgColor()
        Dim bIsResetSorting As Boolean = True
        Dim oColumnScan As clsColumnScan
        Try
            For Each oColumnScan In dictIncrease.Values
                If oColumnScan.ShowCol AndAlso oGridlist.TextMatrix(1, oColumnScan.IdxCol) <> "" AndAlso oGridlist.TextMatrix(1, oColumnScan.IdxCol).ToLower.Trim <> "none" Then
                    RefreshBgColor(0, oColumnScan.IdxCol, Me.SortHeaderBgColor)
                    RefreshBgColor(1, oColumnScan.IdxCol, Me.SubHeaderBgColor)
                Else
                    RefreshBgColor(0, oColumnScan.IdxCol, Me.HeaderBgColor)
                    RefreshBgColor(1, oColumnScan.IdxCol, Me.HeaderBgColor)
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Blanks every cell text from row 2 down while keeping the rows, colours and formats.
    ''' </summary>
    Private Sub ClearGridList()
        Dim i As Integer
        Dim J As Integer
        Try
            For i = 2 To oGridlist.Rows
                For J = 1 To oGridlist.Cols
                    oGridlist.TextMatrix(i, J) = ""
                Next
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes every page button and separator tagged "remove". They are gathered first and removed
    ''' afterwards so the Items collection is not changed while it is being enumerated.
    ''' </summary>
    Private Sub RemoveButton()
        Dim oControl As Object
        Dim oRemove As Object
        Try
            If dictRemove Is Nothing Then
                dictRemove = New Dictionary(Of Object, Object)
            End If
            dictRemove.Clear()
            For Each oControl In tsTopMenu.Items
                If TypeOf oControl Is ToolStripButton AndAlso CType(oControl, ToolStripButton).Tag = "remove" Then
                    dictRemove.Add(oControl, oControl)
                ElseIf TypeOf oControl Is ToolStripSeparator AndAlso CType(oControl, ToolStripSeparator).Tag = "remove" Then
                    dictRemove.Add(oControl, oControl)
                End If
            Next

            For Each oRemove In dictRemove.Values
                tsTopMenu.Items.Remove(oRemove)
            Next

        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Renumbers condition columns in the current order of oConditions: the first goes to column
    ''' arrColName.Length and each next one to the following column, updating header text and
    ''' dictIncrease, where NameCol comes from GetColName rather than the display text. Each tag
    ''' must already be a key in dictIncrease, else the lookup throws and renumbering stops; it also
    ''' stops once the column count is passed.
    ''' </summary>
    Private Sub MoveGridlist()
        Dim oCondition As clsCondition
        Dim k As Integer
        Try
            k = arrColName.Length
            For Each oCondition In oConditions.Conditions
                oGridlist.TextMatrix(0, k) = oCondition.strDisplay
                dictIncrease(oCondition.Tag.ToLower).NameCol = GetColName(oCondition.Tag)
                dictIncrease(oCondition.Tag.ToLower).IdxCol = k
                dictIncrease(oCondition.Tag.ToLower).ShowCol = oCondition.Display
                dictIncrease(oCondition.Tag.ToLower).Permission = oCondition.Permission
                k += 1
                If k > oGridlist.Columns.Count Then
                    Exit For
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the market label for the toolbar, always wrapped as "[ ... ]" because the brackets
    ''' are added in Finally, even after an error; a type not listed here gives "[  ]".
    ''' </summary>
    Private Function GetConditionText() As String
        Dim strReturn As String = ""
        Try
            Select Case SymbolType
                Case enumSymbolType.TypeAll
                    strReturn = "All Market"
                Case enumSymbolType.TypeIndustry
                    strReturn = "INDUSTRY : " & Industry
                Case enumSymbolType.TypeSector
                    strReturn = "SECTOR : " & Sector
                Case enumSymbolType.TypeMai
                    strReturn = "MAI"
                Case enumSymbolType.TypeSet
                    strReturn = "SET"
                Case enumSymbolType.TypeSet50
                    strReturn = "SET50"
                Case enumSymbolType.TypeSet100
                    strReturn = "SET100"
                Case enumSymbolType.TypeDR
                    strReturn = "DR"
                Case enumSymbolType.TypeDRx
                    strReturn = "DRx"
                Case enumSymbolType.TypeETF
                    strReturn = "ETF"
                Case enumSymbolType.Type_L_I_ETF
                    strReturn = "L&I ETF"
                Case enumSymbolType.TypeSETHD
                    strReturn = "SETHD"
                Case enumSymbolType.TypesSET
                    strReturn = "sSET"
                Case enumSymbolType.TypeSetExcludeDW
                    strReturn = strSETExcludeDW
                Case enumSymbolType.TypeDerivativeWarrant
                    strReturn = strDW
                Case enumSymbolType.TypeSETCLMV
                    strReturn = "SETCLMV"
                Case enumSymbolType.TypeSETTHSI
                    If Not bIsSupportSETTHSIChangeName Then
                        strReturn = "SETTHSI"
                    Else
                        strReturn = strSETTHSIUseName
                    End If
                Case enumSymbolType.TypeSET50FF
                    strReturn = strSET50FFUseName
                Case enumSymbolType.TypeSET100FF
                    strReturn = strSET100FFUseName
                Case enumSymbolType.TypeSETWB
                    strReturn = "SETWB"
            End Select
        Catch ex As Exception

        Finally
            strReturn = "[ " & strReturn & " ]"
        End Try
        Return strReturn
    End Function

    ''' <summary>
    ''' One-time set-up: lookups first, then colours, font and header, and last the first request.
    ''' Because bLoaded is still false here, GetWebService skips its repaint branch. bLoaded is set
    ''' in Finally, so a failed set-up is not run again.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If bLoaded = False Then
                InitialdictIndustry()
                InitialdictSector()
                SetBgColor()
                SetGridColor()
                SetTextColWidth()
                SetFont()
                DrawHeadTable()
                SetHeadTableFormat()
                GetWebService()
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        Finally
            bLoaded = True
            PictureBox1.Refresh()
        End Try
    End Sub

#End Region

#Region "Picture Box Control"
    Private Sub wcScanTopFundamental_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Double clicks are hit-tested through the grid and act only while no request is pending and
    ''' the row, below the two header rows, holds a symbol.
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        Dim Row As Integer
        RaiseEvent Activated()
        If bIsGetWs AndAlso oGridlist.OnMouseDown(e.X, e.Y) Then
            Row = oGridlist.RowSel
            If Row > 1 AndAlso oGridlist.TextMatrix(Row, 1) <> "" Then
                RaiseEvent DoubleClickColumn(oGridlist.TextMatrix(Row, 1).Trim, oGridlist.RowSel, oGridlist.ColSel)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Left click on the symbol column starts a drag with the symbol and its current colour; right
    ''' click on a symbol row asks to open that symbol, and a right click anywhere else, or while a
    ''' request is pending, raises OpenWith with an empty symbol.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Dim Row As Integer
        RaiseEvent Activated()
        PictureBox1.Focus()
        If bIsGetWs AndAlso Not oGridlist Is Nothing AndAlso oGridlist.OnMouseDown(e.X, e.Y) Then
            Row = oGridlist.RowSel
            If Row >= 2 AndAlso oGridlist.TextMatrix(Row, 1) <> "" Then
                If e.Button = System.Windows.Forms.MouseButtons.Left AndAlso oGridlist.ColSel = 1 Then
                    RaiseEvent Drag(oGridlist.TextMatrix(Row, 1).ToString.Trim, oGridlist.ForeColorMatrix(Row, 1))
                ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then
                    RaiseEvent OpenWith(oGridlist.TextMatrix(Row, 1).ToString.Trim)
                End If
            ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then
                RaiseEvent OpenWith("")
            End If
        ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then
            RaiseEvent OpenWith("")
        End If
    End Sub

    Private Sub oGridlist_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridlist.MouseLeave
        If Not oGridlist Is Nothing Then
            RaiseEvent MouseLeaveColumn(False)
        End If
    End Sub

    ''' <summary>
    ''' Shows a hand cursor over the price and change cells of symbol rows. For rows up to 2, any
    ''' non-numeric text is reported, which covers header names, condition texts and the first
    ''' symbol row.
    ''' </summary>
    Private Sub oGridlist_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridlist.MouseOver
        If Not oGridlist Is Nothing Then
            If Row > 1 AndAlso (Col = 2 OrElse Col = 3) AndAlso oGridlist.TextMatrix(Row, 1) <> "" Then
                PictureBox1.Cursor = Cursors.Hand
            Else
                PictureBox1.Cursor = Cursors.Default
            End If
            If Row <= 2 AndAlso oGridlist.TextMatrix(Row, Col) <> "" AndAlso Not IsNumeric(oGridlist.TextMatrix(Row, Col)) Then
                RaiseEvent MouseOverColumn(Trim(oGridlist.TextMatrix(Row, Col)))
            Else
                RaiseEvent MouseOverColumn("")
            End If
        End If
    End Sub
#End Region

#Region "Timer Condition"
    ''' <summary>
    ''' Creates the condition form only once. For each condition with a tag it starts a
    ''' one-millisecond timer holding that condition, so controls are added one per tick instead of
    ''' in one long call; ticks arrive through the message loop, so setting Tag after Start is still
    ''' in time.
    ''' </summary>
    Public Sub SetFormSetting()
        Dim oCondition As clsCondition
        Dim oTimer As System.Windows.Forms.Timer
        Try
            If frmConditionSetting Is Nothing Then
                frmConditionSetting = New frmConditionScan(Me)
                For Each oCondition In oConditions.Conditions
                    If Not oCondition.Tag Is Nothing Then
                        oTimer = New System.Windows.Forms.Timer
                        AddHandler oTimer.Tick, AddressOf timer_condition_Tick
                        oTimer.Enabled = True
                        oTimer.Interval = 1
                        oTimer.Start()
                        oTimer.Tag = oCondition
                    End If
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Each timer serves one condition; sender is used late-bound, so Tag, stop and dispose are
    ''' resolved at run time.
    ''' </summary>
    Private Sub timer_condition_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            frmConditionSetting.NewControlCondition(sender.Tag)
            sender.stop()
            sender.dispose()
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
#End Region

#Region "Condition Button"

    ''' <summary>
    ''' Shows the condition form modally, creating it if needed; after it closes, the profile edits
    ''' made in it are raised as events and the profile list is rebuilt.
    ''' </summary>
    Private Sub tsbtnConditions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnCondition.Click
        RaiseEvent Activated()
        If frmConditionSetting Is Nothing Then
            frmConditionSetting = New frmConditionScan(Me)
        End If
        frmConditionSetting.wcScanTop = Me
        frmConditionSetting.ShowDialog()
        Call ReplayToDoAction()
        InitialCriteria()
    End Sub

    ''' <summary>
    ''' Replays the form's recorded profile edits in order: ADD and REPLACE both raise AddProfile,
    ''' REMOVE raises RemoveProfile. The list is cleared afterwards so each edit is reported once.
    ''' </summary>
    Private Sub ReplayToDoAction()
        Dim lsTemp As List(Of clsTemp)
        Dim oTemp As clsTemp
        Try
            If frmConditionSetting IsNot Nothing Then
                lsTemp = frmConditionSetting.Temp
                If lsTemp.Count > 0 Then
                    For Each oTemp In lsTemp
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
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Applies one broadcast message. Only "LE" messages for symbols in the current result are
    ''' used, and none while a request is pending.
    ''' </summary>
    Public Sub DataIn(ByVal Text As String)
        Dim strSymbol As String
        Dim sngCurrent As Double
        Dim sngPrevious As Double
        Dim oColor As System.Drawing.Color
        Dim oSymbol As clsSymbol
        Dim intIdx As Integer
        Dim intRow As Integer
        Try
            oMsg.DataInMsg(Text)
            If oMsg.MsgType = "LE" AndAlso bIsGetWs Then
                strSymbol = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.Symbol)
                If dictSymbols.ContainsKey(strSymbol) Then
                    oSymbol = dictSymbols(strSymbol)
                    With oSymbol
                        .Symbol = strSymbol
                        sngPrevious = .Last
                        .Last = CDbl(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.Last))
                        sngCurrent = .Last
                        .Chg = CDbl(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.Chge))
                        .Prev = CDbl(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.Previous))
                        ' Ceiling, floor and IPO price are read at field count minus 3, minus 2
                        ' and minus 7, and rounded to two decimals through the display format, so
                        ' the equality tests against Last match what the grid shows.
                        .Ceiling = CDbl(Format(CDbl(oMsg.GetValue(oMsg.GetFieldCount - 3)), "#,##0.00"))
                        .Floor = CDbl(Format(CDbl(oMsg.GetValue(oMsg.GetFieldCount - 2)), "#,##0.00"))
                        .IPO = CDbl(Format(CDbl(oMsg.GetValue(oMsg.GetFieldCount - 7)), "#,##0.00"))
                        ' Change rule shared with ws_ReturnValueCompleted: no previous close and
                        ' no IPO price, or a zero last price, means no change; a new listing with
                        ' an IPO price measures change from it. Example: Prev 0, IPO 10.00, Last
                        ' 12.50 gives Chg 2.50. Otherwise the broadcast change is kept.
                        If .Prev = 0 AndAlso .IPO = 0 Then
                            .Chg = 0
                        ElseIf .Last = 0 Then
                            .Chg = 0
                        ElseIf .Prev = 0 AndAlso .IPO <> 0 Then
                            .Chg = .Last - .IPO
                        End If

                        ' The updated object is written back to both collections so later
                        ' recolouring and lookups see the new prices.
                        intIdx = oSymbols.GetSymbolIdx(.Symbol)
                        oSymbols.Symbols.Item(intIdx) = oSymbol
                        dictSymbols(oSymbol.Symbol) = oSymbol

                        ' The symbol's row is searched for because sorting can move it; the first
                        ' match is updated and the search stops.
                        For intRow = 2 To oGridlist.Rows
                            If oGridlist.TextMatrix(intRow, 1) <> "" AndAlso Trim(oGridlist.TextMatrix(intRow, 1)) = strSymbol Then
                                'Set the color
                                If .Last = 0 OrElse (.Prev = 0 AndAlso .IPO = 0) Then
                                    oColor = NoChgColor
                                ElseIf .Last = .Ceiling Then
                                    oColor = CeilingColor
                                ElseIf .Last = .Floor Then
                                    oColor = FloorColor
                                Else
                                    oColor = GetCompareColor(0, .Chg)
                                End If
                                RefreshFontColor(intRow, 1, oColor)
                                RefreshFontColor(intRow, 2, oColor)

                                oColor = GetCompareColor(0, .Chg)
                                RefreshFontColor(intRow, 3, oColor)
                                RefreshTextMatrix(intRow, 1, oSymbol.Symbol)
                                RefreshTextMatrix(intRow, 2, Format(oSymbol.Last, "#,##0.00"))
                                ' With no previous close and no IPO price the change reads "N/A"
                                ' instead of 0.00.
                                If .Prev = 0 AndAlso .IPO = 0 Then
                                    RefreshTextMatrix(intRow, 3, "N/A")
                                Else
                                    RefreshTextMatrix(intRow, 3, Format(oSymbol.Chg, "#,##0.00"))
                                End If
                                ' Flashes only when the last price actually moved, not on every
                                ' message.
                                If Flash Then
                                    If sngPrevious <> sngCurrent Then
                                        oGridlist.FlashActive(intRow, 2)
                                    End If
                                End If

                                Exit For
                            End If
                        Next
                    End With
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Appends one row per symbol in oSymbols from row 2, formatting it like DrawRow, colouring it
    ''' with the status rule and writing symbol, last, change and any extra values from
    ''' dictPainDataIncrease; condition columns take ValueColor. If the grid has a current sort
    ''' column the sort is re-applied, and after loading the box repaints even when filling fails.
    ''' </summary>
    Private Sub AddDataToGrid()
        Dim Row As Integer
        Dim oForeColor As System.Drawing.Color
        Dim oSymbol As clsSymbol
        Dim intRowIdx As Integer
        Dim oColumnScan As clsColumnScan
        Dim intColIdx As Integer
        Dim oDataIncrease As clsDataIncrease
        Try
            If oSymbols Is Nothing = False Then
                Row = 2
                For intRowIdx = 0 To oSymbols.Symbols.Count - 1
                    oGridlist.AddItem("")
                    oGridlist.FormatStringMatrix(Row, 1) = ""
                    oGridlist.TextAlignMatrix(Row, 1) = StockGridList.TextAlign.taLeft
                    oGridlist.TextAlignMatrix(Row, 2) = StockGridList.TextAlign.taRightBottom
                    oGridlist.TextUnderlineMatrix(Row, 2) = True
                    oGridlist.FormatStringMatrix(Row, 2) = "#,##0.00"
                    oGridlist.TextAlignMatrix(Row, 3) = StockGridList.TextAlign.taRightBottom
                    oGridlist.FormatStringMatrix(Row, 3) = "#,##0.00"
                    oGridlist.TextUnderlineMatrix(Row, 3) = True
                    For Each oColumnScan In dictIncrease.Values
                        If oColumnScan.Permission = enumPermission.Useable Then
                            oGridlist.TextAlignMatrix(Row, oColumnScan.IdxCol) = StockGridList.TextAlign.taRightBottom
                        End If
                    Next
                    oSymbol = oSymbols.Symbols(intRowIdx)

                    'Draw Row
                    With oSymbol
                        If .Last = 0 OrElse (.Prev = 0 AndAlso .IPO = 0) Then
                            oForeColor = NoChgColor
                        ElseIf .Last = .Ceiling Then
                            oForeColor = CeilingColor
                        ElseIf .Last = .Floor Then
                            oForeColor = FloorColor
                        Else
                            oForeColor = GetCompareColor(0, .Chg)
                        End If
                        oGridlist.ForeColorMatrix(Row, 1) = oForeColor
                        oGridlist.ForeColorMatrix(Row, 2) = oForeColor

                        oForeColor = GetCompareColor(0, .Chg)
                        oGridlist.ForeColorMatrix(Row, 3) = oForeColor

                        'Add Value to Extended Column
                        For intColIdx = arrColName.Length To oGridlist.Cols
                            oGridlist.ForeColorMatrix(Row, intColIdx) = ValueColor
                        Next
                        oGridlist.TextMatrix(Row, 1) = .Symbol
                        oGridlist.TextMatrix(Row, 2) = Format(.Last, "#,##0.00")
                        If .IPO = 0 AndAlso .Prev = 0 Then
                            oGridlist.TextMatrix(Row, 3) = "N/A"
                        Else
                            oGridlist.TextMatrix(Row, 3) = Format(.Chg, "#,##0.00")
                        End If
                        If dictPainDataIncrease.ContainsKey(.Symbol) Then
                            listDataInc = dictPainDataIncrease(.Symbol)
                            For Each oDataIncrease In listDataInc
                                If IsNumeric(oDataIncrease.ValInc) Then
                                    oGridlist.TextMatrix(Row, oDataIncrease.ColInc) = oDataIncrease.ValInc
                                Else
                                    oGridlist.TextMatrix(Row, oDataIncrease.ColInc) = oDataIncrease.ValInc
                                End If
                            Next
                        End If
                        Row += 1
                    End With
                Next
                If oGridlist.CurrentColumnSort Is Nothing = False Then
                    If oGridlist.TypeSorting = StockGridList.TypeSort.Decrease Then
                        oGridlist.TypeSorting = StockGridList.TypeSort.Increase
                    Else
                        oGridlist.TypeSorting = StockGridList.TypeSort.Decrease
                    End If
                    oGridlist.SortProcess(oGridlist.CurrentColumnSort)
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        Finally
            If bLoaded Then
                PictureBox1.Refresh()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Colour from comparing a value with a reference: below gives DownColor, above UpColor, equal
    ''' NoChgColor. Callers pass 0 and the change, so -0.25 gives DownColor.
    ''' </summary>
    Public Function GetCompareColor(ByVal dblCompareValue As Double, ByVal dblInputValue As Double) As System.Drawing.Color
        Try
            If dblInputValue < dblCompareValue Then
                Return oDownColor
            ElseIf dblInputValue > dblCompareValue Then
                Return oUpColor
            Else
                Return oNoChgColor
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Function

    Public Sub OnEsc()

    End Sub

    Public Sub OnSpaceBar()

    End Sub

#Region "CreatePageButton"
    ''' <summary>
    ''' Adds one checkable page button labelled with the one-based page number, plus a separator,
    ''' both tagged "remove" so RemoveButton can take them off. An index above intMaxPages is
    ''' clamped to it, and the button for intCurPageIdx starts checked.
    ''' </summary>
    Private Sub CreatePageButton(ByVal IndexPage As Integer)
        Dim oButtonPage As New ToolStripButton
        Dim oSeparator As New ToolStripSeparator
        Try
            oButtonPage.DisplayStyle = ToolStripItemDisplayStyle.Text
            If IndexPage > intMaxPages Then
                IndexPage = intMaxPages
            End If
            oButtonPage.Text = IndexPage + 1
            oButtonPage.Name = "tsbtnPage" & (IndexPage + 1)

            oButtonPage.Size = New Size(34, 22)
            oButtonPage.CheckOnClick = True
            oButtonPage.Alignment = ToolStripItemAlignment.Left
            oSeparator.Alignment = ToolStripItemAlignment.Left
            If IndexPage = intCurPageIdx Then
                oButtonPage.Checked = True
            End If
            oButtonPage.Tag = "remove"
            oSeparator.Tag = "remove"
            oButtonPage.DoubleClickEnabled = False
            oButtonPage.Enabled = True
            AddHandler oButtonPage.Click, AddressOf ClickButton
            AddHandler oSeparator.Click, AddressOf tsTopMenu_Click
            tsTopMenu.Items.Add(oButtonPage)
            tsTopMenu.Items.Add(oSeparator)
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' While a request is pending the click is undone by restoring the button's checked state.
    ''' Otherwise the clicked button's number minus one becomes intCurPageIdx, only that page button
    ''' stays checked, and the grid is scrolled back, blanked and refilled.
    ''' </summary>
    Private Sub ClickButton(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim oControl As ToolStripItem
        Try
            RaiseEvent Activated()

            If bIsGetWs = False Then
                If CDbl(CType(sender, ToolStripButton).Name) <> intCurPageIdx Then
                    CType(sender, ToolStripButton).Checked = False
                Else
                    CType(sender, ToolStripButton).Checked = True
                End If
            Else
                intCurPageIdx = CDbl(CType(sender, ToolStripButton).Text) - 1
                For Each oControl In tsTopMenu.Items
                    If TypeOf oControl Is ToolStripButton AndAlso CType(oControl, ToolStripButton).Alignment = ToolStripItemAlignment.Left AndAlso CType(oControl, ToolStripButton).Tag = "remove" Then
                        If CDbl(oControl.Text) = intCurPageIdx + 1 Then
                            CType(oControl, ToolStripButton).Checked = True
                        Else
                            CType(oControl, ToolStripButton).Checked = False
                        End If
                    End If
                Next
                oGridlist.SetDefaultScrollBar()
                ClearGridList()
                AddDataToGrid()
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Sets each fixed column to its percentage of the box width, never below arrMinColWidth.
    ''' Example: 15 percent of a 400-pixel box is 60; with a minimum of 80 the column gets 80.
    ''' </summary>
    Private Sub ResizePictureBox()
        Dim dblWidthCol As Double
        Dim intIndexCol As Integer
        Try
            If bLoaded Then
                For intIndexCol = 1 To (arrColName.Length - 1) '-1 for Grid lib must starting 1, not 0
                    dblWidthCol = Math.Round(arrColWidth(intIndexCol) * Me.PictureBox1.Width / 100)
                    If dblWidthCol < arrMinColWidth(intIndexCol) Then
                        dblWidthCol = arrMinColWidth(intIndexCol)
                    End If
                    oGridlist.ColumnWidth(intIndexCol) = dblWidthCol
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Page count is the symbol count divided by Rows, rounded up, and at least 1: 45 symbols with
    ''' Rows 20 give 3 pages, none give 1. Old page buttons are removed before one button per page
    ''' is added.
    ''' </summary>
    Private Sub CalPagesAndAddButton()
        Dim O As Integer
        Try
            If oSymbols Is Nothing = False Then
                intMaxPages = Math.Ceiling(oSymbols.Symbols.Count / Rows)
                If intMaxPages = 0 Then
                    intMaxPages = 1
                End If
            End If
            Call RemoveButton()
            For O = 1 To intMaxPages
                CreatePageButton(O - 1)
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' IPO price of a symbol from dictIPO; a symbol not in it yields 0, the default value of a
    ''' Function that ends without Return.
    ''' </summary>
    Private Function GetIPO(ByVal strSymbol As String) As Double
        If dictIPO.ContainsKey(strSymbol) Then
            Return dictIPO(strSymbol)
        End If
    End Function

    ''' <summary>
    ''' Drops all rows and rebuilds only header row 1: fixed columns 1 to 3 merged over both header
    ''' rows, condition texts written back with the same position rule as SetHeaderCondition, and
    ''' row-1 colours and styles for every condition column. Does nothing when the grid has no rows.
    ''' </summary>
    Private Sub DeleteRow()
        Dim strIdxCol As String
        Dim strColName As String
        Dim k As Integer
        Dim oCondition As clsCondition
        Dim oColumnScan As clsColumnScan
        Try
            strIdxCol = ""
            strColName = ""
            With oGridlist
                If .Rows > 0 Then
                    .RemoveAllItem()
                    .AddItem("")
                    For k = 1 To 3
                        .MergeRowMatrix(0, k) = 2
                    Next
                    For Each oCondition In oConditions.Conditions
                        strColName = oCondition.strDisplay
                        If oCondition.Display Then
                            strIdxCol = CDbl(oCondition.Seq) + (oGridlist.Cols - oConditions.Conditions.Count) + 1
                            If strIdxCol <> "" Then
                                .TextMatrix(1, strIdxCol) = ConvertConditionToString(oCondition)
                            End If
                        End If
                    Next
                    For Each oColumnScan In dictIncrease.Values
                        If oColumnScan.ShowCol AndAlso .TextMatrix(1, oColumnScan.IdxCol) <> "" AndAlso .TextMatrix(1, oColumnScan.IdxCol).ToLower.Trim <> "none" Then
                            RefreshBgColor(1, oColumnScan.IdxCol, SubHeaderBgColor)
                        Else
                            RefreshBgColor(1, oColumnScan.IdxCol, HeaderBgColor)
                        End If
                        .FontBoldMatrix(1, oColumnScan.IdxCol) = True
                        .ForeColorMatrix(1, oColumnScan.IdxCol) = oFontHeaderColor
                        .TextAlignMatrix(1, oColumnScan.IdxCol) = StockGridList.TextAlign.taCenterBottom
                    Next
                End If
            End With
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds row 2 as one cell spanning all columns with "No Matched." in the no-change colour; it
    ''' follows DeleteRow so that the new row is row 2.
    ''' </summary>
    Private Sub AddRowNoMatched()
        Try
            With oGridlist
                .AddItem("")
                .MergeColumnMatrix(2, 1) = oGridlist.Cols
                .TextMatrix(2, 1) = "No Matched."
                .ForeColorMatrix(2, 1) = oNoChgColor
                .TextAlignMatrix(2, 1) = StockGridList.TextAlign.taLeft
            End With
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the no-match row when there is no symbol list, or when the result is empty and
    ''' bRemoveRow is still set, meaning no usable reply has arrived since the request.
    ''' </summary>
    Private Sub RemoveRowForNoMatched()
        Dim bolIsCondition As Boolean = False
        Try
            If Not oSymbols Is Nothing Then
                If oSymbols.Symbols.Count = 0 AndAlso bRemoveRow Then
                    bolIsCondition = True
                End If
            Else
                bolIsCondition = True
            End If
            If bolIsCondition Then
                Call DeleteRow()
                Call AddRowNoMatched()
                Me.PictureBox1.Refresh()
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the blank rows with DrawRow when Rows reports 2 while bRemoveRow is set, or when
    ''' there is no symbol list.
    ''' </summary>
    Private Sub DrawRowForNoMatched()
        Dim bolIsCondition As Boolean = False
        Try
            If oSymbols Is Nothing = False Then
                If oGridlist.Rows = 2 AndAlso bRemoveRow Then
                    bolIsCondition = True
                End If
            Else
                bolIsCondition = True
            End If
            If bolIsCondition Then
                Call DeleteRow()
                Call DrawRow()
                Me.PictureBox1.Refresh()
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

#Region "BgWorker_InitialFormSeting"
    Delegate Sub InitialFormSetingHandler()

    ''' <summary>
    ''' Defers SetFormSetting to the UI thread through a BackgroundWorker, in the same way as
    ''' InitialCriteria, and returns at once.
    ''' </summary>
    Public Sub InitialFormSeting()
        Try
            Dim InitialFormSetingBgWorker As New System.ComponentModel.BackgroundWorker
            AddHandler InitialFormSetingBgWorker.DoWork, AddressOf Me.InitialFormSetingBgWorker_DoWork
            AddHandler InitialFormSetingBgWorker.RunWorkerCompleted, AddressOf Me.InitialFormSetingBgWorker_Complate
            InitialFormSetingBgWorker.RunWorkerAsync()
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub InitialFormSetingBgWorker_Complate(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            CType(sender, System.ComponentModel.BackgroundWorker).Dispose()
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub InitialFormSetingBgWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            Me.Invoke(New InitialFormSetingHandler(AddressOf InitialFormSetingProcess))
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Public Sub InitialFormSetingProcess()
        Try
            SetFormSetting()
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Sends a new scan request when conditions exist and no request is pending: rows are cleared
    ''' and blank rows drawn, the request string built, old result collections emptied, the request
    ''' sent asynchronously and the loading events raised. The reply arrives in
    ''' ws_ReturnValueCompleted, and sorting is reset so the new rows show in reply order.
    ''' </summary>
    Public Sub GetWebService()
        Dim strMsgOut As String
        Dim bRequestSent As Boolean = False
        Try
            If Not oConditions Is Nothing AndAlso oConditions.Conditions.Count > 0 AndAlso bIsGetWs Then
                strMsgOut = ""
                Call DeleteRow()
                Call DrawRowForNoMatched()
                ' After loading, the condition columns are renumbered and the view reset before
                ' the request string is built; during LoadControl only the string is built.
                If bLoaded Then
                    MoveGridlist()
                    oGridlist.SetDefaultScrollBar()
                    strMsgOut = InitialParameter()
                    ClearGridList()
                    PictureBox1.Refresh()
                Else
                    strMsgOut = InitialParameter()
                End If
                ' Emptied before the request so the next AddDataToGrid shows only the new reply.
                oSymbols.Symbols.Clear()
                dictSymbols.Clear()
                dictPainDataIncrease.Clear()
                If strMsgOut <> "" Then
                    bRemoveRow = True
                    DateResult = ""
                    ' DateResult is cleared so the first record of the reply sets it again.
                    ws.ReturnValueAsync(KeyAuth, "0026", strMsgOut)
                    bRequestSent = True
                End If
                RaiseEvent EnableLoading()
                RaiseEvent StartGetWs("", "SET")
                RaiseEvent ItemChange()
                oGridlist.CurrentColumnSort = Nothing
                oGridlist.UnSorted()
                oGridlist.SortStartRow = 1
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        Finally
            ' The toolbar label is updated whatever happened; "&" is doubled because tool strip
            ' text treats a single "&" as a mnemonic marker.
            tslblSymbolDesc.Text = GetConditionText.Replace("&", "&&")
            tslblSymbolDesc.ToolTipText = tslblSymbolDesc.Text
            ' The pending flag and the disabled toolbar are set only when a request went out, so a
            ' skipped or failed send leaves the control usable.
            If bRequestSent Then
                bIsGetWs = False
            End If

            intCurPageIdx = 0
            If bRequestSent Then
                tsTopMenu.Enabled = False
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Parses the reply: records separated by "|", fields by ";": decoded symbol, last, change,
    ''' then ceiling, floor and previous close at 5 to 7, board lot at 8, result date at 9 and
    ''' optional extra values at 10. A reply that is empty or contains "exception" or "error" in any
    ''' case counts as no match.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Dim arr() As String = Nothing
        Dim arrFlash() As String
        Dim oInc As clsDataIncrease
        Dim arrInc() As String = Nothing
        Try
            Dim arrData() As String
            Dim strResult As String
            Dim i As Integer
            Dim oSymbol As clsSymbol
            Dim idx As Integer

            strResult = e.Result
            If strResult <> "" AndAlso InStr(strResult.ToLower, "exception") <= 0 AndAlso InStr(strResult.ToLower, "error") <= 0 Then
                bRemoveRow = False
                arrFlash = Split(strResult, "|")
                For i = 0 To UBound(arrFlash)
                    If arrFlash(i) <> "" Then
                        arrData = Split(arrFlash(i), ";")
                        oSymbol = New clsSymbol
                        With oSymbol
                            .Symbol = oEncryptDecrypt.Decode(arrData(0))
                            .Last = CDbl(arrData(1))
                            .Chg = CDbl(arrData(2))
                            .Ceiling = CDbl(arrData(5))
                            .Floor = CDbl(arrData(6))
                            .Prev = CDbl(arrData(7))
                            .BoardLot = CDbl(arrData(8))
                            ' The IPO price is only looked up for symbols without a previous
                            ' close, since only then does the change rule below use it.
                            If .Prev = 0 Then
                                .IPO = GetIPO(.Symbol)
                            End If
                            If .Prev = 0 AndAlso .IPO = 0 Then
                                .Chg = 0
                            ElseIf .Last = 0 Then
                                .Chg = 0
                            ElseIf .Prev = 0 AndAlso .IPO <> 0 Then
                                .Chg = .Last - .IPO
                            End If
                            Try
                                ' Only the first record's date is kept; a record without field 9
                                ' throws inside this inner block and the date is simply left
                                ' unset.
                                If DateResult = "" Then
                                    DateResult = arrData(9)
                                End If
                            Catch ex As Exception

                            End Try

                            If UBound(arrData) >= 10 Then
                                ' Extra values come as "tag:value" pairs joined by "#". Tags are
                                ' looked up as sent against the lower-cased keys of dictIncrease,
                                ' and unknown tags are dropped. Example: "a:12.5#b:1.8" puts 12.5
                                ' and 1.8 in the columns mapped to a and b.
                                arr = arrData(10).Split(New Char() {"#"c})
                                listDataInc = New List(Of clsDataIncrease)
                                For idx = 0 To UBound(arr)
                                    arrInc = arr(idx).Split(New Char() {":"c})
                                    If dictIncrease.ContainsKey(arrInc(0)) Then
                                        oInc = New clsDataIncrease
                                        oInc.SymbolInc = .Symbol
                                        oInc.ColInc = dictIncrease(arrInc(0)).IdxCol
                                        oInc.ValInc = arrInc(1)
                                        listDataInc.Add(oInc)
                                    End If
                                Next
                                dictPainDataIncrease.Add(.Symbol, listDataInc)
                            End If
                        End With
                        ' A symbol repeated in one reply throws on dictionary Add and ends
                        ' parsing; records already read are still painted by the Finally block.
                        oSymbols.Symbols.Add(oSymbol)
                        dictSymbols.Add(oSymbol.Symbol, oSymbol)
                    End If
                Next
            Else
                RemoveRowForNoMatched()
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        Finally
            ' Runs even after a parse error, then releases the pending flag, toolbar and loading
            ' events that GetWebService set, and refreshes the criteria label.
            AddDataToGrid()
            bIsGetWs = True
            tsTopMenu.Enabled = True
            RaiseEvent Disableloading()
            RaiseEvent LoadComplete("", "SET")
            SetShowCriteria()
        End Try
    End Sub

    ''' <summary>
    ''' Clicks on the toolbar and its labels only signal that the control was activated.
    ''' </summary>
    Private Sub tsTopMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tslblFilter.Click, tslblSymbolDesc.Click, tsSeparator.Click, tsTopMenu.Click
        RaiseEvent Activated()
    End Sub

    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
    End Sub

    ''' <summary>
    ''' Wheel scrolling over the control is forwarded to the grid.
    ''' </summary>
    Private Sub wcScanTopFundamental_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseWheel
        oGridlist.OnMouseWheel(sender, e)
    End Sub

    Private Sub ToolStripSeparator1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ToolStripSeparator1.MouseDown, ToolStripSeparator5.MouseDown
        RaiseEvent Activated()
    End Sub

    ''' <summary>
    ''' Runs the selected profile: a selected clsCriteria copies its symbol type, industry, sector,
    ''' name and conditions into this control, while a plain text entry such as "Select Criteria"
    ''' re-runs the current Condition. Ignored until loaded and while a request is pending;
    ''' SelectProfileChange is raised only for a real profile.
    ''' </summary>
    Private Sub tsbtnLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbtnLoad.Click
        Dim oCriteria As clsCriteria
        Try
            If bLoaded AndAlso bIsGetWs Then
                oCriteria = Nothing
                If tscmbProfile.SelectedItem IsNot Nothing AndAlso TypeOf tscmbProfile.SelectedItem Is clsCriteria Then
                    oCriteria = tscmbProfile.SelectedItem
                    SymbolType = oCriteria.SymbolType
                    Industry = oCriteria.Industry
                    Sector = oCriteria.Sector
                    SaveCriteria = oCriteria.CriteriaName
                    Condition = oCriteria.Conditions
                End If
                InitialConditions(Condition)
                GetWebService()
                If oCriteria IsNot Nothing Then
                    RaiseEvent SelectProfileChange(oCriteria)
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
End Class
