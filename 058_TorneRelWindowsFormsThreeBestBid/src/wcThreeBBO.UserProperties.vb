' Holds the control's settings (colors, fonts, display flags, the current symbol and the
' web-service connection options) and pushes each change to the grids, brushes, picture boxes and
' service clients that use it. Most setters write a backing field first. Only when bLoaded is true
' do they call the matching Set routine and refresh the drawing surfaces; before that, only the
' field changes. SymbolList is the main control path: a symbol found in the autocomplete list
' clears the data, reformats, calls GetWebService, repaints and raises ItemChange. A few settings
' live in mdlFunction rather than on this instance, and the connection options are copied to both
' ws and wsDesc. The file also builds a flag-to-wording dictionary from a delimited string and
' chooses the wording shown in place of a zero price.
Imports System.ComponentModel
Imports System.Web.Services.Protocols

Partial Public Class wcThreeBBO
    Inherits System.Windows.Forms.UserControl

#Region "Private Members "


#End Region


#Region "Public Members"

#End Region

#Region "Events"

    Public Event OrderBookStateChanged As OrderBookStateChangedEventHandler
    ''' <summary>
    ''' Reports whether a symbol is an exact entry in the combo box's autocomplete source.
    ''' SymbolList uses this answer to accept or reject a new symbol.
    ''' </summary>
    Private Function CheckInAutoComplete(ByVal text As String) As Boolean
        ' VB string comparison treats Nothing as equal to "", so both Nothing and empty input
        ' return False without searching the list.
        If text = "" Then Return False
        Return Me.ComboBox_AutoComplete.AutoCompleteCustomSource.Contains(text)
    End Function

#End Region

#Region "User Define Properties"

    ''' <summary>
    ''' Backed by mdlFunction rather than by a field of this control, so reading or writing it acts
    ''' on mdlFunction.bDisplayOrderBookState directly.
    ''' </summary>
    Public Property DisplayOrderBookState() As Boolean
        Get
            Return mdlFunction.bDisplayOrderBookState
        End Get
        Set(ByVal value As Boolean)
            mdlFunction.bDisplayOrderBookState = value
        End Set
    End Property

    ''' <summary>
    ''' Set-once dictionary. The setter assigns only while the stored dictionary is Nothing and the
    ''' new one is not, so later assignments, including Nothing, are ignored. The getter returns the
    ''' stored reference itself, so callers can change its contents.
    ''' </summary>
    Public Property MarketStatusSET() As Generic.Dictionary(Of String, String)
        Get
            Return mdlFunction.dictMarketStatusSET
        End Get
        Set(ByVal value As Generic.Dictionary(Of String, String))
            If mdlFunction.dictMarketStatusSET Is Nothing AndAlso Not value Is Nothing Then
                mdlFunction.dictMarketStatusSET = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same set-once rule as MarketStatusSET, applied to mdlFunction.dictFlagDesc.
    ''' </summary>
    Public Property FlagDesc() As Generic.Dictionary(Of String, String)
        Get
            Return mdlFunction.dictFlagDesc
        End Get
        Set(ByVal value As Generic.Dictionary(Of String, String))
            If mdlFunction.dictFlagDesc Is Nothing AndAlso Not value Is Nothing Then
                mdlFunction.dictFlagDesc = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Stored only; changing this color triggers no restyling or repaint here.
    ''' </summary>
    Public Property BidOffVolDownColor() As Color
        Get
            Return m_BidOffVolDownColor
        End Get
        Set(ByVal value As Color)
            ' System.Drawing.Color equality compares more than the ARGB value, so Color.Red and
            ' Color.FromArgb(255, 0, 0) are unequal and swapping one for the other still counts as
            ' a change.
            If m_BidOffVolDownColor <> value Then
                m_BidOffVolDownColor = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Stored only, like BidOffVolDownColor.
    ''' </summary>
    Public Property BidOffVolUpColor() As Color
        Get
            Return m_BidOffVolUpColor
        End Get
        Set(ByVal value As Color)
            If m_BidOffVolUpColor <> value Then
                m_BidOffVolUpColor = value
            End If
        End Set
    End Property
    Public Property FlashBidOffVol() As Boolean
        Get
            Return m_FlashBidOffVol
        End Get
        Set(ByVal value As Boolean)
            m_FlashBidOffVol = value
        End Set
    End Property
    ''' <summary>
    ''' Always normalised to trimmed upper case, so " open " is stored and returned as "OPEN".
    ''' CompareATOATC uses this value as a lookup key when order book state is not supported.
    ''' </summary>
    Public Property CurMarketStatus() As String
        Get
            ' Under VB string comparison this matches both Nothing and "". Replacing Nothing with
            ' "" keeps the Trim call below from failing on an unset field.
            If strCurMarketStatus = Nothing Then
                strCurMarketStatus = ""
            End If
            Return strCurMarketStatus.Trim.ToUpper
        End Get
        Set(ByVal value As String)
            If strCurMarketStatus <> value.Trim().ToUpper Then
                strCurMarketStatus = value.Trim().ToUpper
            End If
        End Set
    End Property
    ''' <summary>
    ''' On a real change after load, reapplies the volume style, then its background, then the PO/PC
    ''' display, in that order.
    ''' </summary>
    Public Property POVolAccVolStyle() As enumPOVolAccVol
        Get
            Return ePOVolAccVolStyle
        End Get
        Set(ByVal value As enumPOVolAccVol)
            If ePOVolAccVolStyle <> value Then
                ePOVolAccVolStyle = value
                ' Before the control has loaded, only the field is updated and nothing is restyled
                ' here.
                If bLoaded Then
                    SetPOVolAccVolStyle()
                    SetPOVolAccVolBgStyle()
                    SetDisplayPOPC()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' On a real change after load, reapplies the order-book-state styling; otherwise only the
    ''' field changes.
    ''' </summary>
    Public Property PremiumOrderBookState() As enumPremiumOrderBookState
        Get
            Return oPremiumOrderBookState
        End Get
        Set(ByVal value As enumPremiumOrderBookState)
            If oPremiumOrderBookState <> value Then
                oPremiumOrderBookState = value
                If bLoaded Then
                    SetPremiumOrderBookStateStyle()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' A new PO background reapplies both the PO background and the PO volume background, since
    ''' both depend on oPOBgColor.
    ''' </summary>
    Public Property POBgColor() As System.Drawing.Color
        Get
            Return oPOBgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If oPOBgColor <> Value Then
                oPOBgColor = Value
                If bLoaded Then
                    SetPoBgStyle()
                    SetPOVolAccVolBgStyle()
                End If
            End If
        End Set
    End Property
    Public Property DisplayPoTime() As Boolean
        Get
            Return bDisplayPoTime
        End Get
        Set(ByVal Value As Boolean)
            bDisplayPoTime = Value
        End Set
    End Property
    Public Property DisplayPOVol() As Boolean
        Get
            Return bDisplayPOVol
        End Get
        Set(ByVal Value As Boolean)
            bDisplayPOVol = Value
        End Set
    End Property
    Public Property MaxPoTimeStamp() As String
        Get
            Return strMaxPoTimeStamp
        End Get
        Set(ByVal value As String)
            strMaxPoTimeStamp = value
        End Set
    End Property
    Public Property TimeServer() As String
        Get
            Return strTimeOfServer
        End Get
        Set(ByVal Value As String)
            If strTimeOfServer <> Value Then
                strTimeOfServer = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Exposes PictureBox1, the surface that most visual setters in this file refresh after a
    ''' change.
    ''' </summary>
    Public ReadOnly Property PictureBox() As PictureBox
        Get
            Return Me.PictureBox1
        End Get
    End Property
    Public Property Parameter() As Integer
        Get
            Return m_Parameter
        End Get
        Set(ByVal Value As Integer)
            m_Parameter = Value
        End Set
    End Property
    Public Property InstrumentTypeId() As String
        Get
            Return strInstrumentTypeId
        End Get
        Set(ByVal Value As String)
            strInstrumentTypeId = Value
        End Set
    End Property
    ''' <summary>
    ''' InstrumentTypeId and UnderlyingId are plain stores. SetDisplayUnderlyingId derives
    ''' DisplayUnderLyingID from the two of them.
    ''' </summary>
    Public Property UnderlyingId() As String
        Get
            Return strUnderlyingId
        End Get
        Set(ByVal Value As String)
            strUnderlyingId = Value
        End Set
    End Property
    ''' <summary>
    ''' Maps the raw underlying id to the name shown. Exceptions are swallowed, so
    ''' DisplayUnderLyingID simply keeps its previous value if anything fails.
    ''' </summary>
    Private Sub SetDisplayUnderlyingId()
        Try
            ' An empty id and "S50" both map to "SET50"; Nothing is treated as "" here as well.
            If strUnderlyingId = "" OrElse strUnderlyingId = "S50" Then
                Me.DisplayUnderLyingID = "SET50"
            ElseIf (InStr(strUnderlyingId, "GOLD", CompareMethod.Text) > 0 AndAlso strInstrumentTypeId = "MF") Then
                Me.DisplayUnderLyingID = "GOLDPRICE"
            Else
                Me.DisplayUnderLyingID = Me.UnderlyingId
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Setting this also forwards the value to o3BBO when o3BBO exists, keeping both copies in
    ''' step. If o3BBO is Nothing, only the local field changes.
    ''' </summary>
    Public Property DisplayUnderLyingID() As String
        Get
            Return strDisplayUnderlyingId
        End Get
        Set(ByVal Value As String)
            strDisplayUnderlyingId = Value
            If Not o3BBO Is Nothing Then o3BBO.DisplayUnderLyingID = Value
        End Set
    End Property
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
    ''' Applies one proxy object to both service clients, ws and wsDesc.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            Me.ws.Proxy = value
            Me.wsDesc.Proxy = value
        End Set
    End Property
    ''' <summary>
    ''' The timeout, keep-alive, SOAP version and HTTP version setters share one pattern: ws is set
    ''' only when it is not Nothing, while wsDesc is always set.
    ''' </summary>
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            If Not Me.ws Is Nothing Then Me.ws.Timeout = value
            Me.wsDesc.Timeout = value
        End Set
    End Property
    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            If Not Me.ws Is Nothing Then Me.ws.MyKeepAlive = value
            Me.wsDesc.MyKeepAlive = value
        End Set
    End Property
    Public WriteOnly Property SetMySoapVersion() As SoapProtocolVersion
        Set(ByVal value As SoapProtocolVersion)
            If Not Me.ws Is Nothing Then Me.ws.SoapVersion = value
            Me.wsDesc.SoapVersion = value
        End Set
    End Property
    Public WriteOnly Property SetMyHttpVersion() As Version
        Set(ByVal value As Version)
            If Not Me.ws Is Nothing Then Me.ws.MyHttpVersion = value
            Me.wsDesc.MyHttpVersion = value
        End Set
    End Property
    ''' <summary>
    ''' After load, applies the header background and repaints PictureBox1 so the new color shows at
    ''' once.
    ''' </summary>
    Public Property HeaderBgColor() As Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal value As Color)
            If m_HeaderBgColor <> value Then
                m_HeaderBgColor = value
                If bLoaded Then
                    SetHeaderBgColor()
                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set

    End Property
    Public Property SubHeaderColor() As Color
        Get
            Return m_SubHeaderBgColor
        End Get
        Set(ByVal value As Color)
            If m_SubHeaderBgColor <> value Then
                m_SubHeaderBgColor = value
                If bLoaded Then
                    SetSubHeaderBgColor()
                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set

    End Property
    ''' <summary>
    ''' The header-text brush is rebuilt on every color change, even before load. The previous brush
    ''' is disposed first so each change releases its GDI+ brush.
    ''' </summary>
    Public Property FontHeaderColor() As Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal value As Color)
            If m_FontHeaderColor <> value Then
                m_FontHeaderColor = value
                If Me.brFontHeadColor IsNot Nothing Then Me.brFontHeadColor.Dispose()
                Me.brFontHeadColor = New SolidBrush(Me.m_FontHeaderColor)
                If bLoaded Then SetFontHeaderColor()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored only. CompareATOATC reads it to choose between the BBOSet wording rules and the
    ''' class/market rules.
    ''' </summary>
    Public Property BidOfferType() As enumBidOfferType
        Get
            Return m_BidOfferType
        End Get
        Set(ByVal value As enumBidOfferType)
            If m_BidOfferType <> value Then
                m_BidOfferType = value
            End If

        End Set
    End Property

    Public Property Flash() As Boolean
        Get
            Return m_Flash
        End Get
        Set(ByVal value As Boolean)
            m_Flash = value
        End Set
    End Property

    ''' <summary>
    ''' Changing the symbol is what triggers a reload of the control's data. Only values present in
    ''' the autocomplete list are accepted once the control has loaded.
    ''' </summary>
    Public Property SymbolList() As String
        Get
            Return m_SymbolList
        End Get
        Set(ByVal value As String)
            If m_SymbolList <> value Then
                Dim strTemp As String
                ' Keeps the previous symbol so that a rejected value can be rolled back.
                strTemp = m_SymbolList

                m_SymbolList = value
                ' Accepted only when non-empty and an exact autocomplete entry. With "PTT" in the
                ' list, setting "PTT" proceeds, while "XYZ" goes to the rollback branch.
                If m_SymbolList <> "" AndAlso CheckInAutoComplete(m_SymbolList) Then
                    ' SetBidOfferType runs even before load; the reload steps below run only after
                    ' load.
                    SetBidOfferType()
                    If bLoaded Then
                        ' Reload order: old data is cleared and the layout reformatted before
                        ' GetWebService is called. The surface is then repainted, and ItemChange
                        ' reports the new symbol with the current BidOfferType.
                        ClearData()
                        Set3BBOFormat()
                        GetWebService()
                        Me.PictureBox1.Refresh()
                        RaiseEvent ItemChange(m_SymbolList, m_BidOfferType)
                    End If
                Else
                    ' A rejected symbol is rolled back only after load. Before load, the unchecked
                    ' value stays in m_SymbolList.
                    If bLoaded Then
                        m_SymbolList = strTemp
                    End If

                End If
            End If
        End Set

    End Property

    Public Property DisplayVolume() As Boolean
        Get
            Return m_DisplayVolume
        End Get
        Set(ByVal value As Boolean)
            If m_DisplayVolume <> value Then
                m_DisplayVolume = value
                ' After load, SetDisplayVolume applies the new flag; before load, only the field
                ' changes.
                If bLoaded Then SetDisplayVolume()
            End If

        End Set

    End Property

    ''' <summary>
    ''' After load, initialAutoComplete switches the combo box between suggest-as-you-type and plain
    ''' text entry.
    ''' </summary>
    Public Property AutoComplete() As Boolean
        Get
            Return m_AutoComplete
        End Get
        Set(ByVal value As Boolean)
            If m_AutoComplete <> value Then
                m_AutoComplete = value
                If bLoaded Then initialAutoComplete()

            End If

        End Set

    End Property

    Public Property ToolTip() As Boolean
        Get
            Return m_ToolTip
        End Get
        Set(ByVal value As Boolean)
            m_ToolTip = value
        End Set
    End Property

    Public Property KeyAuth() As String
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal value As String)
            m_KeyAuth = value
        End Set
    End Property

    ''' <summary>
    ''' Points both the ws and wsDesc service clients at the same address.
    ''' </summary>
    Public Property URL() As String
        Get
            Return m_URL
        End Get
        Set(ByVal value As String)
            m_URL = value
            ws.Url = m_URL
            wsDesc.Url = value
        End Set
    End Property

    ''' <summary>
    ''' After load, reapplies the background and repaints both the open-price dialog and the main
    ''' picture box.
    ''' </summary>
    Public Property BgColor() As Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal value As Color)
            If m_BgColor <> value Then
                m_BgColor = value
                If bLoaded Then
                    SetBgColor()
                    Me.pbOpenPriceDialog.Refresh()
                    PictureBox1.Refresh()
                End If
            End If

        End Set

    End Property

    ''' <summary>
    ''' After load, reapplies the border color to both grids and repaints both surfaces.
    ''' </summary>
    Public Property GridColor() As Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal value As Color)
            If m_GridColor <> value Then
                m_GridColor = value
                If bLoaded Then
                    SetGridColor()
                    Me.pbOpenPriceDialog.Refresh()
                    PictureBox1.Refresh()
                End If
            End If

        End Set

    End Property

    ''' <summary>
    ''' After load, the steps run in a fixed order: apply the font, recompute minimum column widths,
    ''' resize the picture box, rebuild the open-price dialog, then repaint both surfaces. FontSize
    ''' follows the same sequence.
    ''' </summary>
    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            If m_FontName <> value Then
                m_FontName = value
                If bLoaded Then
                    SetFont()
                    SetMinColumnWidth()
                    Me.ResizePictureBox()
                    InitialOpenPriceDialog()
                    pbOpenPriceDialog.Refresh()
                    PictureBox1.Refresh()
                End If
            End If

        End Set

    End Property

    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            If m_FontSize <> value Then
                m_FontSize = value
                If bLoaded Then
                    SetFont()
                    SetMinColumnWidth()
                    Me.ResizePictureBox()
                    InitialOpenPriceDialog()
                    pbOpenPriceDialog.Refresh()
                    PictureBox1.Refresh()
                End If

            End If
        End Set

    End Property

    ''' <summary>
    ''' Up and down colors rebuild their brushes on change, disposing the old brush first, even
    ''' before load. NoChgColor, CeilingColor and FloorColor only restyle through SetFontColor after
    ''' load.
    ''' </summary>
    Public Property UpColor() As Color
        Get
            Return m_UpColor
        End Get
        Set(ByVal value As Color)
            If m_UpColor <> value Then
                m_UpColor = value
                If Me.brUpColor IsNot Nothing Then Me.brUpColor.Dispose()
                Me.brUpColor = New SolidBrush(Me.m_UpColor)
                If bLoaded Then SetFontColor()
            End If
        End Set

    End Property

    Public Property NoChgColor() As Color
        Get
            Return m_NoChgColor
        End Get
        Set(ByVal value As Color)
            If m_NoChgColor <> value Then
                m_NoChgColor = value
                If bLoaded Then SetFontColor()
            End If
        End Set

    End Property

    Public Property DownColor() As Color
        Get
            Return m_DownColor
        End Get
        Set(ByVal value As Color)
            If m_DownColor <> value Then
                m_DownColor = value
                If Me.brDownColor IsNot Nothing Then Me.brDownColor.Dispose()
                Me.brDownColor = New SolidBrush(Me.m_DownColor)
                If bLoaded Then SetFontColor()
            End If
        End Set
    End Property

    Public Property CeilingColor() As Color
        Get
            Return m_CeilingColor
        End Get
        Set(ByVal value As Color)
            If m_CeilingColor <> value Then
                m_CeilingColor = value

                If bLoaded Then SetFontColor()
            End If
        End Set
    End Property

    Public Property FloorColor() As Color
        Get
            Return m_FloorColor
        End Get
        Set(ByVal value As Color)
            If m_FloorColor <> value Then
                m_FloorColor = value
                If bLoaded Then SetFontColor()
            End If
        End Set
    End Property

    ''' <summary>
    ''' After load, calls VisibleComboBox and then SetPoColor.
    ''' </summary>
    Public Property PoColor() As Color
        Get
            Return m_PoColor
        End Get
        Set(ByVal value As Color)
            If m_PoColor <> value Then
                m_PoColor = value
                If bLoaded Then
                    Me.VisibleComboBox()
                    SetPoColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Pushed straight to oGridList without waiting for load. Any exception from that assignment is
    ''' discarded, so the color is still kept in m_FlashColor.
    ''' </summary>
    Public Property FlashColor() As Color
        Get
            Return m_FlashColor
        End Get
        Set(ByVal value As Color)
            If m_FlashColor <> value Then
                m_FlashColor = value
                Try
                    oGridList.FlashColor = m_FlashColor

                Catch ex As Exception

                End Try
            End If
        End Set
    End Property

    Public Property PrevColor() As Color
        Get
            Return m_PrevColor
        End Get
        Set(ByVal value As Color)
            If m_PrevColor <> value Then
                m_PrevColor = value
                If bLoaded Then
                    SetPrevColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored only; no restyling follows a change.
    ''' </summary>
    Public Property BgLinkColor() As Color
        Get
            Return m_BgLinkColor
        End Get
        Set(ByVal value As Color)
            If m_BgLinkColor <> value Then
                m_BgLinkColor = value
            End If
        End Set
    End Property

    Public Property VolumeColor() As Color
        Get
            Return m_VolumeColor
        End Get
        Set(ByVal value As Color)
            If m_VolumeColor <> value Then
                m_VolumeColor = value
                If bLoaded Then SetVolumeColor()
            End If
        End Set
    End Property

    Public Property ValueColor() As Color
        Get
            Return m_ValueColor
        End Get
        Set(ByVal value As Color)
            If m_ValueColor <> value Then
                m_ValueColor = value
                If bLoaded Then SetValueColor()
            End If
        End Set
    End Property

    Public Property DateTimeColor() As Color
        Get
            Return m_DateTimeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_DateTimeColor <> value Then
                m_DateTimeColor = value
                If bLoaded Then SetDateTimeColor()
            End If
        End Set
    End Property

    Public Property BuyColor() As Color
        Get

            Return m_BuyColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_BuyColor <> value Then
                m_BuyColor = value
                If bLoaded Then
                    SetBuyColor()
                End If
            End If

        End Set
    End Property

    Public Property SellColor() As Color
        Get
            Return m_SellColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_SellColor <> value Then
                m_SellColor = value
                If bLoaded Then
                    SetSellColor()
                End If
            End If
        End Set
    End Property


    Public Property PremiumColor() As Color
        Get
            Return m_PremiumColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_PremiumColor <> value Then
                m_PremiumColor = value
                If bLoaded Then
                    SetPremiumColor()
                End If
            End If
        End Set
    End Property

    Public Property NormalColor() As Color
        Get
            Return m_NormalColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_NormalColor <> value Then
                m_NormalColor = value
                If bLoaded Then
                    SetNormalColor()
                End If
            End If
        End Set
    End Property

#End Region

#Region "Initial ComboBox"

    ''' <summary>
    ''' Returns the text to show in place of a price value. Wording is substituted only for a zero
    ''' price with positive volume; in every other case the value passes through unchanged.
    ''' </summary>
    Public Function CompareATOATC(ByVal strValue As String, ByVal dblVol As Long) As String

        Dim strText As String = ""
        Try
            ' For BBOSet, the wording comes from the current order book state or the market
            ' status. Every other bid/offer type uses the instrument class and market mappings.
            If Me.BidOfferType = enumBidOfferType.BBOSet Then
                ' Substitution happens only when ChkVal of the value is 0 and the volume is
                ' positive. Otherwise strText stays empty and the original value is returned.
                If ChkVal(strValue) = 0 AndAlso dblVol > 0 Then
                    ' With order book state support, the key is o3BBO.OrderBookStateCode; without
                    ' it, the key is CurMarketStatus, which is already trimmed and upper-cased. A
                    ' key missing from dictDisplayATOATC leaves strText empty.
                    If bSupportOrderBookState = True Then
                        If Not o3BBO Is Nothing AndAlso Me.o3BBO.OrderBookStateCode <> "" AndAlso dictDisplayATOATC.ContainsKey(Me.o3BBO.OrderBookStateCode) Then
                            strText = dictDisplayATOATC.Item(o3BBO.OrderBookStateCode).Wording
                        End If
                    Else
                        If Me.CurMarketStatus <> "" AndAlso dictDisplayATOATC.ContainsKey(Me.CurMarketStatus) Then
                            strText = dictDisplayATOATC.Item(CurMarketStatus).Wording
                        End If
                    End If
                End If
            Else
                If ChkVal(strValue) = 0 AndAlso dblVol > 0 AndAlso Not o3BBO Is Nothing Then
                    Dim strMPClass As String = ""
                    ' The class id is looked up first and the market code second. When both match,
                    ' the market entry overwrites the class entry.
                    If Me.o3BBO.InstrumentClassId <> "" AndAlso dictClassId.ContainsKey(Me.o3BBO.InstrumentClassId) Then
                        strMPClass = dictClassId.Item(Me.o3BBO.InstrumentClassId)
                    End If
                    If Me.o3BBO.MarketCodeId <> "" AndAlso dictMarketId.ContainsKey(Me.o3BBO.MarketCodeId) Then
                        strMPClass = dictMarketId.Item(Me.o3BBO.MarketCodeId)
                    End If
                    ' The resolved key selects NameTime from dictDisplayMP. An unmatched or empty
                    ' key leaves strText empty.
                    If strMPClass <> "" AndAlso dictDisplayMP.ContainsKey(strMPClass) Then
                        strText = dictDisplayMP.Item(strMPClass).NameTime
                    End If
                End If
            End If

            ' Fallback step, so the caller always receives either the substituted wording or the
            ' original value string.
            If strText = "" Then
                strText = strValue
            End If

        Catch ex As Exception
            ' Errors propagate to the caller as a new Exception whose message is prefixed with the
            ' routine name.
            Throw New Exception("Sub Compare_ATOATC " & ex.Message)
        End Try

        Return strText
    End Function
    ''' <summary>
    ''' Exposes the autocomplete combo box. Assigning it replaces the reference that
    ''' CheckInAutoComplete, SetFont and initialAutoComplete all work on.
    ''' </summary>
    Public Overloads Property ComboBox() As ComboBox
        Get
            Return Me.ComboBox_AutoComplete
        End Get
        Set(ByVal value As ComboBox)
            Me.ComboBox_AutoComplete = value
        End Set
    End Property

    ''' <summary>
    ''' Builds dictDisplayPOPCTfex, a map from upper-cased flag to upper-cased wording, from a
    ''' string shaped like "a:b:X,y;Pre Open|Z;Close". For that example the result is X and Y mapped
    ''' to "PRE OPEN", and Z mapped to "CLOSE".
    ''' </summary>
    Public Sub InitialWordingPOPCTfex(ByVal strRet As String)

        Try
            Dim strTmp() As String
            ' Cleared first, so an empty string leaves the dictionary empty. A parse that fails
            ' midway keeps only the entries added before the failure.
            dictDisplayPOPCTfex.Clear()

            If strRet <> "" Then
                ' Only the third colon-separated field is used. Input with fewer than three fields
                ' throws on strTmp(2), and the Catch reports it through SendErrorMsg.
                strTmp = Split(strRet, ":")
                strRet = strTmp(2)
                strTmp = Split(strRet, "|")

                Dim strFlagTmp() As String
                Dim strFlag As String

                For row As Integer = 0 To UBound(strTmp, 1)

                    ' Blank groups, such as the one left by a trailing "|", are skipped.
                    If strTmp(row).Trim() <> "" Then

                        ' Each group has the form "flags;text". The part after the first semicolon
                        ' becomes the shared wording for every comma-separated flag before it. A
                        ' group without a semicolon throws on strFlagTmp(1).
                        strFlagTmp = Split(strTmp(row), ";")
                        Dim strText As String = strFlagTmp(1).Trim.ToUpper()
                        strFlagTmp = Split(strFlagTmp(0), ",")

                        For col As Integer = 0 To UBound(strFlagTmp, 1)
                            If strFlagTmp(col).Trim() <> "" Then
                                strFlag = strFlagTmp(col).Trim.ToUpper
                                ' The first occurrence of a flag wins. Later duplicates are
                                ' skipped, which avoids the exception that Dictionary.Add raises
                                ' on an existing key.
                                If Not Me.dictDisplayPOPCTfex.ContainsKey(strFlag) Then
                                    Me.dictDisplayPOPCTfex.Add(strFlag, strText)
                                End If
                            End If
                        Next

                    End If

                Next
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialWordingPOPCTfex ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' AutoComplete on gives an editable drop-down with suggestion lists. Off gives the Simple
    ''' style with autocomplete disabled.
    ''' </summary>
    Private Sub initialAutoComplete()
        Try
            If Me.m_AutoComplete Then
                ComboBox_AutoComplete.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
                ComboBox_AutoComplete.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
            Else
                ComboBox_AutoComplete.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
                ComboBox_AutoComplete.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.None
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub initialAutoComplete ", ex.Message)
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' Paints the stored background onto both grids, the picture box and the control. The PO styles
    ''' are then reapplied on top.
    ''' </summary>
    Private Sub SetBgColor()
        Me.VisibleComboBox()
        ' These index pairs in BackColorMatrix, together with indices 5 and 8 for 2 through 6 in
        ' the loop below, are the individual cells that receive the plain background.
        oGridList.BackColorMatrix(2, 2) = m_BgColor
        oGridList.BackColorMatrix(4, 3) = m_BgColor
        oGridList.BackColorMatrix(6, 1) = m_BgColor
        oGridList.BackColorMatrix(10, 8) = m_BgColor
        oGridList.BackColor = m_BgColor
        Me.PictureBox1.BackColor = m_BgColor
        Me.BackColor = m_BgColor

        ' The open-price dialog and its grid always get this fixed color, so BgColor never changes
        ' them.
        Dim bgColor As Color = System.Drawing.ColorTranslator.FromHtml("#2f2f2f")

        pbOpenPriceDialog.BackColor = bgColor
        oGridListOpenPrice.BackColor = bgColor

        For i As Integer = 2 To 6
            oGridList.BackColorMatrix(i, 5) = m_BgColor
            oGridList.BackColorMatrix(i, 8) = m_BgColor
        Next
        ' Runs after the plain fills so that cells styled by the PO background routines keep their
        ' PO colors instead of ending up with m_BgColor.
        Me.SetPoBgStyle()
        Me.SetPOVolAccVolBgStyle()
    End Sub

    ''' <summary>
    ''' Turns borders on for both the main grid and the open-price grid and gives both the same grid
    ''' color.
    ''' </summary>
    Private Sub SetGridColor()
        Me.VisibleComboBox()
        With oGridList
            .Border = True
            .ColumnBorderColor = m_GridColor
            .BorderColor = m_GridColor
        End With
        With oGridListOpenPrice
            .Border = True
            .ColumnBorderColor = m_GridColor
            .BorderColor = m_GridColor
        End With
    End Sub
    ''' <summary>
    ''' Applies one font name and size to the main grid, the open-price grid, the combo box and the
    ''' graph list. Failures are reported through SendErrorMsg instead of being thrown.
    ''' </summary>
    Private Sub SetFont()

        Try
            Me.VisibleComboBox()
            With oGridList
                .FontName = m_FontName
                .FontSize = m_FontSize
            End With
            With oGridListOpenPrice
                .FontName = m_FontName
                .FontSize = m_FontSize
            End With
            ' Creates a new Font from the stored name and size, with m_FontSize converted to
            ' Single for the constructor.
            Me.ComboBox_AutoComplete.Font = New Drawing.Font(m_FontName, CSng(m_FontSize))
            Me.SetFontPBidOffVol()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFont ", ex.Message)
        End Try
    End Sub

    Private Sub SetFontPBidOffVol()
        Try
            With Me.oGraphList
                .FontName = m_FontName
                .FontSize = m_FontSize
            End With

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontPBidOffVol ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sizes the graph list from the main grid's row height and pins it to the top-left corner.
    ''' </summary>
    Private Sub SetGraphPosition()
        Try
            Dim maxHei As Double
            Me.GetDC()
            maxHei = Me.oGridList.RowHeight * 2
            Me.GetDC()
            ' The height is maxHei minus maxHei/2.5, which equals 1.2 row heights. With RowHeight
            ' 20, maxHei is 40 and the height is 40 - 16 = 24; CInt rounds any fraction to the
            ' nearest integer.
            Me.oGraphList.Height = CInt(maxHei - (maxHei / 2.5))
            Me.oGraphList.TopPos = 0
            Me.oGraphList.LeftPos = 0
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetGraphPosition ", ex.Message)
        End Try
    End Sub

End Class
