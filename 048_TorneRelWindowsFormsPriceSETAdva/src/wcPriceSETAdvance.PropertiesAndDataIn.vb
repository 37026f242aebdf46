' Holds the configuration of a price-grid user control as properties over backing fields, and
' moves incoming text data and repaint requests onto the UI thread. Most appearance setters act
' only when the value really changes; once bLoaded is true they re-run the matching Set routine
' and repaint PictureBox1, while before that they just store the value. Connection setters push
' the same setting to ws, load_ws and wsDesc so the three web service clients stay configured
' alike. DataIn hands text to DataInProcess through Invoke, and RefreshPictureboxProcess throttles
' repaints with a BackgroundWorker that sleeps after each refresh. ResetPoTfex and SetDisplayMP
' walk every symbol of every page but redraw only TFEX rows on the active page.
Option Explicit On
Option Strict On

Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.EncryptCharacter
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.BroadcastMsg

Partial Public Class wcPriceSETAdvance
    Inherits UserControl

    ''' <summary>
    ''' Two separate Service instances that the URL and Set properties always configure identically;
    ''' WithEvents lets Handles clauses in the class bind to their events.
    ''' </summary>
    Private WithEvents ws As New TorneRel.Libraries.WebService.wsRef.Service
    Private WithEvents load_ws As New TorneRel.Libraries.WebService.wsRef.Service

#Region "Webservice"
    ''' <summary>
    ''' The support flags and display names in this region are plain stores with no side effects, so
    ''' changing them never repaints the grid.
    ''' </summary>
    Public Property IsSupportSETTHSIChangeName() As Boolean
        Get
            Return bIsSupportSETTHSIChangeName

        End Get
        Set(ByVal value As Boolean)
            bIsSupportSETTHSIChangeName = value
        End Set
    End Property
    Public Property IsSupportSET50FF() As Boolean
        Get
            Return bIsSupportSET50FF
        End Get
        Set(ByVal value As Boolean)
            bIsSupportSET50FF = value
        End Set
    End Property
    Public Property IsSupportSET100FF() As Boolean
        Get
            Return bIsSupportSET100FF
        End Get
        Set(ByVal value As Boolean)
            bIsSupportSET100FF = value
        End Set
    End Property
    Public Property SETTHSIUseName() As String
        Get
            Return strSETTHSIUseName

        End Get
        Set(ByVal value As String)
            strSETTHSIUseName = value
        End Set
    End Property

    Public Property SET50FFUseName() As String
        Get
            Return strSET50FFUseName

        End Get
        Set(ByVal value As String)
            strSET50FFUseName = value
        End Set
    End Property
    Public Property SET100FFUseName() As String
        Get
            Return strSET100FFUseName

        End Get
        Set(ByVal value As String)
            strSET100FFUseName = value
        End Set
    End Property
    Public Property SupportDisplay10BidOfferSET() As Boolean
        Get
            Return bSupportDisplay10BidOfferSET
        End Get
        Set(ByVal value As Boolean)
            bSupportDisplay10BidOfferSET = value
        End Set
    End Property

#End Region

#Region "Parameter"
    ''' <summary>
    ''' Get hands out the control's own dictionary object rather than a copy, so a caller that adds
    ''' or removes profiles changes what the control sees; Set replaces the reference.
    ''' </summary>
    Public Property dictAllProfile() As Dictionary(Of String, clsProfile)
        Get
            Return dictProfiles
        End Get
        Set(ByVal value As Dictionary(Of String, clsProfile))
            dictProfiles = value
        End Set
    End Property
    Public Property ControlType() As enumControlType
        Get
            Return oControlType
        End Get
        Set(ByVal value As enumControlType)
            oControlType = value
        End Set
    End Property

    ''' <summary>
    ''' The getter trims and writes the result back into the field, so reading " PTT " stores and
    ''' returns "PTT". A Nothing field compares equal to "" in Visual Basic, so it skips the Trim
    ''' and is returned as Nothing.
    ''' </summary>
    Public Property CurrentSelected() As String
        Get
            If strCurrentSelected <> "" Then strCurrentSelected = strCurrentSelected.Trim()
            Return strCurrentSelected
        End Get
        Set(ByVal value As String)
            strCurrentSelected = value
        End Set
    End Property

    ''' <summary>
    ''' An empty or Nothing sort type is replaced on first read by the text form of SortedType.Asc
    ''' and kept, so setting "" makes the next read restore that default.
    ''' </summary>
    Public Property CurrentSortType() As String
        Get
            If strCurrentSortType = "" Then
                strCurrentSortType = CStr(SortedType.Asc)
            End If
            Return strCurrentSortType
        End Get
        Set(ByVal value As String)
            strCurrentSortType = value
        End Set
    End Property
    ''' <summary>
    ''' Trims on read and writes back, like CurrentSelected; a Nothing field is returned unchanged.
    ''' </summary>
    Public Property CurrentSortColumn() As String
        Get
            If strCurrentSortColumn <> "" Then strCurrentSortColumn = strCurrentSortColumn.Trim()
            Return strCurrentSortColumn
        End Get
        Set(ByVal value As String)
            strCurrentSortColumn = value
        End Set
    End Property
    Public Property FlashBidOffVol() As Boolean
        Get
            Return m_FlashBidOffVol
        End Get
        Set(ByVal Value As Boolean)
            m_FlashBidOffVol = Value
        End Set
    End Property
    ''' <summary>
    ''' Comparing a string to Nothing in Visual Basic is true for both Nothing and "", so either
    ''' becomes "" and the getter never trims a null. The result is always trimmed and upper-cased.
    ''' </summary>
    Public Property CurMarketStatus() As String
        Get
            If strCurMarketStatus = Nothing Then strCurMarketStatus = ""
            Return strCurMarketStatus.Trim().ToUpper()
        End Get
        Set(ByVal value As String)
            ' The new value is stored trimmed and upper-cased, e.g. " open " is kept as "OPEN".
            If Me.strCurMarketStatus <> value Then
                strCurMarketStatus = value.Trim().ToUpper()
            End If
        End Set
    End Property

    Public Property ListOfTFEXInterest() As List(Of String)
        Get
            Return oListOfTFEXInterest
        End Get
        Set(ByVal value As List(Of String))
            oListOfTFEXInterest = value
        End Set
    End Property
    Public Property IsPermissionTFEX() As Boolean
        Get
            Return bIsPermissionTFEX
        End Get
        Set(ByVal value As Boolean)
            bIsPermissionTFEX = value
        End Set
    End Property
    Public Property IsPermissionSET() As Boolean
        Get
            Return bIsPermissionSET
        End Get
        Set(ByVal value As Boolean)
            bIsPermissionSET = value
        End Set
    End Property
    Public Property DisplayPoTime() As Boolean
        Get
            Return bDisplayPoTime
        End Get
        Set(ByVal value As Boolean)
            bDisplayPoTime = value
        End Set
    End Property
    ''' <summary>
    ''' Only a real change does work; after load it restyles the PO volume background through
    ''' SetPOPOVolumeBgStyle(Nothing) and repaints, before load it only updates the field.
    ''' </summary>
    Public Property POBgColor() As System.Drawing.Color
        Get
            Return oPOBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oPOBgColor <> value Then
                oPOBgColor = value
                If bLoaded Then
                    SetPOPOVolumeBgStyle(Nothing)
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property SymbolTfex() As List(Of String)
        Get
            Return arrIsTFEXSymbols
        End Get
        Set(ByVal value As List(Of String))
            arrIsTFEXSymbols = value
        End Set
    End Property
    Public Property SymbolSetAndMai() As List(Of String)
        Get
            Return arrIsSETSymbols
        End Get
        Set(ByVal value As List(Of String))
            arrIsSETSymbols = value
        End Set
    End Property

    Public Property DisplayPOVolume() As Boolean
        Get
            Return m_DisplayPOVolume
        End Get
        Set(ByVal Value As Boolean)
            m_DisplayPOVolume = Value
        End Set
    End Property
    Public Property MaxPOTimeTFEX() As String
        Get
            Return strMaxPOTimeTFEX
        End Get
        Set(ByVal value As String)
            strMaxPOTimeTFEX = value
        End Set
    End Property
    Public Property MaxPOTimeSET() As String
        Get
            Return strMaxPOTimeSET
        End Get
        Set(ByVal value As String)
            strMaxPOTimeSET = value
        End Set
    End Property
    Public Property TradingSet() As Boolean
        Get
            Return bTradingSet
        End Get
        Set(ByVal value As Boolean)
            bTradingSet = value
        End Set
    End Property
    Public Property SaveColumn() As String
        Get
            Return m_SaveColumn
        End Get
        Set(ByVal Value As String)
            m_SaveColumn = Value
        End Set
    End Property
    ''' <summary>
    ''' Stores the server time text as given; no parsing or validation happens here.
    ''' </summary>
    Public Property TimeServer() As String
        Get
            Return strTimeOfServer
        End Get
        Set(ByVal value As String)
            If strTimeOfServer <> value Then strTimeOfServer = value
        End Set
    End Property
    ''' <summary>
    ''' Exposes the drawing surface itself, so callers can hook its events or force a refresh
    ''' directly.
    ''' </summary>
    Public ReadOnly Property PictureBox() As PictureBox
        Get
            Return PictureBox1
        End Get
    End Property
    ''' <summary>
    ''' ws and load_ws are checked for Nothing but wsDesc is not, so wsDesc must already exist
    ''' before this or any of the other connection setters below runs.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As Net.WebProxy
        Set(ByVal value As Net.WebProxy)
            If ws IsNot Nothing Then ws.Proxy = value
            If load_ws IsNot Nothing Then load_ws.Proxy = value
            wsDesc.Proxy = value

        End Set
    End Property
    ''' <summary>
    ''' The same timeout value goes to all three clients, so they cannot differ after this call.
    ''' </summary>
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            If ws IsNot Nothing Then ws.Timeout = value
            If load_ws IsNot Nothing Then load_ws.Timeout = value
            wsDesc.Timeout = value

        End Set
    End Property
    ''' <summary>
    ''' Sets MyKeepAlive on each client, following the same null-check pattern as the proxy.
    ''' </summary>
    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            If ws IsNot Nothing Then ws.MyKeepAlive = value
            If load_ws IsNot Nothing Then load_ws.MyKeepAlive = value
            wsDesc.MyKeepAlive = value

        End Set
    End Property
    ''' <summary>
    ''' The SOAP protocol version applies to every client, keeping request formats consistent
    ''' between ws, load_ws and wsDesc.
    ''' </summary>
    Public WriteOnly Property SetMySoapVersion() As Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            If ws IsNot Nothing Then ws.SoapVersion = value
            If load_ws IsNot Nothing Then load_ws.SoapVersion = value
            wsDesc.SoapVersion = value

        End Set
    End Property
    ''' <summary>
    ''' Sets the HTTP version on all three clients in the same order as the other connection
    ''' setters.
    ''' </summary>
    Public WriteOnly Property SetMyHttpVersion() As Version
        Set(ByVal value As System.Version)
            If ws IsNot Nothing Then ws.MyHttpVersion = value
            If load_ws IsNot Nothing Then load_ws.MyHttpVersion = value
            wsDesc.MyHttpVersion = value

        End Set
    End Property
    ''' <summary>
    ''' Change-only; after load it re-applies the header background through SetHeaderBgColor and
    ''' repaints.
    ''' </summary>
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
    ''' <summary>
    ''' Change-only; after load SetFontHeaderColor re-applies the header text colour before the
    ''' repaint.
    ''' </summary>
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
    ''' Once loaded, a single symbol becomes the drag symbol and any list with a ";" clears it.
    ''' InStr gives the 1-based position or 0, so "PTT" yields 0 and sets strDragSymbol to "PTT",
    ''' while "PTT;AOT" yields 4 and sets it to "". An empty list also yields 0 and sets it to "".
    ''' Before load strDragSymbol is left untouched.
    ''' </summary>
    Public Property SymbolList() As String
        Get
            Return m_SymbolList
        End Get
        Set(ByVal Value As String)
            m_SymbolList = Value
            If bLoaded Then
                Dim i As Integer
                i = InStr(m_SymbolList, ";", CompareMethod.Text)
                If i <= 0 Then
                    strDragSymbol = m_SymbolList
                Else
                    strDragSymbol = ""
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other colour setters, this stores with no change check and no repaint.
    ''' </summary>
    Public Property BgLinkColor() As System.Drawing.Color
        Get
            Return m_BgLinkColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_BgLinkColor = Value
        End Set
    End Property

    Public Property ToolTip() As Boolean
        Get
            Return m_ToolTip
        End Get
        Set(ByVal Value As Boolean)
            m_ToolTip = Value
        End Set
    End Property
    ''' <summary>
    ''' The guard only skips identical assignments; nothing else reacts to a new key.
    ''' </summary>
    Public Property KeyAuth() As String
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal Value As String)
            If m_KeyAuth <> Value Then m_KeyAuth = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored only; no repaint or grid update follows a change.
    ''' </summary>
    Public Property Flash() As Boolean
        Get
            Return m_Flash
        End Get
        Set(ByVal Value As Boolean)
            If m_Flash <> Value Then m_Flash = Value
        End Set
    End Property
    ''' <summary>
    ''' Points ws, load_ws and wsDesc at the same address. Unlike the connection setters above, ws
    ''' and load_ws are used here without a Nothing check, so both must exist when URL is set.
    ''' </summary>
    Public Property URL() As String
        Get
            Return m_URL
        End Get
        Set(ByVal value As String)
            m_URL = value
            ws.Url = m_URL
            load_ws.Url = m_URL

            wsDesc.Url = value
        End Set
    End Property

    ''' <summary>
    ''' After load, VisibleComboBox runs before SetDisplayVolume; this setter does not call
    ''' PictureBox1.Refresh itself.
    ''' </summary>
    Public Property DisplayVolume() As Boolean
        Get
            Return m_DisplayVolume
        End Get
        Set(ByVal Value As Boolean)
            If m_DisplayVolume <> Value Then
                m_DisplayVolume = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetDisplayVolume()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stores the flag only; nothing is redrawn here when it changes.
    ''' </summary>
    Public Property DisplayBuySell() As Boolean
        Get
            Return bDisplayBuySell
        End Get
        Set(ByVal Value As Boolean)
            If bDisplayBuySell <> Value Then
                bDisplayBuySell = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' After load, VisibleComboBox runs first and then initialAutoComplete rebuilds the
    ''' autocomplete setup for the new state.
    ''' </summary>
    Public Property AutoComplete() As Boolean
        Get
            Return m_AutoComplete
        End Get
        Set(ByVal Value As Boolean)
            If m_AutoComplete <> Value Then
                m_AutoComplete = Value
                If bLoaded Then
                    VisibleComboBox()
                    initialAutoComplete()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' After load the steps run in a fixed order: VisibleComboBox, SetFont, SetArrTextColumn,
    ''' SetMinColumnWidth, then a repaint. FontSize uses the same sequence.
    ''' </summary>
    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal Value As String)
            If m_FontName <> Value Then
                m_FontName = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetFont()
                    SetArrTextColumn()
                    SetMinColumnWidth()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The change check compares Doubles exactly, so any difference, however small, triggers the
    ''' full font and column rebuild after load.
    ''' </summary>
    Public Property FontSize() As Double
        Get
            Return m_FontSize
        End Get
        Set(ByVal Value As Double)
            If m_FontSize <> Value Then
                m_FontSize = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetFont()
                    SetArrTextColumn()
                    SetMinColumnWidth()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The two bid/offer volume colours are stored on change only, with no restyle or repaint here.
    ''' </summary>
    Public Property BidOffVolDownColor() As System.Drawing.Color
        Get
            Return m_BidOffVolDownColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_BidOffVolDownColor <> Value Then
                m_BidOffVolDownColor = Value
            End If
        End Set
    End Property
    Public Property BidOffVolUpColor() As System.Drawing.Color
        Get
            Return m_BidOffVolUpColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_BidOffVolUpColor <> Value Then
                m_BidOffVolUpColor = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Change-only; after load SetSortHeaderBgColor recolours the sorted column header and then the
    ''' grid repaints.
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
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The colour setters from here on share one shape: act only on change, and after load call
    ''' VisibleComboBox, then their own Set routine, then repaint.
    ''' </summary>
    Public Property AvgColor() As System.Drawing.Color
        Get
            Return m_AvgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_AvgColor <> Value Then
                m_AvgColor = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetAvgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' Follows the change-then-apply pattern through SetPremiumColor.
    ''' </summary>
    Public Property PremiumColor() As System.Drawing.Color
        Get
            Return m_PremiumColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_PremiumColor <> Value Then
                m_PremiumColor = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetPremiumColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Applies through SetBuyColor after VisibleComboBox, then repaints.
    ''' </summary>
    Public Property BuyColor() As System.Drawing.Color
        Get
            Return m_BuyColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_BuyColor <> Value Then
                m_BuyColor = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetBuyColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Applies through SetSellColor after VisibleComboBox, then repaints.
    ''' </summary>
    Public Property SellColor() As System.Drawing.Color
        Get
            Return m_SellColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_SellColor <> Value Then
                m_SellColor = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetSellColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Applies through SetPrevColor after VisibleComboBox, then repaints.
    ''' </summary>
    Public Property PrevColor() As System.Drawing.Color
        Get
            Return m_PrevColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_PrevColor <> Value Then
                m_PrevColor = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetPrevColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Applies through SetBgColor after VisibleComboBox, then repaints.
    ''' </summary>
    Public Property BgColor() As System.Drawing.Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_BgColor <> Value Then
                m_BgColor = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Get returns the control's autocomplete combo box instance; Set replaces the reference the
    ''' control works with.
    ''' </summary>
    Public Property ComboBox() As ComboBox
        Get
            Return ComboBox_Autocomplete
        End Get
        Set(ByVal value As ComboBox)
            ComboBox_Autocomplete = value
        End Set
    End Property

    ''' <summary>
    ''' Applies through SetGridColor after VisibleComboBox, then repaints.
    ''' </summary>
    Public Property GridColor() As System.Drawing.Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_GridColor <> Value Then
                m_GridColor = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetGridColor()
                    PictureBox1.Refresh()

                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Applies through SetPoColor after VisibleComboBox, then repaints.
    ''' </summary>
    Public Property PoColor() As System.Drawing.Color
        Get
            Return m_PoColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_PoColor <> Value Then
                m_PoColor = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetPoColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Ceiling, floor, up, down, no-change and normal colours all go through the one SetFontColor
    ''' routine rather than a routine of their own.
    ''' </summary>
    Public Property CeilingColor() As System.Drawing.Color
        Get
            Return m_CeilingColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_CeilingColor <> Value Then
                m_CeilingColor = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetFontColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Uses SetFontColor like CeilingColor.
    ''' </summary>
    Public Property FloorColor() As System.Drawing.Color
        Get
            Return m_FloorColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_FloorColor <> Value Then
                m_FloorColor = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetFontColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Applies through SetVolumeColor after VisibleComboBox, then repaints.
    ''' </summary>
    Public Property VolumeColor() As System.Drawing.Color
        Get
            Return m_VolumeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_VolumeColor <> Value Then
                m_VolumeColor = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetVolumeColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Applies through SetValueColor after VisibleComboBox, then repaints.
    ''' </summary>
    Public Property ValueColor() As System.Drawing.Color
        Get
            Return m_ValueColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_ValueColor <> Value Then
                m_ValueColor = Value

                If bLoaded Then
                    VisibleComboBox()
                    SetValueColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set

    End Property
    ''' <summary>
    ''' Applies through SetDateTimeColor after VisibleComboBox, then repaints.
    ''' </summary>
    Public Property DateTimeColor() As System.Drawing.Color
        Get
            Return m_DateTimeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_DateTimeColor <> Value Then
                m_DateTimeColor = Value

                If bLoaded Then
                    VisibleComboBox()
                    SetDateTimeColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other colours, this is pushed straight to oGridList whenever the grid list
    ''' exists, even before load, with no VisibleComboBox call. The repaint still waits for bLoaded.
    ''' If oGridList is Nothing, the value is only stored.
    ''' </summary>
    Public Property FlashColor() As System.Drawing.Color
        Get
            Return m_FlashColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_FlashColor <> Value Then
                m_FlashColor = Value
                If oGridList Is Nothing = False Then
                    oGridList.FlashColor = m_FlashColor
                    If bLoaded Then PictureBox1.Refresh()
                End If

            End If

        End Set

    End Property

    ''' <summary>
    ''' Uses SetFontColor like CeilingColor.
    ''' </summary>
    Public Property UpColor() As System.Drawing.Color
        Get
            Return m_UpColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_UpColor <> Value Then
                m_UpColor = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetFontColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Uses SetFontColor like CeilingColor.
    ''' </summary>
    Public Property DownColor() As System.Drawing.Color
        Get
            Return m_DownColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_DownColor <> Value Then
                m_DownColor = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetFontColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Uses SetFontColor like CeilingColor.
    ''' </summary>
    Public Property NoChgColor() As System.Drawing.Color
        Get
            Return m_NoChgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_NoChgColor <> Value Then
                m_NoChgColor = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetFontColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Uses SetFontColor like CeilingColor.
    ''' </summary>
    Public Property NormalColor() As System.Drawing.Color
        Get
            Return m_NormalColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_NormalColor <> Value Then
                m_NormalColor = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetFontColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

#End Region

#Region "Sub"

    ''' <summary>
    ''' May be called from any thread. Invoke runs DataInProcess on the UI thread and blocks the
    ''' caller until it finishes. Invoke rethrows exceptions from DataInProcess and throws when the
    ''' control has no window handle yet; both reach the Catch, are reported through SendErrorMsg
    ''' and are not rethrown.
    ''' </summary>
    Public Sub DataIn(ByVal TextdataIn As String)
        Try
            Me.Invoke(New DataInHandler(AddressOf DataInProcess), New Object() {TextdataIn})
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DataIn ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Runs on the UI thread only, via the Invoke in BackgroundWorker1_DoWork.
    ''' </summary>
    Private Sub RefreshPicturebox()
        PictureBox1.Refresh()
    End Sub

    ''' <summary>
    ''' A request made while the worker is busy is dropped, not queued. Calls at 0, 100 and 200 ms
    ''' give one repaint at 0 ms, and the next accepted call is one made after the worker's 300 ms
    ''' sleep ends.
    ''' </summary>
    Public Sub RefreshPictureboxProcess()
        If BackgroundWorker1.IsBusy <> True Then
            BackgroundWorker1.RunWorkerAsync()
        End If
    End Sub

    ''' <summary>
    ''' Runs on a worker thread, so the repaint is marshalled to the UI thread with Invoke, which
    ''' waits for it. The sleep afterwards keeps IsBusy true for 300 ms, and that busy window is
    ''' what throttles RefreshPictureboxProcess.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Me.Invoke(New RefreshPictureboxCallBack(AddressOf RefreshPicturebox), New Object() {})
        System.Threading.Thread.Sleep(300)
    End Sub

    ''' <summary>
    ''' Marks PO as "N/A" for TFEX symbols whose resolved market code has ResetPO set in
    ''' dictDisplayMP, and redraws only those on the active page.
    ''' </summary>
    Private Sub ResetPoTfex()
        Try
            Dim strMarketCodeId As String = ""
            ' Walks every page, not just the active one, so PO values on hidden pages are reset
            ' too but are not redrawn.
            For Each oListOfSymbol As clsListOfSymbols In oPages.ListOfSymbols
                For Each o As clsSymbol In oListOfSymbol.Symbols.Values
                    If o.Symbol <> "" AndAlso o.SymbolType = enumSymbolType.Tfex Then
                        ' Cleared for each symbol so a code resolved for the previous symbol
                        ' cannot carry over.
                        strMarketCodeId = ""
                        ' The instrument class mapping takes priority. For example, an
                        ' InstrumentClassId absent from dictClassId leaves the code empty, and
                        ' then a MarketCodeId of "M" mapped to "F" in dictMarketId gives "F".
                        If o.InstrumentClassId <> "" Then
                            If dictClassId.ContainsKey(o.InstrumentClassId) = True Then
                                strMarketCodeId = dictClassId(o.InstrumentClassId)
                            End If
                        End If
                        If strMarketCodeId = "" Then
                            If o.MarketCodeId <> "" AndAlso dictMarketId.ContainsKey(o.MarketCodeId) = True Then
                                strMarketCodeId = dictMarketId(o.MarketCodeId)
                            End If
                        End If
                        ' Nothing is reset unless bGetWs is true; the symbol walk still runs but
                        ' changes no symbol.
                        If bGetWs = True Then
                            If strMarketCodeId <> "" Then
                                ' A code with no entry in dictDisplayMP leaves PO as it is.
                                If dictDisplayMP.ContainsKey(strMarketCodeId) Then
                                    If dictDisplayMP(strMarketCodeId).ResetPO = True Then
                                        o.PO = "N/A"
                                        ' Pages are matched by their index in ListOfSymbols.
                                        ' oListOfSymbol always has an index of 0 or more, so if
                                        ' ActivePage is not in the list, IndexOf gives -1 and no
                                        ' row is redrawn.
                                        If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oListOfSymbol) Then
                                            o.RefreshTextData(Me)
                                        End If

                                    End If
                                End If
                            End If
                        End If
                    End If
                Next

            Next
        Catch ex As Exception
            ' Any exception ends the whole walk, so symbols after the failing one keep their old
            ' PO; the error is reported through SendErrorMsg and not rethrown.
            RaiseEvent SendErrorMsg(" Sub ResetPoTfex ", ex.Message)

        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Redraws the text of every TFEX symbol with a non-empty Symbol on the active page without
    ''' changing its data, matching pages by index as ResetPoTfex does.
    ''' </summary>
    Private Sub SetDisplayMP()
        Try
            For Each oListOfSymbol As clsListOfSymbols In oPages.ListOfSymbols
                For Each o As clsSymbol In oListOfSymbol.Symbols.Values
                    If o.Symbol <> "" AndAlso o.SymbolType = enumSymbolType.Tfex Then
                        If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oListOfSymbol) Then
                            o.RefreshTextData(Me)
                        End If
                    End If
                Next

            Next
        Catch ex As Exception
            ' An exception stops the remaining redraws and is reported through SendErrorMsg
            ' instead of being rethrown.
            RaiseEvent SendErrorMsg("Sub SetDisplayMP ", ex.Message)
        End Try
    End Sub

End Class
