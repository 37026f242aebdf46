' Defines the public surface of the ucPriceFundAdvance user control: the events a host can handle,
' and the properties that hold its display, sort, market, symbol and connection settings. Many
' setters only store a backing field. Several color and font setters first compare with the
' current value and, only when bLoaded is True, re-run the matching Set routine and repaint
' PictureBox1; before loading they just record the value for later use. The connection setters
' push proxy, timeout, keep-alive, SOAP version, HTTP version and URL onto ws, load_ws, ws2 and
' load_ws2. A BackgroundWorker handler marshals a picture-box refresh onto the UI thread, and
' failures in the public routines go to DetectErrorMsg with a label naming the type and method.
Imports System.ComponentModel
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.WebServiceAPI

Partial Public Class ucPriceFundAdvance
    Inherits UserControl

    ''' <summary>
    ''' Events the hosting form can subscribe to with Handles or AddHandler. Each one uses its own
    ''' delegate type, so a handler's parameter list must match that delegate rather than a shared
    ''' signature.
    ''' </summary>
    Public Event ItemChange As ItemChangeEventHandler
    Public Event DoubleClickColumn As DoubleClickColumnEventHandler
    Public Event LoadComplete As LoadCompleteEventHandler
    Public Event SendErrorMsg As SendErrorMsgEventHandler
    Public Event OpenWith As OpenWithEventHandler
    Public Event MouseOverColumn As MouseOverColumnEventHandler
    Public Event MouseLeaveColumn As MouseLeaveColumnEventHandler
    Public Event EnableLoading As EnableLoadingEventHandler
    Public Event Disableloading As DisableloadingEventHandler
    Public Event SendBidOff As SendBidOffEventHandler
    Public Event OpenBidOffPVol As OpenBidOffPVolEventHandler
    Public Event SetLoadPageStatus As SetLoadPageStatusEventHandler
    Public Event SaveSortColumn As SaveSortColumnEventHandler
    Public Event GetSymbolListByGroup As GetSymbolListByGroupEventHandler
    Public Event SetCutomizeSymbolGroup As SetCutomizeSymbolGroupEventHandler
    Public Event AddProfileEvent As AddProfileEventEventHandler
    Public Event RemoveProfileEvent As RemoveProfileEventEventHandler
    Public Event OpenFactSheetUrl As OpenFactSheetUrlEventHandler

    Property DisplayIndicators As String
        Get
            Return strDisplayIndicators
        End Get
        Set(value As String)
            strDisplayIndicators = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the dictProfiles instance itself, not a copy, so a caller that adds or
    ''' removes profiles through it changes the control's own collection; the setter likewise adopts
    ''' the caller's dictionary by reference.
    ''' </summary>
    Property dictAllProfile() As Dictionary(Of String, clsProfile)
        Get
            Return dictProfiles
        End Get
        Set(value As Dictionary(Of String, clsProfile))
            dictProfiles = value
        End Set
    End Property

    Property ControlType() As enumControlType
        Get
            Return oControlType
        End Get
        Set(value As enumControlType)
            oControlType = value
        End Set
    End Property

    ''' <summary>
    ''' The getter trims the stored text and writes the trimmed form back, so later reads see the
    ''' normalized value. The guard relies on VB treating Nothing as equal to "", so a Nothing value
    ''' skips the Trim call and is returned as Nothing instead of throwing.
    ''' </summary>
    Property CurrentSelected() As String
        Get
            If strCurrentSelected <> "" Then
                strCurrentSelected = strCurrentSelected.Trim
            End If
            Return strCurrentSelected
        End Get
        Set(value As String)
            strCurrentSelected = value
        End Set
    End Property

    Property CurrentSortType() As String
        Get
            ' An empty or Nothing sort type defaults to 1. The Integer is implicitly converted to
            ' the String "1", and that value is kept in the field, so every later read returns "1"
            ' until the setter supplies another value.
            If strCurrentSortType = "" Then strCurrentSortType = 1
            Return strCurrentSortType
        End Get
        Set(value As String)
            strCurrentSortType = value
        End Set
    End Property

    Property CurrentSortColumn() As String
        Get
            ' Same trim-and-store-back rule as CurrentSelected: a value set as " Last " is read
            ' back as "Last", and Nothing passes the <> "" test as equal and is returned
            ' untouched.
            If strCurrentSortColumn <> "" Then
                strCurrentSortColumn = strCurrentSortColumn.Trim
            End If
            Return strCurrentSortColumn
        End Get
        Set(value As String)
            strCurrentSortColumn = value
        End Set
    End Property

    Public Property FlashBidOffVol() As Boolean
        Get
            Return m_FlashBidOffVol
        End Get
        Set(value As Boolean)
            m_FlashBidOffVol = value
        End Set
    End Property

    Public Property CurMarketStatus() As String
        Get
            ' In VB a String compared with Nothing using = is also True for "", so both Nothing
            ' and empty become "" here. That keeps the Trim.ToUpper call on the next line from
            ' running on Nothing.
            If strCurMarketStatus = Nothing Then strCurMarketStatus = ""
            Return strCurMarketStatus.Trim.ToUpper
        End Get
        Set(value As String)
            ' The incoming value is compared before it is normalized, so setting " open " while
            ' "OPEN" is stored still counts as a change and re-stores "OPEN". Stored values are
            ' always trimmed and upper-cased, and the getter applies the same normalization again.
            If strCurMarketStatus <> value Then
                strCurMarketStatus = value.Trim.ToUpper
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like dictAllProfile, these list properties hand out and accept the list objects themselves,
    ''' so the host and the control share one instance.
    ''' </summary>
    Public Property ListOfTFEXInterest() As List(Of String)
        Get
            Return oListOfTFEXInterest
        End Get
        Set(value As List(Of String))
            oListOfTFEXInterest = value
        End Set
    End Property

    Public Property DisplayPoTime() As Boolean
        Get
            Return bDisplayPoTime
        End Get
        Set(value As Boolean)
            bDisplayPoTime = value
        End Set
    End Property

    Public Property SymbolFund() As List(Of String)
        Get
            Return arrIsFundSymbols
        End Get
        Set(value As List(Of String))
            arrIsFundSymbols = value
        End Set
    End Property

    Public Property DisplayPOVolume() As Boolean
        Get
            Return m_DisplayPOVolume
        End Get
        Set(ByVal value As Boolean)
            m_DisplayPOVolume = value
        End Set
    End Property

    Public Property MaxPOTimeTFEX() As String
        Get
            Return strMaxPOTimeTFEX
        End Get
        Set(value As String)
            strMaxPOTimeTFEX = value
        End Set
    End Property

    Public Property MaxPOTimeSET() As String
        Get
            Return strMaxPOTimeSET
        End Get
        Set(value As String)
            strMaxPOTimeSET = value
        End Set
    End Property

    Public Property TradingSet() As Boolean
        Get
            Return bTradingSet
        End Get
        Set(value As Boolean)
            bTradingSet = value
        End Set
    End Property

    Public Property SaveColumn() As String
        Get
            Return m_SaveColumn
        End Get
        Set(value As String)
            m_SaveColumn = value
        End Set
    End Property

    Public Property TimeServer() As String
        Get
            Return strTimeOfServer
        End Get
        Set(value As String)
            ' Assignment happens only when the text differs. There are no side effects here, so
            ' the check only avoids rewriting an equal value.
            If strTimeOfServer <> value Then
                strTimeOfServer = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read-only access to the drawing surface. The host gets the live PictureBox1 reference and
    ''' can change its properties, but it cannot replace the control.
    ''' </summary>
    Public ReadOnly Property PictureBox() As PictureBox
        Get
            Return PictureBox1
        End Get
    End Property
    ''' <summary>
    ''' Write-only with no backing field: the proxy is applied at once to whichever of the four
    ''' objects already exist and is skipped for any that are Nothing. It is not remembered, so
    ''' objects created later do not receive it unless the property is set again.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            If Not ws Is Nothing Then ws.Proxy = value
            If Not load_ws Is Nothing Then load_ws.Proxy = value
            If Not ws2 Is Nothing Then ws2.Proxy = value
            If Not load_ws2 Is Nothing Then load_ws2.Proxy = value
        End Set
    End Property
    ''' <summary>
    ''' Same apply-now rule as SetIProxy. The integer goes straight into each existing object's
    ''' Timeout with no range check.
    ''' </summary>
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            If Not ws Is Nothing Then ws.Timeout = value
            If Not load_ws Is Nothing Then load_ws.Timeout = value
            If Not ws2 Is Nothing Then ws2.Timeout = value
            If Not load_ws2 Is Nothing Then load_ws2.Timeout = value
        End Set
    End Property
    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            ' The first two objects take the value through MyKeepAlive, while ws2 and load_ws2 use
            ' KeepAlive, so a change to one pair's member name must not be copied onto the other
            ' pair.
            If Not ws Is Nothing Then ws.MyKeepAlive = value
            If Not load_ws Is Nothing Then load_ws.MyKeepAlive = value
            If Not ws2 Is Nothing Then ws2.KeepAlive = value
            If Not load_ws2 Is Nothing Then load_ws2.KeepAlive = value
        End Set
    End Property
    ''' <summary>
    ''' The SOAP version is applied only to ws and load_ws; ws2 and load_ws2 keep whatever version
    ''' they already had.
    ''' </summary>
    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            If Not ws Is Nothing Then ws.SoapVersion = value
            If Not load_ws Is Nothing Then load_ws.SoapVersion = value
        End Set
    End Property
    ''' <summary>
    ''' As with the SOAP version, only ws and load_ws receive the HTTP version.
    ''' </summary>
    Public WriteOnly Property SetMyHttpVersion() As Version
        Set(ByVal value As Version)
            If Not ws Is Nothing Then ws.MyHttpVersion = value
            If Not load_ws Is Nothing Then load_ws.MyHttpVersion = value
        End Set
    End Property

    ''' <summary>
    ''' Pattern shared by the header color setters: the field changes only when the color differs,
    ''' and only after bLoaded is True is the color re-applied and the picture box repainted. A
    ''' color set before loading is stored and not drawn here. Unlike most of the color setters
    ''' below, the header setters do not call VisibleComboBox.
    ''' </summary>
    Public Property HeaderBgColor() As Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal value As Color)
            If m_HeaderBgColor <> value Then
                m_HeaderBgColor = value
                If bLoaded = True Then
                    SetHeaderBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property FontHeaderColor() As Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal value As Color)
            If m_FontHeaderColor <> value Then
                m_FontHeaderColor = value
                If bLoaded = True Then
                    SetFontHeaderColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property SymbolList() As String
        Get
            Return Me.m_SymbolList
        End Get
        Set(ByVal value As String)
            ' The new list is stored even before loading, but strDragSymbol is derived only once
            ' bLoaded is True.
            Me.m_SymbolList = value
            If bLoaded = True Then
                ' InStr returns the 1-based position of the first ";" or 0 when there is none. A
                ' multi-symbol list such as "AAA;BBB" therefore clears strDragSymbol, while a
                ' single entry such as "AAA" becomes strDragSymbol. Under CompareMethod.Text the
                ' case of the text does not change whether ";" is found.
                If InStr(m_SymbolList, ";", CompareMethod.Text) > 0 Then
                    strDragSymbol = ""
                Else
                    strDragSymbol = m_SymbolList
                End If
            End If

        End Set
    End Property
    Public Property BgLinkColor() As Color
        Get
            Return Me.m_BgLinkColor
        End Get
        Set(ByVal value As Color)
            Me.m_BgLinkColor = value
        End Set
    End Property
    Public Property ToolTip() As Boolean
        Get
            Return Me.m_ToolTip
        End Get
        Set(ByVal value As Boolean)
            Me.m_ToolTip = value
        End Set
    End Property
    Public Property KeyAuth() As String
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal value As String)
            ' KeyAuth, Flash, DisplayBuySell and the BidOffVol colors use compare-then-assign with
            ' no redraw, so changing them has no visible effect until another routine reads the
            ' field.
            If m_KeyAuth <> value Then
                m_KeyAuth = value
            End If
        End Set
    End Property
    Public Property Flash() As Boolean
        Get
            Return Me.m_Flash
        End Get
        Set(ByVal value As Boolean)
            If Me.m_Flash <> value Then
                Me.m_Flash = value
            End If
        End Set
    End Property
    Public Property URL() As String
        Get
            Return m_URL
        End Get
        Set(ByVal value As String)
            ' Unlike the proxy and timeout setters, the URL is assigned to all four objects with
            ' no Nothing check, so this property can be set only after ws, load_ws, ws2 and
            ' load_ws2 all exist; otherwise a NullReferenceException is raised.
            m_URL = value
            ws.Url = m_URL
            load_ws.Url = m_URL
            ws2.Url = m_URL
            load_ws2.Url = m_URL
        End Set
    End Property
    Public Property DisplayVolume() As Boolean
        Get
            Return m_DisplayVolume
        End Get
        Set(ByVal value As Boolean)
            ' When loaded, a volume change runs VisibleComboBox and SetDisplayVolume but does not
            ' call PictureBox1.Refresh here, unlike the color setters.
            If m_DisplayVolume <> value Then
                m_DisplayVolume = value
                If bLoaded = True Then
                    VisibleComboBox()
                    SetDisplayVolume()
                End If
            End If
        End Set
    End Property
    Public Property DisplayBuySell() As Boolean
        Get
            Return bDisplayBuySell
        End Get
        Set(ByVal value As Boolean)
            If bDisplayBuySell <> value Then
                bDisplayBuySell = value
            End If
        End Set
    End Property

    Public Property AutoComplete() As Boolean
        Get
            Return m_AutoComplete
        End Get
        Set(ByVal value As Boolean)
            ' When loaded, toggling auto-complete runs VisibleComboBox and then
            ' initialAutoComplete. Setting the same value again is ignored, so it does not
            ' re-initialize.
            If m_AutoComplete <> value Then
                m_AutoComplete = value
                If bLoaded = True Then
                    VisibleComboBox()
                    initialAutoComplete()
                End If
            End If
        End Set
    End Property
    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            ' A font name change, once loaded, runs four steps in order: VisibleComboBox, SetFont,
            ' SetArrTextColumn and SetMinColumnWidth. The column text and minimum widths are
            ' recomputed after the new font is set, and the repaint comes last.
            If m_FontName <> value Then
                m_FontName = value
                If bLoaded = True Then
                    VisibleComboBox()
                    SetFont()
                    SetArrTextColumn()
                    SetMinColumnWidth()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property FontSize() As Double
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Double)
            ' FontSize repeats the FontName sequence exactly. The comparison is an exact Double
            ' equality, so 10 and 10.0 are equal, while any differing value, however small the
            ' difference, triggers the full recompute.
            If m_FontSize <> value Then
                m_FontSize = value
                If bLoaded = True Then
                    VisibleComboBox()
                    SetFont()
                    SetArrTextColumn()
                    SetMinColumnWidth()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property BidOffVolDownColor() As Color
        Get
            Return m_BidOffVolDownColor
        End Get
        Set(ByVal value As Color)
            If m_BidOffVolDownColor <> value Then
                m_BidOffVolDownColor = value
            End If
        End Set
    End Property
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
    Public Property SortHeaderBgColor() As Color
        Get
            Return m_SortHeaderBgColor
        End Get
        Set(ByVal value As Color)
            If m_SortHeaderBgColor <> value Then
                m_SortHeaderBgColor = value
                If bLoaded = True Then
                    SetSortHeaderBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property AvgColor() As Color
        Get
            Return m_AvgColor
        End Get
        Set(ByVal value As Color)
            If m_AvgColor <> value Then
                ' Pattern for most body color setters: on a real change after loading,
                ' VisibleComboBox runs first, then the color-specific Set routine, then the
                ' repaint.
                m_AvgColor = value
                If bLoaded = True Then
                    VisibleComboBox()
                    SetAvgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property PremiumColor() As Color
        Get
            Return Me.m_PremiumColor
        End Get
        Set(value As Color)
            If m_PremiumColor <> value Then
                m_PremiumColor = value
                If bLoaded = True Then
                    VisibleComboBox()
                    SetPremiumColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property BuyColor() As Color
        Get
            Return m_BuyColor
        End Get
        Set(ByVal value As Color)
            If m_BuyColor <> value Then
                m_BuyColor = value
                If bLoaded = True Then
                    VisibleComboBox()
                    SetBuyColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property SellColor() As Color
        Get
            Return m_SellColor
        End Get
        Set(ByVal value As Color)
            If m_SellColor <> value Then
                m_SellColor = value
                If bLoaded = True Then
                    VisibleComboBox()
                    SetSellColor()
                    PictureBox1.Refresh()
                End If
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
                If bLoaded = True Then
                    VisibleComboBox()
                    SetPrevColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property BgColor() As Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal value As Color)
            If m_BgColor <> value Then
                m_BgColor = value
                If bLoaded = True Then
                    VisibleComboBox()
                    SetBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter swaps the reference held in ComboBox_Autocomplete. The routines that use that
    ''' field afterwards work with the replacement object.
    ''' </summary>
    Public Property ComboBox() As ComboBox
        Get
            Return ComboBox_Autocomplete
        End Get
        Set(ByVal value As ComboBox)
            ComboBox_Autocomplete = value
        End Set
    End Property
    Public Property GridColor() As Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal value As Color)
            If m_GridColor <> value Then
                m_GridColor = value
                If bLoaded = True Then
                    VisibleComboBox()
                    SetGridColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property PoColor() As Color
        Get
            Return m_PoColor
        End Get
        Set(ByVal value As Color)
            If m_PoColor <> value Then
                m_PoColor = value
                If bLoaded = True Then
                    VisibleComboBox()
                    SetPoColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property CeilingColor() As Color
        Get
            Return m_CeilingColor
        End Get
        Set(ByVal value As Color)
            ' Ceiling, floor, up, down, no-change and normal colors all re-apply through the same
            ' SetFontColor call, so changing any one of them re-runs the shared font-color step
            ' for all of these states.
            If m_CeilingColor <> value Then

                m_CeilingColor = value
                If bLoaded = True Then
                    VisibleComboBox()
                    SetFontColor()

                    PictureBox1.Refresh()
                End If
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
                If bLoaded = True Then
                    VisibleComboBox()
                    SetFontColor()

                    PictureBox1.Refresh()
                End If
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
                If bLoaded = True Then
                    VisibleComboBox()
                    SetVolumeColor()
                    PictureBox1.Refresh()
                End If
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
                If bLoaded = True Then
                    VisibleComboBox()
                    SetValueColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property DateTimeColor() As Color
        Get
            Return m_DateTimeColor
        End Get
        Set(ByVal value As Color)
            If m_DateTimeColor <> value Then
                m_DateTimeColor = value
                If bLoaded = True Then
                    VisibleComboBox()
                    SetDateTimeColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FlashColor() As Color
        Get
            Return m_FlashColor
        End Get
        Set(ByVal value As Color)
            ' The flash color is forwarded to oGridList whether or not the control is loaded; only
            ' the repaint waits for bLoaded. If oGridList is Nothing at that moment, the color is
            ' stored but not forwarded, and setting the same color again later will not forward it
            ' because the equality check stops the setter.
            If m_FlashColor <> value Then
                m_FlashColor = value
                If Not oGridList Is Nothing Then
                    oGridList.FlashColor = m_FlashColor
                    If bLoaded = True Then
                        PictureBox1.Refresh()
                    End If
                End If
            End If
        End Set
    End Property


    Public Property UpColor() As Color
        Get
            Return m_UpColor
        End Get
        Set(ByVal value As Color)
            If m_UpColor <> value Then
                m_UpColor = value
                If bLoaded = True Then
                    VisibleComboBox()
                    SetFontColor()

                    PictureBox1.Refresh()
                End If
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
                If bLoaded = True Then
                    VisibleComboBox()
                    SetFontColor()

                    PictureBox1.Refresh()
                End If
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
                If bLoaded = True Then
                    VisibleComboBox()
                    SetFontColor()

                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property NormalColor() As Color
        Get
            Return m_NormalColor
        End Get
        Set(ByVal value As Color)
            If m_NormalColor <> value Then
                m_NormalColor = value
                If bLoaded = True Then
                    VisibleComboBox()
                    SetFontColor()

                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Sub DataIn(ByVal TextdataIn As String)
        Try

        Catch ex As Exception
            ' The label passed to DetectErrorMsg joins the declaring type's full name and the
            ' method signature text, for example the namespace-qualified ucPriceFundAdvance
            ' followed by ", Void DataIn(System.String)", so reports identify which routine
            ' failed.
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub RefreshPicturebox()
    End Sub

    Public Sub RefreshPictureboxProcess()
        Try

        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Runs on a BackgroundWorker thread. Me.Invoke blocks that thread until RefreshPicturebox has
    ''' run on the control's UI thread, and the 300 ms sleep that follows makes each DoWork pass
    ''' take at least that long before the worker completes.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Me.Invoke(New RefreshPictureboxCallBack(AddressOf RefreshPicturebox))
        System.Threading.Thread.Sleep(300)
    End Sub

    ''' <summary>
    ''' Declared without an As clause, so the function's return type is Object. The caller receives
    ''' strPO as passed, and DetectErrorMsg receives any exception raised inside the Try.
    ''' </summary>
    Public Function ChkColPO_PC(ByVal strPO As String)
        Try
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
        Return strPO
    End Function
End Class
