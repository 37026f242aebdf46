' Backs a user control that shows a bid/offer panel for one selected symbol. It draws through the
' grid helpers oGridList and oGridListOpenPrice, the volume graph oGraphList and PictureBox1, and
' it reads data through two web-service clients, ws and wsDesc. Many properties follow one
' pattern: the setter skips an unchanged value, stores the backing field, and only once bLoaded is
' true pushes the value into the drawing helpers and repaints, so values set before loading are
' only held. Changing SymbolList drives the main flow: validate the symbol against the combo box's
' autocomplete list, pick the bid/offer type, then clear, reformat, fetch and raise ItemChange.
' Wording tables parsed from delimited strings feed CompareATOATC, which replaces zero-valued
' cells with status text, and most failures are caught and logged rather than rethrown.
Imports System.Reflection
Imports System.Threading
Imports Newtonsoft.Json.Linq
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.EncryptCharacter
Imports TorneRel.Libraries.StockGridView
Imports System.Drawing.Drawing2D
Imports System.Web.Services
Imports System.Web.Services.Protocols

Partial Public Class wcThreeBBO
    Inherits UserControl

#Region "Variables"

    ''' <summary>
    ''' Lets other code report an error to the host through the SendErrorMsg event; in VB,
    ''' RaiseEvent does nothing when no handler is attached, so calling this before the host
    ''' subscribes is harmless.
    ''' </summary>
    Public Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal strErrorMsg As String)
        RaiseEvent SendErrorMsg(strMethodName, strErrorMsg)
    End Sub


#Region "Declare WithEvents"

    Public Event ClickOpenLinkUrl As ClickOpenLinkUrlEventHandler

#End Region


#End Region
#Region "Propertie"


























#End Region
#Region " Constants & declarations "






#End Region

    ''' <summary>
    ''' Chooses the label shown for the underlying and assigns it through the DisplayUnderLyingID
    ''' property, so o3BBO receives the same text. For example, "GOLD10" with instrument type "MF"
    ''' becomes "GOLDPRICE", "GOLD10" with any other type stays "GOLD10", and "" or "S50" become
    ''' "SET50".
    ''' </summary>
    Private Sub SetDisplayUnderlyingId()

        Try

            ' VB string "=" treats Nothing as equal to "", so an unset underlying also falls into
            ' the "SET50" branch.
            If strUnderlyingId = "" OrElse strUnderlyingId = "S50" Then
                DisplayUnderLyingID = "SET50"
            ElseIf InStr(strUnderlyingId, "GOLD", CompareMethod.Text) > 0 AndAlso strInstrumentTypeId = "MF" Then
                DisplayUnderLyingID = "GOLDPRICE"
            Else
                DisplayUnderLyingID = UnderlyingId
            End If
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try

    End Sub


    Public Property DisplayOrderBookState() As Boolean
        Set(ByVal value As Boolean)
            bDisplayOrderBookState = value
        End Set
        Get
            Return bDisplayOrderBookState
        End Get
    End Property

#Region " Properties for BidOff Vol Graph "
    ''' <summary>
    ''' Unlike the properties that call a Set... routine when bLoaded is true, this setter and
    ''' BidOffVolUpColor only store the color and trigger no repaint themselves.
    ''' </summary>
    Public Property BidOffVolDownColor() As Color
        Set(ByVal value As Color)
            If m_BidOffVolDownColor <> value Then
                m_BidOffVolDownColor = value
            End If
        End Set
        Get
            Return m_BidOffVolDownColor
        End Get
    End Property
    Public Property BidOffVolUpColor() As Color
        Set(ByVal value As Color)
            If m_BidOffVolUpColor <> value Then
                m_BidOffVolUpColor = value
            End If
        End Set
        Get
            Return m_BidOffVolUpColor
        End Get
    End Property
    Public Property FlashBidOffVol() As Boolean
        Set(ByVal value As Boolean)
            m_FlashBidOffVol = value
        End Set
        Get
            Return m_FlashBidOffVol
        End Get
    End Property
#End Region

    ''' <summary>
    ''' The value is stored trimmed and upper-cased, so CompareATOATC looks up dictDisplayATOATC
    ''' with the normalised form. The setter calls Trim on the incoming value, so it must not be
    ''' Nothing.
    ''' </summary>
    Public Property CurMarketStatus() As String
        Set(ByVal value As String)
            If strCurMarketStatus <> value.Trim.ToUpper Then
                strCurMarketStatus = value.Trim.ToUpper
            End If
        End Set
        Get
            ' In VB, comparing a string "= Nothing" is also true for "", so a missing value is
            ' replaced by "" here before Trim is called.
            If strCurMarketStatus = Nothing Then strCurMarketStatus = ""
            Return strCurMarketStatus.Trim.ToUpper
        End Get
    End Property

    ''' <summary>
    ''' Only a real change is stored; the style routine runs only after load, so before that the
    ''' enum value is just kept in the field.
    ''' </summary>
    Public Property PremiumOrderBookState() As enumPremiumOrderBookState
        Set(ByVal value As enumPremiumOrderBookState)
            If oPremiumOrderBookState <> value Then
                oPremiumOrderBookState = value
                If bLoaded Then
                    SetPremiumOrderBookStateStyle()
                End If
            End If
        End Set
        Get
            Return oPremiumOrderBookState
        End Get
    End Property

    ''' <summary>
    ''' After a change on a loaded control, three routines run in order: the
    ''' volume/accumulated-volume style, its background, then the POPC display.
    ''' </summary>
    Public Property POVolAccVolStyle() As enumPOVolAccVol
        Set(ByVal value As enumPOVolAccVol)
            If ePOVolAccVolStyle <> value Then
                ePOVolAccVolStyle = value
                If bLoaded Then
                    SetPOVolAccVolStyle()
                    SetPOVolAccVolBgStyle()
                    SetDisplayPOPC()
                End If
            End If
        End Set
        Get
            Return ePOVolAccVolStyle
        End Get
    End Property

    ''' <summary>
    ''' The PO background colour feeds both the PO background style and the
    ''' volume/accumulated-volume background, so both are re-applied on a change.
    ''' </summary>
    Public Property POBgColor() As Color
        Set(ByVal value As Color)
            If oPOBgColor <> value Then
                oPOBgColor = value
                If bLoaded Then
                    SetPoBgStyle()
                    SetPOVolAccVolBgStyle()
                End If
            End If
        End Set
        Get
            Return oPOBgColor
        End Get
    End Property

    Property DisplayPoTime() As Boolean
        Set(ByVal Value As Boolean)
            bDisplayPoTime = Value
        End Set
        Get
            Return bDisplayPoTime
        End Get
    End Property

    Property DisplayPOVol() As Boolean
        Set(ByVal Value As Boolean)
            bDisplayPOVol = Value
        End Set
        Get
            Return bDisplayPOVol
        End Get
    End Property

    Public Property MaxPoTimeStamp() As String
        Set(ByVal value As String)
            strMaxPoTimeStamp = value
        End Set
        Get
            Return strMaxPoTimeStamp
        End Get
    End Property

    Public Property TimeServer() As String
        Set(ByVal value As String)
            If strTimeOfServer <> value Then
                strTimeOfServer = value
            End If
        End Set
        Get
            Return strTimeOfServer
        End Get
    End Property

    ''' <summary>
    ''' Exposes the inner PictureBox1 so the host can reach the drawing surface directly.
    ''' </summary>
    Public ReadOnly Property PictureBox() As PictureBox
        Get
            Return PictureBox1
        End Get
    End Property

    Public Property Parameter() As Integer
        Set(ByVal Value As Integer)
            m_Parameter = Value
        End Set
        Get
            Return m_Parameter
        End Get
    End Property
#Region "Properties for SET50/SE30"
    Public Property InstrumentTypeId() As String
        Get
            Return strInstrumentTypeId
        End Get
        Set(ByVal value As String)
            strInstrumentTypeId = value
        End Set
    End Property
    Public Property UnderlyingId() As String
        Get
            Return strUnderlyingId
        End Get
        Set(ByVal value As String)
            strUnderlyingId = value
        End Set
    End Property
    ''' <summary>
    ''' The setter forwards the label to o3BBO only when that object exists; an o3BBO created later
    ''' does not get the value through this path.
    ''' </summary>
    Public Property DisplayUnderLyingID() As String
        Get
            Return strDisplayUnderlyingId
        End Get
        Set(ByVal value As String)
            strDisplayUnderlyingId = value
            If o3BBO IsNot Nothing Then
                o3BBO.DisplayUnderLyingID = value
            End If
        End Set
    End Property
#End Region
#Region "Properties for Buy and Sell OrderBook"
    Public Property DisplayBuySell() As Boolean
        Set(ByVal value As Boolean)
            If bDisplayBuySell <> value Then
                bDisplayBuySell = value
            End If
        End Set
        Get
            Return bDisplayBuySell
        End Get
    End Property
#End Region
    ''' <summary>
    ''' Applies one proxy to both service clients, so ws and wsDesc always share it. The property is
    ''' write-only.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As Net.WebProxy
        Set(ByVal value As Net.WebProxy)
            ws.Proxy = value
            wsDesc.Proxy = value
        End Set
    End Property

    ''' <summary>
    ''' This setter and the three below touch ws only when it exists but always touch wsDesc, so
    ''' wsDesc must be created before any of them is set.
    ''' </summary>
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            If ws IsNot Nothing Then ws.Timeout = value
            wsDesc.Timeout = value
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            If ws IsNot Nothing Then ws.MyKeepAlive = value
            wsDesc.MyKeepAlive = value
        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion() As SoapProtocolVersion
        Set(ByVal value As SoapProtocolVersion)
            If ws IsNot Nothing Then ws.SoapVersion = value
            wsDesc.SoapVersion = value
        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion() As Version
        Set(ByVal value As Version)
            If ws IsNot Nothing Then ws.MyHttpVersion = value
            wsDesc.MyHttpVersion = value
        End Set
    End Property

    ''' <summary>
    ''' On a loaded control, PictureBox1.Refresh forces an immediate repaint so the new header
    ''' colour shows without waiting for the next data update.
    ''' </summary>
    Public Property HeaderBgColor() As Color
        Set(ByVal value As Color)
            If m_HeaderBgColor <> value Then
                m_HeaderBgColor = value
                If bLoaded Then
                    SetHeaderBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
        Get
            Return m_HeaderBgColor
        End Get
    End Property

    Public Property SubHeaderColor() As Color
        Set(ByVal value As Color)
            If m_SubHeaderBgColor <> value Then
                m_SubHeaderBgColor = value
                If bLoaded Then
                    SetSubHeaderBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
        Get
            Return m_SubHeaderBgColor
        End Get
    End Property

    ''' <summary>
    ''' The header brush is rebuilt on every change, even before load, and the old brush is disposed
    ''' first so its GDI handle is released. UpColor and DownColor keep their brushes the same way.
    ''' </summary>
    Public Property FontHeaderColor() As Color
        Set(ByVal value As Color)
            If m_FontHeaderColor <> value Then
                m_FontHeaderColor = value
                If brFontHeadColor IsNot Nothing Then brFontHeadColor.Dispose()
                brFontHeadColor = New SolidBrush(m_FontHeaderColor)
                If bLoaded Then
                    SetFontHeaderColor()
                End If
            End If
        End Set
        Get
            Return m_FontHeaderColor
        End Get
    End Property

    Public Property BidOfferType() As enumBidOfferType
        Set(ByVal value As enumBidOfferType)
            If m_BidOfferType <> value Then
                m_BidOfferType = value
            End If
        End Set
        Get
            Return m_BidOfferType
        End Get
    End Property

    Public Property Flash() As Boolean
        Set(ByVal value As Boolean)
            m_Flash = value
        End Set
        Get
            Return m_Flash
        End Get
    End Property

    ''' <summary>
    ''' A new symbol is accepted only if it is non-empty and an exact entry of the combo box's
    ''' autocomplete list. Once the control is loaded, a rejected value is rolled back to the
    ''' previous one. Before load, the rejected value stays in m_SymbolList, because the revert
    ''' branch requires bLoaded. Example: loaded with "ABC", setting "XYZ" that is not in the list
    ''' leaves "ABC" and raises no event.
    ''' </summary>
    Public Property SymbolList() As String
        Set(ByVal value As String)
            If m_SymbolList <> value Then
                ' Holds the previous symbol so a rejected value can be undone.
                Dim strTmp As String = m_SymbolList
                m_SymbolList = value
                If m_SymbolList <> "" AndAlso CheckInAutoComplete(m_SymbolList) Then
                    ' Call SetBidOfferType when symbol is changed to BBOSet or BBO
                    SetBidOfferType()
                    ' On a loaded control, old data is cleared, the layout reformatted, the
                    ' service called for the new symbol and the box repainted. ItemChange is
                    ' raised last, carrying the bid/offer type that SetBidOfferType has just set.
                    If bLoaded Then
                        ClearData()
                        Set3BBOFormat()
                        GetWebService()
                        PictureBox1.Refresh()
                        RaiseEvent ItemChange(m_SymbolList, m_BidOfferType)

                    End If
                ElseIf bLoaded Then
                    m_SymbolList = strTmp
                End If
            End If
        End Set
        Get
            Return m_SymbolList
        End Get
    End Property

    Public Property DisplayVolume() As Boolean
        Set(ByVal value As Boolean)
            If m_DisplayVolume <> value Then
                m_DisplayVolume = value

                If bLoaded Then
                    SetDisplayVolume()
                End If
            End If
        End Set
        Get
            Return m_DisplayVolume
        End Get
    End Property

    ''' <summary>
    ''' Switching the flag changes the combo box between a suggesting drop-down and a plain simple
    ''' box, but only after load.
    ''' </summary>
    Public Property AutoComplete() As Boolean
        Set(ByVal value As Boolean)
            If m_AutoComplete <> value Then
                m_AutoComplete = value
                If bLoaded Then
                    initialAutoComplete()
                End If
            End If
        End Set
        Get
            Return m_AutoComplete
        End Get
    End Property

    Public Property ToolTip() As Boolean
        Set(ByVal value As Boolean)
            m_ToolTip = value
        End Set
        Get
            Return m_ToolTip
        End Get
    End Property

    Public Property KeyAuth() As String
        Set(ByVal value As String)
            m_KeyAuth = value
        End Set
        Get
            Return m_KeyAuth
        End Get
    End Property
    ''' <summary>
    ''' Both service clients get the same address, so ws and wsDesc must both exist before URL is
    ''' set.
    ''' </summary>
    Public Property URL() As String
        Set(ByVal value As String)
            m_URL = value
            ws.Url = m_URL
            wsDesc.Url = value
        End Set
        Get
            Return m_URL
        End Get
    End Property

    ''' <summary>
    ''' On a loaded control, both picture boxes repaint so the open-price dialog and the main grid
    ''' show the new background together.
    ''' </summary>
    Public Property BgColor() As Color
        Set(ByVal value As Color)
            If m_BgColor <> value Then
                m_BgColor = value
                If bLoaded Then
                    SetBgColor()
                    pbOpenPriceDialog.Refresh()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
        Get
            Return m_BgColor
        End Get
    End Property

    Public Property GridColor() As Color
        Set(ByVal value As Color)
            If m_GridColor <> value Then
                m_GridColor = value
                If bLoaded Then
                    SetGridColor()
                    pbOpenPriceDialog.Refresh()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
        Get
            Return m_GridColor
        End Get
    End Property

    ''' <summary>
    ''' A font change on a loaded control reruns font, minimum column width, picture-box size and
    ''' open-price dialog setup in that order, then repaints both surfaces. FontSize does the same.
    ''' </summary>
    Public Property FontName() As String
        Set(ByVal value As String)
            If m_FontName <> value Then
                m_FontName = value
                If bLoaded Then
                    SetFont()
                    SetMinColumnWidth()
                    ResizePictureBox()
                    InitialOpenPriceDialog()
                    pbOpenPriceDialog.Refresh()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
        Get
            Return m_FontName
        End Get
    End Property

    Public Property FontSize() As Integer
        Set(ByVal value As Integer)
            If m_FontSize <> value Then
                m_FontSize = value
                If bLoaded Then
                    SetFont()
                    SetMinColumnWidth()
                    ResizePictureBox()
                    InitialOpenPriceDialog()
                    pbOpenPriceDialog.Refresh()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
        Get
            Return m_FontSize
        End Get
    End Property

    Public Property UpColor() As Color
        Set(ByVal value As Color)
            If m_UpColor <> value Then
                m_UpColor = value
                If brUpColor IsNot Nothing Then brUpColor.Dispose()
                brUpColor = New SolidBrush(m_UpColor)
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
        Get
            Return m_UpColor
        End Get
    End Property

    Public Property NoChgColor() As Color
        Set(ByVal value As Color)
            If m_NoChgColor <> value Then
                m_NoChgColor = value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
        Get
            Return m_NoChgColor
        End Get
    End Property

    Public Property DownColor() As Color
        Set(ByVal value As Color)
            If m_DownColor <> value Then
                m_DownColor = value
                If brDownColor IsNot Nothing Then brDownColor.Dispose()
                brDownColor = New SolidBrush(m_DownColor)
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
        Get
            Return m_DownColor
        End Get
    End Property

    Public Property CeilingColor() As Color
        Set(ByVal value As Color)
            If m_CeilingColor <> value Then
                m_CeilingColor = value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
        Get
            Return m_CeilingColor
        End Get
    End Property

    Public Property FloorColor() As Color
        Set(ByVal value As Color)
            If m_FloorColor <> value Then
                m_FloorColor = value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
        Get
            Return m_FloorColor
        End Get
    End Property

    ''' <summary>
    ''' VisibleComboBox runs before the PO colour is applied, matching the other Set... routines
    ''' that call it first.
    ''' </summary>
    Public Property PoColor() As Color
        Set(ByVal value As Color)
            If m_PoColor <> value Then
                m_PoColor = value
                If bLoaded Then
                    VisibleComboBox()
                    SetPoColor()
                End If
            End If
        End Set
        Get
            Return m_PoColor
        End Get
    End Property

    ''' <summary>
    ''' The colour goes to oGridList at once, whether or not the control is loaded. Any exception
    ''' from that assignment is logged instead of escaping the setter.
    ''' </summary>
    Public Property FlashColor() As Color
        Set(ByVal value As Color)
            If m_FlashColor <> value Then
                m_FlashColor = value
                Try
                    oGridList.FlashColor = m_FlashColor
                Catch ex As Exception
                    AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
                End Try

            End If
        End Set
        Get
            Return m_FlashColor
        End Get
    End Property

    Public Property PrevColor() As Color
        Set(ByVal value As Color)
            If m_PrevColor <> value Then
                m_PrevColor = value
                If bLoaded Then
                    SetPrevColor()
                End If
            End If
        End Set
        Get
            Return m_PrevColor
        End Get
    End Property

    ''' <summary>
    ''' Stored only; no drawing routine is called from this setter.
    ''' </summary>
    Public Property BgLinkColor() As Color
        Set(ByVal value As Color)
            If m_BgLinkColor <> value Then
                m_BgLinkColor = value
            End If
        End Set
        Get
            Return m_BgLinkColor
        End Get
    End Property

    Public Property VolumeColor() As Color
        Set(ByVal value As Color)
            If m_VolumeColor <> value Then
                m_VolumeColor = value
                If bLoaded Then
                    SetVolumeColor()
                End If
            End If
        End Set
        Get
            Return m_VolumeColor
        End Get
    End Property

    Public Property ValueColor() As Color
        Set(ByVal value As Color)
            If m_ValueColor <> value Then
                m_ValueColor = value
                If bLoaded Then
                    SetValueColor()
                End If
            End If
        End Set
        Get
            Return m_ValueColor
        End Get
    End Property

    Public Property DateTimeColor() As Color
        Set(ByVal value As Color)
            If m_DateTimeColor <> value Then
                m_DateTimeColor = value
                If bLoaded Then
                    SetDateTimeColor()
                End If
            End If
        End Set
        Get
            Return m_DateTimeColor
        End Get
    End Property

    Public Property BuyColor() As Color
        Set(ByVal value As Color)
            If m_BuyColor <> value Then
                m_BuyColor = value
                If bLoaded Then
                    SetBuyColor()
                End If
            End If
        End Set
        Get
            Return m_BuyColor
        End Get
    End Property

    Public Property SellColor() As Color
        Set(ByVal value As Color)
            If m_SellColor <> value Then
                m_SellColor = value
                If bLoaded Then
                    SetSellColor()
                End If
            End If
        End Set
        Get
            Return m_SellColor
        End Get
    End Property

    Public Property PremiumColor() As Color
        Set(ByVal value As Color)
            If m_PremiumColor <> value Then
                m_PremiumColor = value
                If bLoaded Then
                    SetPremiumColor()
                End If
            End If
        End Set
        Get
            Return m_PremiumColor
        End Get
    End Property

    Public Property NormalColor() As Color
        Set(ByVal value As Color)
            If m_NormalColor <> value Then
                m_NormalColor = value
                If bLoaded Then
                    SetNormalColor()
                End If

            End If
        End Set
        Get
            Return m_NormalColor
        End Get
    End Property

    ''' <summary>
    ''' Returns False for "" without touching the list; otherwise the text must be an exact entry of
    ''' AutoCompleteCustomSource.
    ''' </summary>
    Private Function CheckInAutoComplete(ByVal text As String) As Boolean
        Return (text <> "" AndAlso ComboBox_AutoComplete.AutoCompleteCustomSource.Contains(text))
    End Function

#Region "Public Features"

    ''' <summary>
    ''' Resets session statistics for the current symbol. It acts only in BBOSet mode, only when the
    ''' symbol is in oListOfSymbolDRx, and only when o3BBO exists. Example: Last=105, Prev=100,
    ''' Chg=5 becomes Prev=105 with Chg, PChg, volumes, value, high, low, open and average all set
    ''' to 0.
    ''' </summary>
    Private Sub ClearDRxSessionStat()

        Try

            ' When called from a non-UI thread, Invoke re-enters this method on the control's
            ' thread and blocks the caller until it finishes, so o3BBO is changed only on the UI
            ' thread.
            If Me.InvokeRequired Then
                Me.Invoke(New ClearDRxSessionStatHandler(AddressOf ClearDRxSessionStat))
            Else

                If BidOfferType = enumBidOfferType.BBOSet Then
                    If SymbolList <> "" Then
                        If oListOfSymbolDRx.Contains(SymbolList) Then
                            If o3BBO IsNot Nothing Then
                                With o3BBO
                                    ' Prev is taken from Last before the other fields are zeroed,
                                    ' so the latest price becomes the new reference for change.
                                    .Prev = .Last
                                    .Chg = 0
                                    .PChg = 0
                                    .AccVal = 0
                                    .AccVol = 0
                                    .High = 0
                                    .Low = 0
                                    .Open = 0
                                    .BuyVol = 0
                                    .PBuyVol = 0
                                    .SellVol = 0
                                    .PSellVol = 0
                                    .AtoCVol = 0
                                    .PAtoCVol = 0
                                    .Avg = 0
                                End With
                                ' The bid/offer volume graph is recalculated after the buy and
                                ' sell volumes are zeroed, so it reflects the reset values.
                                CalculatePBidOffVolGraph()
                            End If

                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns strValue unchanged unless ChkVal reads it as 0 while dblVol is positive; in that
    ''' case it returns status wording instead. Example: "0.00" with volume 500 in BBOSet mode
    ''' yields the wording for the current state, while "0.00" with volume 0 stays "0.00". If an
    ''' exception is raised before the fallback step, strOutput is still "" when it is returned.
    ''' </summary>
    Public Function CompareATOATC(ByVal strValue As String, ByVal dblVol As Long) As String
        Dim strOutput As String = ""
        Try
            If BidOfferType = enumBidOfferType.BBOSet Then
                If ChkVal(strValue) = 0 Then
                    If dblVol > 0 Then
                        ' The lookup key comes from o3BBO's own order-book state code when that
                        ' state is supported, otherwise from the normalised market status string.
                        If bSupportOrderBookState Then
                            If o3BBO.OrderBookStateCode <> "" AndAlso dictDisplayATOATC.ContainsKey(o3BBO.OrderBookStateCode) Then
                                strOutput = dictDisplayATOATC(o3BBO.OrderBookStateCode).Wording
                            End If
                        Else
                            If Not strCurMarketStatus = "" AndAlso dictDisplayATOATC.ContainsKey(strCurMarketStatus) Then
                                strOutput = dictDisplayATOATC(strCurMarketStatus).Wording
                            End If
                        End If
                    End If
                End If
            Else
                If ChkVal(strValue) = 0 Then
                    If dblVol > 0 Then
                        Dim sClass As String = ""
                        ' For other bid/offer types, a class key is looked up first from the
                        ' instrument class id and then from the market code id.
                        If o3BBO.InstrumentClassId <> "" AndAlso dictClassId.ContainsKey(o3BBO.InstrumentClassId) Then
                            sClass = dictClassId(o3BBO.InstrumentClassId)
                        End If
                        ' When both ids map, the market-id result overwrites the class-id result,
                        ' so the market takes precedence.
                        If o3BBO.MarketCodeId <> "" AndAlso dictMarketId.ContainsKey(o3BBO.MarketCodeId) Then
                            sClass = dictMarketId(o3BBO.MarketCodeId)
                        End If

                        If Not sClass = "" AndAlso dictDisplayMP.ContainsKey(sClass) Then
                            strOutput = dictDisplayMP(sClass).NameTime
                        End If
                    End If
                End If
            End If
            ' When no wording was found, the caller gets the original text back.
            If strOutput = "" Then strOutput = strValue
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
        Return strOutput
    End Function

    Public Property ComboBox() As ComboBox
        Get
            Return ComboBox_AutoComplete
        End Get
        Set(ByVal value As ComboBox)
            ComboBox_AutoComplete = value
        End Set
    End Property



    ''' <summary>
    ''' Rebuilds dictDisplayPOPCTfex from a string shaped "x:y:keys;wording|keys;wording". Only the
    ''' third ':' field is used. Each '|' entry has comma-separated keys before ';' and wording
    ''' after it. Keys and wording are trimmed and upper-cased. Example: "a:b:X,Y;open|Z;close" maps
    ''' X and Y to "OPEN" and Z to "CLOSE".
    ''' </summary>
    Public Sub InitialWordingPOPCTfex(ByVal strRet As String)

        Dim arShortMsgItem() As String, arShortMsg() As String
        Dim strKey, strValue, strType As String
        Dim nIndex1, nIndex2 As Integer

        Try

            ' The table is cleared first, so an empty input leaves it empty.
            dictDisplayPOPCTfex.Clear()
            If strRet <> "" Then
                ' With fewer than three ':' fields, or an entry without ';', the index access
                ' throws; the error is logged, and entries already added stay in the table.
                arShortMsgItem = Split(strRet, ":")
                strType = arShortMsgItem(2) 'for display type
                strRet = strType
                arShortMsg = Split(strRet, "|")
                For nIndex1 = 0 To UBound(arShortMsg)
                    If arShortMsg(nIndex1).Trim <> "" Then
                        arShortMsgItem = Split(arShortMsg(nIndex1), ";")
                        strValue = arShortMsgItem(1).Trim.ToUpper ' wording
                        arShortMsgItem = Split(arShortMsgItem(0), ",")
                        For nIndex2 = 0 To UBound(arShortMsgItem)
                            If arShortMsgItem(nIndex2).Trim <> "" Then
                                strKey = arShortMsgItem(nIndex2).Trim.ToUpper ' code of key
                                ' When a key repeats, the first wording seen is kept and later
                                ' ones are ignored.
                                If Not dictDisplayPOPCTfex.ContainsKey(strKey) Then dictDisplayPOPCTfex.Add(strKey, strValue)
                            End If
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try

    End Sub

#End Region

    Private Sub initialAutoComplete()
        Try

            If m_AutoComplete Then
                ComboBox_AutoComplete.DropDownStyle = ComboBoxStyle.DropDown
                ComboBox_AutoComplete.AutoCompleteMode = AutoCompleteMode.Suggest
            Else
                ComboBox_AutoComplete.DropDownStyle = ComboBoxStyle.Simple
                ComboBox_AutoComplete.AutoCompleteMode = AutoCompleteMode.[None]

            End If
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

#Region "Private Features"


    ''' <summary>
    ''' Applies the background colour to specific cells of oGridList's BackColorMatrix, to the grid,
    ''' to PictureBox1 and to the control itself. The open-price dialog and its grid instead get a
    ''' fixed colour parsed from an HTML hex string, whatever m_BgColor is.
    ''' </summary>
    Private Sub SetBgColor()

        VisibleComboBox()
        oGridList.BackColorMatrix(2, 2) = m_BgColor

        oGridList.BackColorMatrix(4, 3) = m_BgColor

        oGridList.BackColorMatrix(6, 1) = m_BgColor
        oGridList.BackColorMatrix(14, 4) = m_BgColor
        oGridList.BackColor = m_BgColor
        PictureBox1.BackColor = m_BgColor
        MyBase.BackColor = m_BgColor
        Dim clrTmp As Color = ColorTranslator.FromHtml("#2f2f2f")
        pbOpenPriceDialog.BackColor = clrTmp
        oGridListOpenPrice.BackColor = clrTmp

        Dim nCnt As Integer
        ' Rows 18 through 27 get the background colour in columns 1 and 4.
        For nCnt = 18 To 27
            oGridList.BackColorMatrix(nCnt, 1) = m_BgColor
            oGridList.BackColorMatrix(nCnt, 4) = m_BgColor
        Next

        ' The PO background routines run last, so their styles are set after the general
        ' background written above.
        SetPoBgStyle()
        SetPOVolAccVolBgStyle()
    End Sub

    ''' <summary>
    ''' Turns borders on for both grids and uses one colour for both column and outer borders.
    ''' </summary>
    Private Sub SetGridColor()

        VisibleComboBox()
        oGridList.Border = True
        oGridList.ColumnBorderColor = m_GridColor
        oGridList.BorderColor = m_GridColor
        oGridListOpenPrice.Border = True
        oGridListOpenPrice.ColumnBorderColor = m_GridColor
        oGridListOpenPrice.BorderColor = m_GridColor
    End Sub

    Private Sub SetFont()
        Try

            VisibleComboBox()
            oGridList.FontName = m_FontName
            oGridList.FontSize = m_FontSize

            oGridListOpenPrice.FontName = m_FontName
            oGridListOpenPrice.FontSize = m_FontSize


            ' The Font constructor takes the size in points, and the Integer field is widened to
            ' Single here.
            ComboBox_AutoComplete.Font = New Font(m_FontName, m_FontSize)
            SetFontPBidOffVol()
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the bid/offer volume graph on the same font as the grids.
    ''' </summary>
    Private Sub SetFontPBidOffVol()
        Try
            oGraphList.FontName = m_FontName
            oGraphList.FontSize = m_FontSize
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

#Region "Bid/Offer Vol Graph"

    ''' <summary>
    ''' Sizes the graph from the grid row height and pins it to the top-left corner. The height is
    ''' 2*RowHeight minus 2*RowHeight/2.5, which equals 1.2 row heights; for example, RowHeight 20
    ''' gives 40 - 16 = 24.
    ''' </summary>
    Private Sub SetGraphPosition()

        Dim dDataFontSize As Double
        Try

            GetDC()
            dDataFontSize = oGridList.RowHeight * 2

            GetDC()
            oGraphList.Height = dDataFontSize - (dDataFontSize / 2.5)

            oGraphList.TopPos = 0
            oGraphList.LeftPos = 0
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub


#End Region

#End Region
End Class
