Option Strict Off
Option Explicit On
Imports System.Net
Imports System.Threading
Imports TorneRel.Libraries.EncryptCharacter
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.BroadcastMsg
Imports System.IO.MemoryStream

Partial Public Class wcBidOfferVol
    Inherits System.Windows.Forms.UserControl

    Private WithEvents tmRefreshPictureBox As Timers.Timer
    Private fntComboOwned As Font
    Private fntBoldOwned As Font

    'declare variable to make property

    ''' <summary>
    ''' Get or Set Order Book State of BidOffVol
    ''' </summary>
    ''' <value>True: Enable OrderBookState, False: Disable OrderBookState</value>
    ''' <remarks></remarks>
    Public Property SupportOrderBookState() As Boolean
        Get
            Return bSupportOrderBookState
        End Get
        Set(value As Boolean)
            bSupportOrderBookState = value
        End Set
    End Property
    ''' <summary>
    ''' Set Text Color of Bid Offer Volume Number is decreasing
    ''' </summary>
    ''' <value>Color</value>
    ''' <remarks></remarks>
    Public Property BidOffVolDownColor() As Color
        Get
            Return m_BidOffVolDownColor
        End Get
        Set(value As Color)
            If m_BidOffVolDownColor = value Then Return
            m_BidOffVolDownColor = value
        End Set
    End Property
    ''' <summary>
    ''' Set Text Color of Bid Offer Volume Number is increasing
    ''' </summary>
    ''' <value>Color</value>
    ''' <remarks></remarks>
    Public Property BidOffVolUpColor() As Color
        Get
            Return m_BidOffVolUpColor
        End Get
        Set(value As Color)
            If m_BidOffVolUpColor = value Then Return
            m_BidOffVolUpColor = value
        End Set
    End Property
    ''' <summary>
    ''' Set Boolean of Bid Offer Volume Number to be flashed
    ''' </summary>
    ''' <value>True: volume number size will be smaller and vice versa</value>
    ''' <remarks></remarks>
    Public Property FlashBidOffVol() As Boolean
        Get
            Return m_FlashBidOffVol
        End Get
        Set(value As Boolean)
            m_FlashBidOffVol = value
        End Set
    End Property
    ''' <summary>
    ''' Identify Current Market Status
    ''' </summary>
    ''' <value>Should follow 4 statuses: PO, O, C, X-O</value>
    ''' <remarks></remarks>
    Public Property CurMarketStatus() As String
        Get
            ' The getter never returns Nothing. It always returns the value trimmed and in upper
            ' case.
            If strCurMarketStatus Is Nothing Then strCurMarketStatus = ""
            Return strCurMarketStatus.Trim.ToUpper
        End Get
        Set(value As String)
            ' The raw value is compared with the stored, already normalised one. So " o " differs
            ' from "O" here, yet it is stored as the same "O".
            If strCurMarketStatus = value Then Return

            strCurMarketStatus = value.Trim.ToUpper
        End Set
    End Property
    ''' <summary>
    ''' Set current time server
    ''' </summary>
    ''' <value>Time server</value>
    ''' <remarks></remarks>
    Public Property TimeServer() As String
        Get
            Return strTimeOfServer
        End Get
        Set(value As String)
            If strTimeOfServer = value Then Return
            strTimeOfServer = value
        End Set
    End Property
    ''' <summary>
    ''' Get the picture box in BidOffVol
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property PictureBox() As PictureBox
        Get
            Return PictureBox1
        End Get
    End Property
    ''' <summary>
    ''' Set full name of found symbol in Bid Offer Volume
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property FullName() As String
        Get
            Return strFullName
        End Get
        Set(value As String)
            ' The label text changes only when the name actually changes.
            If strFullName = value Then Return
            strFullName = value


            lblFullName.Text = value

        End Set
    End Property
    ''' <summary>
    ''' Get or Set secondary windows id
    ''' </summary>
    ''' <value>Int32</value>
    ''' <remarks></remarks>
    Public Property Parameter() As Integer
        Get
            Return m_Parameter
        End Get
        Set(value As Integer)
            m_Parameter = value
        End Set
    End Property
    ''' <summary>
    ''' Get or Set Type of Bid Offer Volume, main of secondary board
    ''' </summary>
    ''' <value>Enumeration of BidOfferVolType</value>
    ''' <remarks></remarks>
    Public Property BidOfferVolType() As enumBidOfferVolType
        Get
            Return m_BidOfferVolType
        End Get
        Set(value As enumBidOfferVolType)
            If m_BidOfferVolType = value Then Return
            m_BidOfferVolType = value

        End Set
    End Property
    ''' <summary>
    ''' Set the proxy to connect to internet
    ''' </summary>
    ''' <value>IPProxy</value>
    ''' <remarks></remarks>
    Public WriteOnly Property SetIProxy() As WebProxy
        Set(value As WebProxy)
            ' The proxy is applied to both services, so quotes and descriptions go through the
            ' same route.
            ws.Proxy = value
            wsDesc.Proxy = value
        End Set
    End Property
    ''' <summary>
    ''' Set time-out period
    ''' </summary>
    ''' <value>Milliseconds</value>
    ''' <remarks></remarks>
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(value As Integer)
            If IsNothing(ws) = False Then
                ws.Timeout = value
            End If
            wsDesc.Timeout = value
        End Set
    End Property
    ''' <summary>
    ''' Set if proxy connection is alive
    ''' </summary>
    ''' <value>True: could connect to proxy server during a specific time. False: Not permitted</value>
    ''' <remarks></remarks>
    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(value As Boolean)
            If Not ws Is Nothing Then
                ws.MyKeepAlive = value
            End If
            wsDesc.MyKeepAlive = value
        End Set
    End Property
    ''' <summary>
    ''' Set version of SOAP message that is used when it is transmitted between applications. Client and server applications must use the same SoapVersion value 
    ''' </summary>
    ''' <value>This property value must be set in two locations. On the server, the WebService() attribute Namespace property must be set close to the start of the code file, before the class declaration. On the client, when a client proxy class is instantiated, this property must be set to the same value as on the server</value>
    ''' <remarks></remarks>
    Public WriteOnly Property SetMySoapVersion() As Web.Services.Protocols.SoapProtocolVersion
        Set(value As Web.Services.Protocols.SoapProtocolVersion)
            If Not ws Is Nothing Then
                ws.SoapVersion = value
            End If
            wsDesc.SoapVersion = value
        End Set
    End Property
    ''' <summary>
    ''' Set version of the HTTP protocol that to be used to send requests for resources identified by Uniform Resource Identifiers (URIs)
    ''' </summary>
    ''' <value></value>
    ''' <remarks>https://msdn.microsoft.com/en-us/library/system.web.services.protocols.webclientprotocol(v=vs.80).aspx</remarks>
    Public WriteOnly Property SetMyHttpVersion() As Version
        Set(value As Version)
            ' Only ws receives the HTTP version; wsDesc keeps its own.
            If Not ws Is Nothing Then
                ws.MyHttpVersion = value
            End If

        End Set
    End Property
    ''' <summary>
    ''' Set Font Text Color of PVRP, VOL1, VOL2, VOL3, and Total volume
    ''' </summary>
    ''' <value>Color</value>
    ''' <remarks></remarks>
    Public Property FontHeaderColor() As Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(value As Color)
            If m_FontHeaderColor = value Then Return

            m_FontHeaderColor = value
            ' Before load the colour is only stored. SetFontHeaderColor is not called until after
            ' load.
            If bLoaded Then
                SetFontHeaderColor()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Get or Set status of display the volume in BidOffVol
    ''' </summary>
    ''' <value>True: Display volumes details based on price. False: Only display the total volume</value>
    ''' <remarks></remarks>
    Public Property DisplayVolume() As Boolean
        Get
            Return m_DisplayVolume
        End Get
        Set(value As Boolean)
            If m_DisplayVolume = value Then Return

            m_DisplayVolume = value
            ' The text matrix is rebuilt only after load and once a quote object exists. Before
            ' that, the flag is just stored and takes effect on the first fill.
            If bLoaded AndAlso Not oBidOfferVol Is Nothing Then
                oBidOfferVol.RefreshTextMatrix(Me)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set the collection of symbol and stock short name to display in combobox
    ''' </summary>
    ''' <value>A collection of symbol and stock short name</value>
    ''' <remarks></remarks>
    Public Property dictSymbolSecnum() As Dictionary(Of String, String)
        Get
            Return _dictSymbolSecnum
        End Get
        Set(value As Dictionary(Of String, String))
            _dictSymbolSecnum = value
        End Set
    End Property
    ''' <summary>
    ''' Get or Set Boolean value to enable or disable Flash of language
    ''' </summary>
    ''' <value>True or False</value>
    ''' <remarks></remarks>
    Public Property Flash() As Boolean
        Get
            Return m_Flash
        End Get
        Set(value As Boolean)
            ' Setting the same value does nothing. A real change hides the auto-complete box
            ' before the flag is stored.
            If m_Flash = value Then Exit Property
            ComboBox_AutoComplete.Visible = False
            m_Flash = value
        End Set
    End Property
    ''' <summary>
    ''' Set or Get Flash Color
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property FlashColor() As System.Drawing.Color
        Get
            Return m_FlashColor
        End Get
        Set(value As System.Drawing.Color)
            If m_FlashColor = value Then Return
            m_FlashColor = value


        End Set
    End Property
    ''' <summary>
    ''' Set or Get Floor Color
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property FloorColor() As Color
        Get
            Return m_FloorColor
        End Get
        Set(value As Color)
            If value = m_FloorColor Then Exit Property
            m_FloorColor = value
            ' The bLoaded guard defers repainting until the grid exists. The combo box is hidden
            ' first so it is not left over the redrawn grid.
            If bLoaded Then
                ComboBox_AutoComplete.Visible = False
                SetFontColor()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set or Get volume color
    ''' </summary>
    ''' <value>The color</value>
    ''' <remarks></remarks>
    Public Property VolumeColor() As System.Drawing.Color
        Get
            Return m_VolumeColor
        End Get
        Set(value As System.Drawing.Color)
            If m_VolumeColor = value Then Return
            m_VolumeColor = value
            If bLoaded Then
                ComboBox_AutoComplete.Visible = False
                SetVolumeColor()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set or Get Ceiling Color
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property CeilingColor() As Color
        Get
            Return m_CeilingColor
        End Get
        Set(value As Color)
            If value = m_CeilingColor Then Return
            m_CeilingColor = value
            If bLoaded Then
                ComboBox_AutoComplete.Visible = False
                SetFontColor()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Get or Set Down Color
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property DownColor() As Color
        Get
            Return m_DownColor
        End Get
        Set(value As Color)
            If value = m_DownColor Then Return
            m_DownColor = value
            If bLoaded Then
                ComboBox_AutoComplete.Visible = False
                SetFontColor()

            End If
        End Set
    End Property
    ''' <summary>
    ''' Get or Set Up Color
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property UpColor() As Color
        Get
            Return m_UpColor
        End Get
        Set(value As Color)
            If m_UpColor = value Then Exit Property
            m_UpColor = value
            If bLoaded Then
                ComboBox_AutoComplete.Visible = False
                SetFontColor()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Set or Get NoChg color
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property NoChgColor() As Color
        Get
            Return m_NoChgColor
        End Get
        Set(value As Color)
            If value = m_NoChgColor Then Return
            m_NoChgColor = value
            If bLoaded Then
                ComboBox_AutoComplete.Visible = False
                SetFontColor()

            End If
        End Set
    End Property
    ''' <summary>
    ''' Set or Get ComboxBox
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property ComBoBox() As ComboBox
        Get
            Return ComboBox_AutoComplete
        End Get
        Set(value As ComboBox)
            ComboBox_AutoComplete = value
        End Set
    End Property
    ''' <summary>
    ''' Set or Get symbol list 
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property SymbolList() As String
        Get
            Return m_SymbolList
        End Get
        Set(value As String)
            ' The old value is kept so that, once loaded, a symbol that is empty or not in the
            ' auto-complete list is rejected and the previous symbol comes back. Before load, any
            ' value is kept as given.
            Dim strSymbolLastChangeTemp = ""
            If m_SymbolList = value Then Return
            Dim strSymbolLastTemp = m_SymbolList

            m_SymbolList = value
            ' Order matters here. SetBidOfferVolType runs before the fetch so the new symbol is
            ' read with its own board type. ItemChange is raised only after the fetch and the
            ' repaint, so listeners never see a symbol change for a rejected value.
            If m_SymbolList <> "" AndAlso CheckInAutoComplete(m_SymbolList) Then
                SetBidOfferVolType()
                If bLoaded Then
                    GetWebService()

                    PictureBox1.Refresh() 'Keep this code. It's really really really important to avoid becoming white screen
                    RaiseEvent ItemChange(m_SymbolList, m_BidOfferVolType)
                End If
            ElseIf bLoaded Then
                m_SymbolList = strSymbolLastTemp
            End If
        End Set

    End Property
    ''' <summary>
    ''' Set or Get Keys of Authorize
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property KeyAuth() As String
        Get
            Return m_KeyAuth
        End Get
        Set(value As String)
            m_KeyAuth = value
        End Set
    End Property
    ''' <summary>
    ''' Get or Set Url for Web Service
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property URL() As String
        Get
            Return m_URL
        End Get
        Set(value As String)
            m_URL = value
            ' Both services always point at the same endpoint.
            ws.Url = m_URL
            wsDesc.Url = value

        End Set
    End Property
    ''' <summary>
    ''' Get or Set gridcolor that shows the GridList
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property GridColor() As Color
        Get
            Return m_GridColor
        End Get
        Set(value As Color)
            If value = m_GridColor Then Exit Property
            m_GridColor = value
            ' Only after load, the border colour is reapplied and PictureBox1 is repainted at
            ' once, so the new colour shows without waiting for the next data update.
            If bLoaded Then
                ComboBox_AutoComplete.Visible = False
                SetGridColor()
                PictureBox1.Refresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' To return backgroundcolor
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property BgColor() As Color
        Get
            Return m_BgColor
        End Get
        Set(value As Color)
            If m_BgColor = value Then Exit Property
            m_BgColor = value


            ' Only after load, the background is applied to the control, the picture box, the
            ' grid, the name label and all three panels together, so no area keeps the old colour.
            If bLoaded Then
                ComboBox_AutoComplete.Visible = False
                SetBgColor()
                PictureBox1.Refresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Get or Set Font Size
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(value As Integer)
            If m_FontSize = value Then Exit Property
            m_FontSize = value

            If bLoaded Then
                ComboBox_AutoComplete.Visible = False
                ' The font is applied first, then the column widths are re-measured with it, and
                ' only then is the picture box resized. Measuring before the font change would
                ' size the columns for the old font.
                SetFontSize()
                SetMinColumnWidth()
                ReSizePictureBox()
                PictureBox1.Refresh()
                PictureBox2.Refresh()
            End If
        End Set
    End Property
    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(value As String)
            ' FontName follows the same order as FontSize: set the font, measure the columns,
            ' resize, then repaint both picture boxes.
            If m_FontName = value Then Exit Property
            m_FontName = value
            If bLoaded Then
                ComboBox_AutoComplete.Visible = False
                SetFontName()
                SetMinColumnWidth()
                ReSizePictureBox()
                PictureBox1.Refresh()
                PictureBox2.Refresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set Value to turn on / off AutoComplete
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property AutoComplete() As Boolean
        Get
            Return m_AutoComplete
        End Get
        Set(value As Boolean)
            ' There is no equality check, so every assignment after load reruns
            ' initialAutoComplete.
            m_AutoComplete = value
            If bLoaded Then
                initialAutoComplete()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Get the color of a price compared with the ceiling, the floor and the previous (or IPO) price
    ''' </summary>
    ''' <param name="nValue">The price to check</param>
    Public Function GetCheckColorComplete(nValue As String) As Color

        GetCheckColorComplete = New Color
        ' The price is normalised through ChkVal and Double, so "12.50" becomes "12.5". With
        ' Option Strict Off, each comparison below converts the string back to a number.
        nValue = CStr(CDbl(ChkVal(nValue)))

        ' A zero price always gets NoChgColor. On the SET board, a price with no previous close
        ' and no IPO price also gets NoChgColor, because there is no reference to compare against.
        ' oBidOfferVol must be set before this is called.
        If nValue = 0 OrElse (BidOfferVolType = enumBidOfferVolType.BOVolSET AndAlso oBidOfferVol.Prev = 0 AndAlso oBidOfferVol.IPO = 0) Then
            GetCheckColorComplete = m_NoChgColor
        ElseIf nValue = oBidOfferVol.Ceiling Then
            GetCheckColorComplete = m_CeilingColor
        ElseIf nValue = oBidOfferVol.Floor Then
            GetCheckColorComplete = m_FloorColor
        ElseIf BidOfferVolType = enumBidOfferVolType.BOVolSET Then 'on set board taking ipo price and get nochg color
            ' On the SET board the previous close wins. The IPO price is used only when Prev is
            ' zero, for example on a first trading day. On other boards Prev is used even when it
            ' is zero.
            If oBidOfferVol.Prev <> 0 Then
                GetCheckColorComplete = GetCompareColor(oBidOfferVol.Prev, nValue)
            ElseIf oBidOfferVol.IPO <> 0 Then

                GetCheckColorComplete = GetCompareColor(oBidOfferVol.IPO, nValue)
            Else
                GetCheckColorComplete = m_NoChgColor
            End If
        Else
            GetCheckColorComplete = GetCompareColor(oBidOfferVol.Prev, nValue)
        End If
    End Function
    Private Function GetIPOPrice(ByVal strSymbol As String) As Double

        ' A symbol that is not in dictIPO returns the Double default of 0, which callers treat as
        ' "no IPO price". dictIPO must be assigned first.
        If dictIPO.ContainsKey(strSymbol) Then
            Return dictIPO(strSymbol)
        End If
    End Function
    ''' <summary>
    ''' Set the color of volume based on the value that has been assigned
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetVolumeColor()
        Dim nRow As Byte
        Try

            ' Columns 1 and 4 are the volume columns on each price row from row 7 down. Errors are
            ' reported through DetectErrorMsg and are not rethrown.
            For nRow = 7 To oGridList.Rows
                'Set FontColor of Vol1 element
                RefreshFontColor(nRow, 1, m_VolumeColor)
                'Set FontColor of Vol3 element
                RefreshFontColor(nRow, 4, m_VolumeColor)
            Next
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Set the font name of the form based on the name that has been assigned
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetFontName()
        Dim fontBold As Font

        oGridList.FontName = m_FontName
        gGridlist.FontName = m_FontName
        ' The combo box uses the regular face and the labels use bold. Both grids get the same
        ' font name.
        Dim fCombo As New Font(m_FontName, m_FontSize)
        ComboBox_AutoComplete.Font = fCombo
        If fntComboOwned IsNot Nothing Then fntComboOwned.Dispose()
        fntComboOwned = fCombo

        fontBold = New Font(m_FontName, m_FontSize, FontStyle.Bold)
        lblFullName.Font = fontBold
        lblBid.Font = fontBold
        lblOffer.Font = fontBold
        lblOff1.Font = fontBold
        lblBid1.Font = fontBold
        If fntBoldOwned IsNot Nothing Then fntBoldOwned.Dispose()
        fntBoldOwned = fontBold
    End Sub
    ''' <summary>
    ''' Set the Grid color based on the color that has been assigned
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetGridColor()
        ' Only oGridList draws a border in GridColor; gGridlist is always borderless.
        oGridList.Border = True
        oGridList.BorderColor = m_GridColor
        gGridlist.Border = False
    End Sub
    ''' <summary>
    ''' Set the background color of the form based on the color that has been assigned
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetBgColor()
        Me.BackColor = m_BgColor
        PictureBox1.BackColor = m_BgColor
        oGridList.BackColor = m_BgColor
        lblFullName.BackColor = m_BgColor
        pnlFullname.BackColor = m_BgColor
        pnlBid1.BackColor = m_BgColor
        pnlOff1.BackColor = m_BgColor
    End Sub
    ''' <summary>
    ''' Set position text in label Bid1 and Off1
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetBid1Off1Position()
        ' This centres each label in its panel. For example, a panel of 100 and a label of 40
        ' gives Left = 30. A result of 30.5 is converted to Integer and becomes 30, since halves
        ' round to even.
        lblBid1.Left = pnlBid1.Width / 2 - lblBid1.Width / 2
        lblOff1.Left = pnlOff1.Width / 2 - lblOff1.Width / 2
    End Sub
    ''' <summary>
    ''' Set the font size of the form based on the size that has been assigned
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetFontSize()
        Dim fontBold As Font
        Dim fNew As New Font(m_FontName, m_FontSize)
        oGridList.FontSize = m_FontSize
        gGridlist.FontSize = m_FontSize
        ComboBox_AutoComplete.Font = fNew
        If fntComboOwned IsNot Nothing Then fntComboOwned.Dispose()
        fntComboOwned = fNew

        fontBold = New Font(m_FontName, m_FontSize, FontStyle.Bold)
        lblFullName.Font = fontBold
        lblBid.Font = fontBold
        lblOffer.Font = fontBold
        lblOff1.Font = fontBold
        lblBid1.Font = fontBold
        If fntBoldOwned IsNot Nothing Then fntBoldOwned.Dispose()
        fntBoldOwned = fontBold
    End Sub
    ''' <summary>
    ''' Refresh the underline I the form based on the parameters that was assigned
    ''' </summary>
    ''' <param name="Row">Row is changed value</param>
    ''' <param name="Col">Col is changed value</param>
    ''' <param name="UnderLine">UnderLine is changed value</param>
    ''' <remarks></remarks>
    Public Sub RefreshTextUnderLineMatrix(ByVal Row As Integer, ByVal Col As Integer, ByVal UnderLine As Boolean)
        ' An unchanged underline state returns early, with no DC fetch and no repaint.
        If oGridList.TextUnderlineMatrix(Row, Col) = UnderLine Then Return
        Call GetDC()
        oGridList.TextUnderlineMatrix(Row, Col) = UnderLine
        Call RefreshPictureBox()
    End Sub
    ''' <summary>
    ''' Refresh the font color in the form and picturebox 
    ''' </summary>
    ''' <param name="Row">Row is the changed value</param>
    ''' <param name="Col">Col is the changed value</param>
    ''' <param name="FontColor">Fontcolor is the changed value</param>
    ''' <remarks></remarks>
    Public Sub RefreshFontColor(ByVal Row As Byte, ByVal Col As Byte, ByVal FontColor As Color)
        'Do not re-set the current color
        If oGridList.ForeColorMatrix(Row, Col) = FontColor Then Return
        ' GetDC runs before the matrix change and RefreshPictureBox after it, so each real change
        ' is painted once. Row and Col are Bytes, so only 0 to 255 can be passed.
        Call GetDC()
        oGridList.ForeColorMatrix(Row, Col) = FontColor
        Call RefreshPictureBox()

    End Sub
    ''' <summary>
    ''' Set the font color of the form based on the color that has been assigned
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetFontHeaderColor()
        'PVRP cell
        Dim row As Byte
        Dim col As Byte
        ' Only row 2 (total volume labels, columns 1 and 3) and row 6 (PV header, columns 1 to 4)
        ' are coloured. If the grid has fewer than 6 rows, the PV header is not touched.
        For row = 2 To oGridList.Rows
            Select Case row
                Case 2
                    'set total vol text
                    RefreshFontColor(row, 1, m_FontHeaderColor)
                    RefreshFontColor(row, 3, m_FontHeaderColor)
                'set PV text
                Case 6
                    For col = 1 To 4
                        RefreshFontColor(row, col, m_FontHeaderColor)
                    Next
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Set the font color of the form based on the color that has been assigned
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetFontColor()
        Dim FontColor As Color
        Dim row As Byte
        Dim col As Byte
        Dim ltLast As Double
        Dim ltCeiling As Double
        Dim ltFloor As Double
        Dim ltPrev As Double
        Dim strValue As String = ""

        FontColor = New Color
        Try
            ' When no quote is loaded, ceiling, floor, prev and last all stay 0, so every non-zero
            ' price is compared against a previous close of 0. Unlike GetCheckColorComplete, no
            ' IPO price is consulted here.
            If Not oBidOfferVol Is Nothing Then
                ltCeiling = oBidOfferVol.Ceiling
                ltFloor = oBidOfferVol.Floor
                ltPrev = oBidOfferVol.Prev
                ltLast = oBidOfferVol.Last
            End If

            ' Rows 7 to 16 are the ten price levels, and columns 2 and 3 are bid and offer.
            ' Non-numeric or zero cells get NoChgColor.
            For row = 7 To 16
                For col = 2 To 3
                    'Set FontColor of Price element
                    strValue = ChkVal(oGridList.TextMatrix(row, col))
                    If Not IsNumeric(strValue) OrElse (IsNumeric(strValue) AndAlso ChkVal(strValue) = 0) Then
                        FontColor = m_NoChgColor
                    ElseIf ltCeiling = strValue Then
                        FontColor = m_CeilingColor
                    ElseIf ltFloor = strValue Then
                        FontColor = m_FloorColor
                    Else
                        FontColor = GetCompareColor(ltPrev, strValue)
                    End If
                    RefreshFontColor(row, col, FontColor)

                    ' The best bid and offer in row 7 are mirrored on the large lblBid1 and
                    ' lblOff1 labels, so both stay the same colour as the grid.
                    If row = 7 Then
                        If col = 2 Then
                            lblBid1.ForeColor = FontColor
                        End If

                        If col = 3 Then
                            lblOff1.ForeColor = FontColor
                        End If
                    End If
                Next
            Next
            ' The full-name cell and its label take the colour of the last traded price. With no
            ' quote, or a last price of 0, they stay NoChgColor.
            FontColor = m_NoChgColor
            If Not oBidOfferVol Is Nothing Then
                With oBidOfferVol
                    If .Last = 0 Then
                        FontColor = m_NoChgColor
                    ElseIf .Last = .Ceiling Then
                        FontColor = m_CeilingColor
                    ElseIf .Last = .Floor Then
                        FontColor = m_FloorColor
                    Else
                        FontColor = GetCompareColor(oBidOfferVol.Prev, oBidOfferVol.Last)
                    End If
                End With
            End If
            'Set Font color of FULL NAME of SYMBOL.
            RefreshFontColor(1, 1, FontColor)
            lblFullName.ForeColor = FontColor

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Set the column width in array
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetMinColumnWidth()
        Dim c As Byte = 0
        Dim objSmallFont As Font = Nothing
        Try

            objSmallFont = New Font(m_FontName, m_FontSize)
            ' Header texts 0 to 3 are measured with the current font and rounded to whole pixels,
            ' for example 37.6 becomes 38. Math.Round rounds halves to even, so 36.5 becomes 36.
            ' gDC and both arrays, with at least four entries, must exist first.
            For c = 0 To 3
                Dim textSize As SizeF
                textSize = gDC.MeasureString(arrTextCol(c), objSmallFont)
                arrMinWidthCol(c) = Math.Round(textSize.Width)
            Next
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        Finally
            If objSmallFont IsNot Nothing Then objSmallFont.Dispose()
        End Try
    End Sub
End Class
