' A Windows Forms user control that shows block-trade deals in two grids drawn into picture boxes:
' a summary grid (Symbol, Volume, Value) on PictureBox1 and a deal list grid on PictureBox2.
' LoadControl must be called once to build the columns, apply fonts and colours and start one
' asynchronous web service request. The completion handler splits the pipe-delimited reply into
' clsListOfItem and paints both grids, or shows "No Data" on an empty or error reply. Afterwards
' DataIn feeds realtime messages of type "3G" and "36" into the same item list, but drops them
' while a request is pending. Colour and font setters store their value and reapply it to the
' grids only once bLoaded is set, and errors are reported through SendErrorMsg instead of being
' thrown.
Imports System.Net
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.WebService
Public Class wcBlockTrade

    ''' <summary>
    ''' Holds the deal and summary items behind both grids. The colour setters walk its ListOfDeal
    ''' and ListOfSummary to find the rows to recolour, so grid colours follow the row numbers
    ''' stored on each item.
    ''' </summary>
    Private oListOfItem As clsListOfItem
    ''' <summary>
    ''' Reused for every realtime message: DataIn calls DataInMsg first, then reads MsgType and the
    ''' fields of that same message.
    ''' </summary>
    Private oMsg As Message
    ''' <summary>
    ''' Created by SetMinColumnWidth from PictureBox1's handle, and disposed before it is replaced.
    ''' RefreshFontColor and RefreshBgColor pass it to DrawCell. It stays Nothing until FontName or
    ''' FontSize changes after load, because LoadControl does not call SetMinColumnWidth.
    ''' </summary>
    Private gDC As Graphics
    Public WithEvents oGridSum As StockGridList
    Public WithEvents oGridDeal As StockGridList

    ''' <summary>
    ''' The grid that was clicked last. Mouse wheel input goes to it, and it is Nothing until the
    ''' first click, so the wheel does nothing before then.
    ''' </summary>
    Private CurrentGrid As StockGridList

    ''' <summary>
    ''' Declared WithEvents so that ws_ReturnValueCompleted receives the result of ReturnValueAsync.
    ''' It is assigned in the constructor, so the SetMy* properties can reach it right after
    ''' construction.
    ''' </summary>
    Private WithEvents ws As wsRef.Service = Nothing
    ''' <summary>
    ''' Recomputed by SetMinColumnWidth as the rounded pixel width of MinTextCol in the current
    ''' font.
    ''' </summary>
    Private dblMinWidthCol As Double = 100
    Private MinTextCol As String = "XXXXXXXX"
    Private strNoData As String = "No Data"
    ''' <summary>
    ''' Set True by LoadControl and again by the web service completion handler. Most setters check
    ''' it so they do not recolour grids whose columns have not been built yet.
    ''' </summary>
    Private bLoaded As Boolean 'wc_Create_Complete 
    ''' <summary>
    ''' True while no web service request is in flight. GetWebservice clears it and the completion
    ''' handler's Finally restores it. While it is False, DataIn drops messages and clicks on either
    ''' grid select nothing.
    ''' </summary>
    Private bGetWs As Boolean = True
    Public ListOfTFEXInterest As New List(Of String)
    ''' <summary>
    ''' Deal columns in grid order, so the 1-based grid columns are No=1, Symbol=2, Price=3,
    ''' Volume=4, Value=5, Time=6, Status=7. The colour methods rely on these indexes.
    ''' </summary>
    Private arrDealColNames As String() = New String(6) {"No", "Symbol", "Price", "Volume", "Value(M฿)", "Time", "Status"}
    ''' <summary>
    ''' Widths are percentages that add up to 100 (7+18+15+14+18+13+15). For example, on a
    ''' 400-pixel-wide PictureBox1 the Symbol column gets Round(18*400/100) = 72 pixels.
    ''' </summary>
    Private arrDealColWidth As Double() = New Double(6) {7, 18, 15, 14, 18, 13, 15}
    ''' <summary>
    ''' Summary columns map to grid columns Symbol=1, Volume=2 and Value=3. The Symbol index matches
    ''' enumCol.SymbolSum.
    ''' </summary>
    Private arrSummaryColNames As String() = New String(2) {"Symbol", "Volume", "Value(M฿)"}
    ''' <summary>
    ''' Percent widths that add up to 100 (30+35+35). DrawTableSummary applies them against
    ''' PictureBox1.Width.
    ''' </summary>
    Private arrSummaryColWidth As Double() = New Double(2) {30, 35, 35}

    ' Delegate Event
    Public Event Activated()
    Public Event Drag(ByVal Symbol As String, ByVal Color As Color)
    Public Event Active()
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Column As Integer)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
#Region "Declare Variable"
    Private m_ColorUp As Color = Color.Lime
    Private m_ColorDown As Color = Color.Red
    Private m_ColorNoChg As Color = Color.Yellow
    Private m_PrevColor As Color = Color.Cyan
    Private m_NormalColor As Color = Color.Violet
    Private m_SectorList As String
    Private m_KeyAuth As String = "YOUR_KEY_AUTH"
    Private m_HeaderBgColor As Color = Color.DodgerBlue
    Private m_SortColumnColor As Color = Color.Crimson
    Private m_FontHeaderColor As Color = Color.White
    Private m_FontSize As Integer = 10
    Private m_FontName As String = "Tahoma"
    Private m_URL As String = ""
    Private m_BgColor As Color = Color.Black
    Private m_GridColor As Color = Color.DimGray
    Private m_ValueColor As Color = Color.White
    Private m_VolumeColor As Color = Color.White
    Private m_DateTimeColor As Color = Color.Tomato

#End Region
    ' Property Control
#Region "Property Control"

    ''' <summary>
    ''' Creates the item list, both grids, the web service proxy and the message parser. No columns
    ''' exist until LoadControl runs DrawTableSummary and DrawTableDeal.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        oListOfItem = New clsListOfItem(Me)
        ' Initialize StockGrid
        oGridSum = New StockGridList
        oGridDeal = New StockGridList
        ' Initialize webservice
        ws = New wsRef.Service
        oMsg = New Message

    End Sub

#End Region
    ''' <summary>
    ''' Exposes PictureBox1, which backs the summary grid. Setting it replaces only the field and
    ''' does not reassign oGridSum.PictureBox.
    ''' </summary>
    Public Property PictureBox() As PictureBox
        Get
            Return PictureBox1
        End Get
        Set(value As PictureBox)
            PictureBox1 = value
        End Set
    End Property
#Region "Property Control"

#Region "Property Set Color"

    Public Property PrevColor() As Color
        Get
            Return m_PrevColor
        End Get
        Set(ByVal Value As Color)
            ' Only a changed value is stored. The summary grid is repainted only after load;
            ' before that, the value waits for a later SetPrevColor call.
            If Value <> m_PrevColor Then
                m_PrevColor = Value
                If bLoaded = True Then
                    SetPrevColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property NormalColor() As Color
        Get
            Return m_NormalColor
        End Get
        Set(ByVal Value As Color)
            ' Only stored here. The colour reaches the grid on the next SetAllColor call, which
            ' runs after a web service result or a DataIn message.
            If Value <> m_NormalColor Then
                m_NormalColor = Value
            End If
        End Set
    End Property

    Public Property FontHeaderColor() As Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal Value As Color)
            ' Only stored. DrawTableSummary and DrawTableDeal read it as the header text and
            ' polygon colour, so it takes effect on columns only if set before LoadControl.
            If m_FontHeaderColor <> Value Then
                m_FontHeaderColor = Value
            End If
        End Set
    End Property

    Public Property HeaderBgColor() As Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal Value As Color)
            ' This setter has no equality check, so after load every assignment recolours both
            ' header rows. No refresh is done here.
            m_HeaderBgColor = Value
            If bLoaded = True Then
                SetHeaderBgColor()
            End If
        End Set
    End Property

    Public Property SortHeaderBgColor() As Color
        Get
            Return m_SortColumnColor
        End Get
        Set(ByVal Value As Color)
            If m_SortColumnColor <> Value Then
                m_SortColumnColor = Value
                ' The summary grid gets the sort colour at once, even before load. The deal grid
                ' gets it only through SetSortHeaderBgColor after load.
                oGridSum.SortColor = Value
                If bLoaded = True Then
                    SetSortHeaderBgColor()
                End If
            End If
        End Set
    End Property

    Public Property BgColor() As Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal Value As Color)
            If Value <> m_BgColor Then
                m_BgColor = Value
                ' Applied at once whether or not the control is loaded, because it touches only
                ' the two picture boxes and not grid cells.
                SetBgcolor()
                PictureBox1.BackColor = Value
            End If
        End Set
    End Property

    Public Property GridColor() As Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal Value As Color)
            ' Applied only after load, since SetGridColor writes grid border properties and then
            ' PictureBox1 is repainted.
            If m_GridColor <> Value Then
                m_GridColor = Value
                If bLoaded = True Then
                    SetGridColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property ValueColor() As Color
        Get
            Return m_ValueColor
        End Get
        Set(ByVal Value As Color)
            If Value <> m_ValueColor Then
                m_ValueColor = Value
                If bLoaded = True Then
                    SetValueColor()
                End If
            End If
        End Set
    End Property

    Public Property VolumeColor() As Color
        Get
            Return m_VolumeColor
        End Get
        Set(ByVal Value As Color)
            If Value <> m_VolumeColor Then
                m_VolumeColor = Value
                If bLoaded = True Then
                    SetVolumeColor()
                End If
            End If
        End Set
    End Property

    Public Property DateTimeColor() As Color
        Get
            Return m_DateTimeColor
        End Get
        Set(ByVal Value As Color)
            If Value <> m_DateTimeColor Then
                m_DateTimeColor = Value
                If bLoaded = True Then
                    SetDateTimeColor()
                End If
            End If
        End Set
    End Property
#End Region

    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal Value As String)
            ' After load, a new font name also changes the measured minimum column width, so
            ' SetMinColumnWidth runs before the repaint.
            If Value <> m_FontName Then
                m_FontName = Value
                If bLoaded = True Then
                    SetFontName()
                    SetMinColumnWidth()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal Value As Integer)
            ' Same sequence as FontName: grid font, then minimum width measured with the new size,
            ' then repaint.
            If Value <> m_FontSize Then
                m_FontSize = Value
                If bLoaded = True Then
                    SetFontSize()
                    SetMinColumnWidth()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Turns borders on for both grids and uses the one grid colour for the outer and column
    ''' borders.
    ''' </summary>
    Private Sub SetGridColor()
        ' Set Grid
        oGridSum.Border = True
        oGridSum.BorderColor = m_GridColor
        oGridSum.ColumnBorderColor = m_GridColor

        oGridDeal.Border = True
        oGridDeal.BorderColor = m_GridColor
        oGridDeal.ColumnBorderColor = m_GridColor
    End Sub


    Private Sub SetBgcolor()
        ' Set Background Color
        PictureBox1.BackColor = m_BgColor
        PictureBox2.BackColor = m_BgColor


    End Sub

    ''' <summary>
    ''' Header cells are row 0 and columns are indexed 1 to Cols in both grids.
    ''' </summary>
    Private Sub SetFontHeaderColor()
        Dim c As Byte = 1
        Try
            For c = 1 To oGridSum.Cols
                oGridSum.BackColorMatrix(0, c) = m_FontHeaderColor
            Next
            For c = 1 To oGridDeal.Cols
                oGridDeal.BackColorMatrix(0, c) = m_FontHeaderColor
            Next

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontHeaderColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Row 0 of each grid takes the header background. It is called from the HeaderBgColor setter
    ''' and from DisplayNoData after the rows are cleared.
    ''' </summary>
    Private Sub SetHeaderBgColor()
        Dim c As Byte = 1
        Try
            For c = 1 To oGridSum.Cols
                oGridSum.BackColorMatrix(0, c) = m_HeaderBgColor
            Next c
            For c = 1 To oGridDeal.Cols
                oGridDeal.BackColorMatrix(0, c) = m_HeaderBgColor
            Next

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetHeaderBgColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Repaints both picture boxes, so every SetAllColor call also refreshes the screen.
    ''' </summary>
    Private Sub SetSortHeaderBgColor()
        Try

            oGridSum.SortColor = m_SortColumnColor
            PictureBox1.Refresh()

            oGridDeal.SortColor = m_SortColumnColor
            PictureBox2.Refresh()

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetSortHeaderBgColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The grids take only the font name. Label1 gets a bold Font built from the current name and
    ''' size.
    ''' </summary>
    Private Sub SetFontName()
        Dim oFont As System.Drawing.Font = New System.Drawing.Font(m_FontName, m_FontSize, FontStyle.Bold)
        oGridSum.FontName = m_FontName
        oGridDeal.FontName = m_FontName
        Label1.Font = oFont
    End Sub

    ''' <summary>
    ''' Mirrors SetFontName. The grids take only the size, and Label1 gets a fresh bold font.
    ''' </summary>
    Private Sub SetFontSize()
        Dim oFont As System.Drawing.Font = New System.Drawing.Font(m_FontName, m_FontSize, FontStyle.Bold)
        oGridSum.FontSize = m_FontSize
        oGridDeal.FontSize = m_FontSize
        Label1.Font = oFont

    End Sub

    ''' <summary>
    ''' Value is deal column 5 and summary column 3, and each row number comes from the stored item.
    ''' </summary>
    Private Sub SetValueColor()
        Dim oItem As clsItemDeal
        Dim oSum As clsItemSummary
        Try
            For Each oItem In oListOfItem.ListOfDeal
                oGridDeal.ForeColorMatrix(oItem.RowDeal, 5) = m_ValueColor
            Next
            'oGridSum
            For Each oSum In oListOfItem.ListOfSummary
                oGridSum.ForeColorMatrix(oSum.RowSummary, 3) = m_ValueColor
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetValueColor ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Volume is deal column 4 and summary column 2.
    ''' </summary>
    Private Sub SetVolumeColor()
        Dim oItem As clsItemDeal
        Dim oSummary As clsItemSummary
        Try
            For Each oItem In oListOfItem.ListOfDeal
                oGridDeal.ForeColorMatrix(oItem.RowDeal, 4) = m_VolumeColor
            Next
            For Each oSummary In oListOfItem.ListOfSummary
                oGridSum.ForeColorMatrix(oSummary.RowSummary, 2) = m_VolumeColor
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetVolumeColor ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only the deal grid has a Time column (6), so the summary grid is left alone.
    ''' </summary>
    Private Sub SetDateTimeColor()
        Dim oItem As clsItemDeal
        Try
            For Each oItem In oListOfItem.ListOfDeal
                oGridDeal.ForeColorMatrix(oItem.RowDeal, 6) = m_DateTimeColor
            Next

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetDateTimeColor ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Colours deal columns No, Symbol, Price and Status (1, 2, 3, 7) and summary column Symbol
    ''' (1). Volume, Value and Time are left to their own methods.
    ''' </summary>
    Private Sub SetNormalColor()
        Dim oItem As clsItemDeal
        Dim oSum As clsItemSummary
        Try
            For Each oItem In oListOfItem.ListOfDeal
                oGridDeal.ForeColorMatrix(oItem.RowDeal, 1) = m_NormalColor
                oGridDeal.ForeColorMatrix(oItem.RowDeal, 2) = m_NormalColor
                oGridDeal.ForeColorMatrix(oItem.RowDeal, 3) = m_NormalColor
                oGridDeal.ForeColorMatrix(oItem.RowDeal, 7) = m_NormalColor
            Next
            For Each oSum In oListOfItem.ListOfSummary
                oGridSum.ForeColorMatrix(oSum.RowSummary, 1) = m_NormalColor
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetNormalColor ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Called only from the PrevColor setter, and it works on the summary grid only.
    ''' </summary>
    Private Sub SetPrevColor()
        Dim ir As Integer
        Dim ic As Integer
        Try
            ' Starts at row 1 and recolours columns 1 and 2 only. Any exception is swallowed
            ' without raising SendErrorMsg.
            For ir = 1 To oGridSum.Rows
                For ic = 1 To 2
                    oGridSum.ForeColorMatrix(ir, ic) = m_PrevColor
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reapplies every per-cell colour after a grid repaint. SetSortHeaderBgColor goes last because
    ''' it also refreshes both picture boxes.
    ''' </summary>
    Private Sub SetAllColor()
        SetNormalColor()
        SetVolumeColor()
        SetValueColor()
        SetDateTimeColor()
        SetSortHeaderBgColor()
    End Sub


#End Region
    ' Set Property All AuthWebService
#Region "Methods Control"
    Private Sub wcBlockTrade_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' Guarded by bLoaded, so only the first successful call builds the grids. Fonts are set before
    ''' the tables are drawn, and the web request starts last. bLoaded becomes True before the reply
    ''' arrives. If a step throws, bLoaded stays False and a later call runs every step again.
    ''' </summary>
    Public Sub LoadControl()
        Try

            If Not bLoaded Then
                ' for Deallist
                SetFontName()
                SetFontSize()
                DrawTableSummary()
                DrawTableDeal()
                SetBgcolor()
                SetGridColor()
                GetWebservice()
                bLoaded = True

            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub wcBlockTrade LoadControl ", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' bGetWs allows only one request at a time. StartGetWs is raised before the asynchronous call,
    ''' and the reply comes back in ws_ReturnValueCompleted.
    ''' </summary>
    Private Sub GetWebservice()
        Try
            If bGetWs Then
                bGetWs = False
                RaiseEvent StartGetWs("", "TFEX")
                ws.ReturnValueAsync(m_KeyAuth, "0024", "")
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetWebservice ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The outer Try/Finally means bGetWs, bLoaded and LoadComplete are restored or raised even
    ''' when parsing or painting fails. The inner Catch reports the failure first.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Try
            Dim c As Integer
            Dim strResult As String
            Dim aStr As String()
            Try
                strResult = e.Result
                ' A reply that is empty or contains "WS_ERROR" anywhere replaces both grids with
                ' the "No Data" row.
                If strResult = "" OrElse InStr(strResult, "WS_ERROR") > 0 Then
                    DisplayNoData()
                Else


                    If strResult <> "" Then
                        ' Each pipe-separated part is stored by its index. For example, "A|B|C"
                        ' leads to SetValueToList(0,"A"), (1,"B") and (2,"C").
                        aStr = strResult.Split("|"c)

                        For c = 0 To UBound(aStr)
                            oListOfItem.SetValueToList(c, aStr(c))
                        Next


                        ' Both grids are filled from the item list first, so SetAllColor can then
                        ' recolour the rows that the items now record.
                        oListOfItem.PaintData(oGridDeal, oGridSum)


                        ' set Color
                        SetAllColor()
                        ' refresh picturebox
                        RefreshAllPictureBox()
                    End If
                End If

            Catch ex As Exception
                RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted ", ex.Message)
            End Try

        Finally
            bGetWs = True
            bLoaded = True
            RaiseEvent LoadComplete("", "TFEX")
        End Try

    End Sub
    ''' <summary>
    ''' Passed straight to the web service proxy, and it applies to requests made afterwards.
    ''' </summary>
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            If Not (ws Is Nothing) Then
                ws.Timeout = value
            End If

        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            If Not (ws Is Nothing) Then
                ws.MyKeepAlive = value
            End If


        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            If Not (ws Is Nothing) Then
                ws.SoapVersion = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion() As System.Version
        Set(ByVal value As System.Version)
            If Not (ws Is Nothing) Then
                ws.MyHttpVersion = value
            End If

        End Set
    End Property


    ''' <summary>
    ''' Typed Object, so the comparison with m_URL is late-bound. ws.Url is written only when the
    ''' value differs, and because m_URL starts as "", assigning "" leaves ws.Url untouched.
    ''' </summary>
    Public Property URL() As Object
        Set(value As Object)
            If m_URL <> value Then
                m_URL = value
                ws.Url = m_URL
            End If
        End Set
        Get
            Return m_URL
        End Get
    End Property

    ''' <summary>
    ''' Read by GetWebservice when the request is sent, so a change after LoadControl has no effect
    ''' in the shown code.
    ''' </summary>
    Public Property KeyAuth() As Object
        Get
            Return m_KeyAuth
        End Get
        Set(value As Object)
            m_KeyAuth = value
        End Set
    End Property
    ''' <summary>
    ''' Sets the proxy directly, without the Nothing check that the other SetMy* properties use.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As WebProxy

        Set(ByVal value As WebProxy)
            ws.Proxy = value
        End Set
    End Property
    ''' <summary>
    ''' Parses one realtime message and updates both grids. The message is dropped while a web
    ''' service request is pending, so live updates are not applied during the initial load.
    ''' </summary>
    Public Sub DataIn(ByVal strDataIn As String)
        Dim dblVolume As Double
        Dim dblValue As Decimal
        Dim iVolume As Integer
        Dim strMsgType As String
        Dim strPrice As String
        Dim strSymbol As String
        Dim oRealtime As clsItemDeal
        ' Message Type
        ' 3G 36
        Try
            If Not bGetWs Then
                Exit Sub
            End If
            oMsg.DataInMsg(strDataIn)
            strMsgType = oMsg.MsgType
            Select Case strMsgType
                ' Builds one deal item. Price, volume and multiplier go through ChkValue, so a
                ' non-numeric field becomes "0". The multiplier is the field at index
                ' GetFieldCount - 2; with 10 fields, that is index 8.
                Case "3G"
                    oRealtime = New clsItemDeal

                    With oRealtime
                        .PriceDeal = ChkValue(oMsg.GetValue(Message.TFEX_3G.BLKTRD_DEAL_PRICE))
                        .VolumeDeal = ChkValue(oMsg.GetValue(Message.TFEX_3G.BLKTRD_DEAL_VOLUME))
                        .TimeDeal = oMsg.GetValue(Message.TFEX_3G.BLKTRD_DEAL_TIME)
                        .SymbolDeal = oMsg.GetValue(Message.TFEX_3G.BLKTRD_DEAL_SYMBOL)
                        .Muliplier = ChkValue(oMsg.GetValue(oMsg.GetFieldCount - 2))
                        .ValueDeal = CalValueRealtime(.VolumeDeal, .PriceDeal, .Muliplier)
                        oListOfItem.Add_VoumeAndValue_RealTime(oRealtime, oGridDeal, oGridSum)

                    End With

                    ' change color
                    SetAllColor()
                    ' set refresh table
                    RefreshAllPictureBox()
                    oRealtime = Nothing
                ' Here iVolume holds the volume, dblValue the price, strPrice the time and
                ' dblVolume the multiplier. iVolume and dblValue are converted without ChkValue,
                ' so a non-numeric field throws and is reported through SendErrorMsg.
                Case "36"
                    iVolume = oMsg.GetValue(Message.TFEX_36.BLKTRD_DEAL_VOLUME)
                    dblValue = oMsg.GetValue(Message.TFEX_36.BLKTRD_DEAL_PRICE)
                    strPrice = oMsg.GetValue(Message.TFEX_36.BLKTRD_DEAL_TIME)
                    strSymbol = oMsg.GetValue(Message.TFEX_36.BLKTRD_DEAL_SYMBOL)
                    'Multiplier
                    dblVolume = ChkValue(oMsg.GetValue(oMsg.GetFieldCount - 2))
                    oListOfItem.Remove_VoumeAndValue_RealTime(strSymbol, iVolume, dblValue, strPrice, _
                                     oGridDeal, oGridSum, dblVolume)

                    ' change color
                    SetAllColor()
                    RefreshAllPictureBox()
            End Select

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DataIn ", ex.Message)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Binds the summary grid to PictureBox1 and adds three columns whose widths are percentages of
    ''' PictureBox1.Width at the moment of the call. The Symbol column sorts as text and the other
    ''' two as integers. The header row 0 is then made bold.
    ''' </summary>
    Private Sub DrawTableSummary()
        Dim c As Byte = 0
        Dim r As Single
        Dim f As Integer
        Try
            With oGridSum
                .PictureBox = PictureBox1
                .AutoScrollBar = True
                .CanSelectionRow = False
                .PolygonColor = m_FontHeaderColor
                .ColumnBorder3D = Border3DStyle.RaisedOuter

                '"Symbol", "Volume", "Value(M฿)"
                .AddColumn(arrSummaryColNames(0), Math.Round(arrSummaryColWidth(0) * PictureBox1.Width / 100), m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.MiddleCenter)
                .InitialEditColumn(arrSummaryColNames(0), Math.Round(arrSummaryColWidth(0) * PictureBox1.Width / 100), StockGridList.TypeColumnSort.SortText)

                For r = 1 To UBound(arrSummaryColNames)

                    .AddColumn(arrSummaryColNames(r), Math.Round(arrSummaryColWidth(r) * PictureBox1.Width / 100), m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.MiddleCenter)
                    .InitialEditColumn(arrSummaryColNames(r), Math.Round(arrSummaryColWidth(r) * PictureBox1.Width / 100), StockGridList.TypeColumnSort.SortInteger)
                Next

                For f = 1 To .Cols

                    .FontBoldMatrix(0, f) = True
                Next

                ' Set border
                .Border = True
            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawTableSummary ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Binds the deal grid to PictureBox2 and adds all seven columns with integer sorting. Widths
    ''' are computed from PictureBox1.Width.
    ''' </summary>
    Private Sub DrawTableDeal()
        Dim c As Byte = 0
        Dim r As Single
        Dim f As Integer
        Try
            With oGridDeal


                .PictureBox = PictureBox2
                .AutoScrollBar = True
                .CanSelectionRow = False
                .PolygonColor = m_FontHeaderColor
                .ColumnBorder3D = Border3DStyle.RaisedOuter
                'set col name and col width
                For r = 0 To UBound(arrDealColNames)


                    .AddColumn(arrDealColNames(r), Math.Round(arrDealColWidth(r) * PictureBox1.Width / 100), m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.MiddleCenter)
                    .InitialEditColumn(arrDealColNames(r), Math.Round(arrDealColWidth(r) * PictureBox1.Width / 100), StockGridList.TypeColumnSort.SortInteger)

                Next

                For f = 1 To .Cols

                    .FontBoldMatrix(0, f) = True
                Next
                ' Set border
                .Border = True
            End With

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawTableDeal ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' For each grid it clears the rows and the current sort column, resets the header colours, and
    ''' adds one row whose first cell is merged across all columns and shows strNoData. The mouse
    ''' handlers skip that row by comparing against strNoData. Errors show a message box and also
    ''' raise SendErrorMsg.
    ''' </summary>
    Private Sub DisplayNoData()
        Try
            With oGridSum
                .RemoveAllItem()
                If Not oGridSum.CurrentColumnSort Is Nothing Then
                    oGridSum.CurrentColumnSort = Nothing
                End If
                SetHeaderBgColor()
                .AddItem("")
                .MergeColumnMatrix(1, 1) = .Cols
                .TextMatrix(1, 1) = strNoData '"No Data"
                .TextAlignMatrix(1, 1) = StockGridList.TextAlign.MiddleCenter
                .Border = True
            End With
            ' refresh  
            PictureBox1.Refresh()
            '---------------------------------------------------------------
            With oGridDeal
                .RemoveAllItem()
                If Not oGridDeal.CurrentColumnSort Is Nothing Then
                    oGridDeal.CurrentColumnSort = Nothing
                End If
                SetHeaderBgColor()
                .AddItem("")
                .MergeColumnMatrix(1, 1) = .Cols
                .TextMatrix(1, 1) = strNoData '"No Data"
                .TextAlignMatrix(1, 1) = StockGridList.TextAlign.MiddleCenter
                .Border = True

            End With
            ' refresh  
            PictureBox2.Refresh()
        Catch ex As Exception
            MsgBox(ex.Message)
            RaiseEvent SendErrorMsg("Sub DisplayNoData ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the rows, the columns and the column names of the summary grid, so DrawTableSummary
    ''' must run again before the grid can show data.
    ''' </summary>
    Private Sub ClearGrid()
        Try
            With oGridSum
                .RemoveAllItem()
                .Columns.Clear()
                .ListColumnName.Clear()
            End With

            If Not oGridSum.CurrentColumnSort Is Nothing Then
                oGridSum.CurrentColumnSort = Nothing

            End If


            ' refresh 
            PictureBox1.Refresh()

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ClearGrid", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns "0" for an empty or non-numeric string and otherwise returns the input unchanged;
    ''' for example, "abc" gives "0" and "12" gives "12".
    ''' </summary>
    Private Function ChkVal(ByVal Value As String) As String
        If Value = "" OrElse Not IsNumeric(Value) Then
            Value = 0
        Else
            Value = Value
        End If
        Return Value
    End Function

    ''' <summary>
    ''' The previous Graphics is disposed before a new one is taken from PictureBox1's handle. Every
    ''' pass measures the same MinTextCol string, so the result is that string's width in the
    ''' current font, rounded.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Dim c As Byte = 7
        Dim i As Byte
        Dim iSize As SizeF
        If gDC IsNot Nothing Then gDC.Dispose()
        gDC = Graphics.FromHwnd(PictureBox1.Handle)
        Dim oFont As Font
        Try
            oFont = New Font(m_FontName, m_FontSize)
            For i = 1 To c
                iSize = gDC.MeasureString(MinTextCol, oFont)
                dblMinWidthCol = Math.Round(iSize.Width)
            Next
            oFont.Dispose()

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetMinColumnWidth", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Applies the same row and column to both grids, and a cell is redrawn through gDC only when
    ''' its colour actually changes.
    ''' </summary>
    Private Sub RefreshFontColor(ByVal row As Integer, ByVal column As Integer, ByVal FontColor As Color)
        Try
            If oGridSum.ForeColorMatrix(row, column) <> FontColor Then
                oGridSum.ForeColorMatrix(row, column) = FontColor
                oGridSum.DrawCell(row, column, gDC)

            End If

            If oGridDeal.ForeColorMatrix(row, column) <> FontColor Then
                oGridDeal.ForeColorMatrix(row, column) = FontColor
                oGridDeal.DrawCell(row, column, gDC)

            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub RefreshFontColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Works on the summary grid only, and redraws the cell only when its background changes.
    ''' </summary>
    Private Sub RefreshBgColor(ByVal row As Integer, ByVal column As Integer, ByVal BgColor As Color)
        Try
            If oGridSum.BackColorMatrix(row, column) <> BgColor Then
                oGridSum.BackColorMatrix(row, column) = BgColor
                oGridSum.DrawCell(row, column, gDC)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub RefreshBgColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' For example, with CompareValue 10, an input of 12 gives m_ColorUp, 8 gives m_ColorDown and
    ''' 10 gives m_ColorNoChg.
    ''' </summary>
    Private Function GetCompareColor(ByVal CompareValue As Double, ByVal InputValue As Double) As Color
        Try
            If (InputValue > CompareValue) Then
                Return m_ColorUp
            ElseIf InputValue < CompareValue Then
                Return m_ColorDown
            Else
                Return m_ColorNoChg
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetCompareColor", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the original string when IsNumeric accepts it, and otherwise returns "0". For
    ''' example, "12.5" gives "12.5" and "" gives "0". The Object result is converted by the
    ''' property it is assigned to.
    ''' </summary>
    Public Function ChkValue(strValue As String) As Object


        Dim strValueReturn As String = "0"
        Try
            If IsNumeric(strValue) Then
                Return strValue
            End If

        Catch ex As Exception
            Throw New Exception("Function ChkValue " & ex.Message)
        End Try

        Return strValueReturn

    End Function

    Private Sub RefreshAllPictureBox()
        Try
            PictureBox1.Refresh()
            PictureBox2.Refresh()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub RefreshAllPictureBox ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Forwards the wheel to the grid that was clicked last.
    ''' </summary>
    Private Sub wcBlockTrade_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel
        Try
            If Not CurrentGrid Is Nothing Then
                CurrentGrid.OnMouseWheel(sender, e)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("wcBlockTrade_MouseWheel ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Activated is raised before any hit test. A left click on the Symbol cell of a data row
    ''' raises Drag with the trimmed symbol and its colour. A right click on a data row raises
    ''' OpenWith with the symbol, and any other right click raises OpenWith(""). CurrentGrid is set
    ''' whatever was hit.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDown
        RaiseEvent Activated()

        Dim iRow As Integer
        Dim c As Byte
        Dim strSymbol As String
        PictureBox1.Focus()
        Try
            If bGetWs AndAlso Not oGridSum Is Nothing AndAlso oGridSum.OnMouseDown(e.X, e.Y) Then
                iRow = oGridSum.RowSel
                c = oGridSum.ColSel
                ' Row 0 is the header, and empty or "No Data" rows count as no selection.
                If iRow >= 1 AndAlso oGridSum.TextMatrix(iRow, 1) <> "" AndAlso oGridSum.TextMatrix(iRow, 1) <> strNoData Then
                    If e.Button = MouseButtons.Left AndAlso c = enumCol.SymbolSum Then
                        strSymbol = oGridSum.TextMatrix(iRow, 1)
                        RaiseEvent Drag(strSymbol.Trim, oGridSum.ForeColorMatrix(iRow, 1))
                    ElseIf e.Button = MouseButtons.Right Then
                        strSymbol = oGridSum.TextMatrix(iRow, 1)
                        RaiseEvent OpenWith(strSymbol.Trim)
                    End If
                Else
                    If e.Button = MouseButtons.Right Then
                        RaiseEvent OpenWith("")
                    End If
                End If
            Else
                If e.Button = MouseButtons.Right Then
                    RaiseEvent OpenWith("")
                End If
            End If
            CurrentGrid = oGridSum

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDown ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors PictureBox1_MouseDown for the deal grid, where the symbol sits in column 2.
    ''' </summary>
    Private Sub PictureBox2_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox2.MouseDown
        RaiseEvent Activated()

        Dim iRow As Integer
        Dim c As Byte
        Dim strSymbol As String

        PictureBox2.Focus()
        Try
            If bGetWs AndAlso Not oGridDeal Is Nothing AndAlso oGridDeal.OnMouseDown(e.X, e.Y) Then
                iRow = oGridDeal.RowSel
                c = oGridDeal.ColSel
                ' The Symbol text in column 2 decides whether the click landed on a real deal row.
                If iRow >= 1 AndAlso oGridDeal.TextMatrix(iRow, 2) <> "" AndAlso oGridDeal.TextMatrix(iRow, 2) <> strNoData Then
                    If e.Button = MouseButtons.Left AndAlso c = enumCol.SymbolDeal Then
                        strSymbol = oGridDeal.TextMatrix(iRow, 2)
                        RaiseEvent Drag(strSymbol.Trim, oGridDeal.ForeColorMatrix(iRow, 2))
                    ElseIf e.Button = MouseButtons.Right Then
                        strSymbol = oGridDeal.TextMatrix(iRow, 2)
                        RaiseEvent OpenWith(strSymbol.Trim)
                    End If
                Else
                    If e.Button = MouseButtons.Right Then
                        RaiseEvent OpenWith("")
                    End If
                End If
            Else
                If e.Button = MouseButtons.Right Then
                    RaiseEvent OpenWith("")
                End If
            End If

            CurrentGrid = oGridDeal
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox2_MouseDown ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Symbol column indexes: 1 in the summary grid and 2 in the deal grid, matching the column
    ''' name arrays.
    ''' </summary>
    Public Enum enumCol
        SymbolSum = 1
        SymbolDeal = 2
    End Enum

End Class
