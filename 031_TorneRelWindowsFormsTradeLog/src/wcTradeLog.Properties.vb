' Exposes the trade-log control's settings and forwards connection settings to its web-service
' client. Most visual setters store the value in a backing field, do nothing if it is unchanged,
' and touch the child controls only once bLoaded is True; before that they just record the value.
' After a loaded change, the setter calls the matching Set… helper and then refreshes PictureBox1,
' PictureBox2 or both, depending on which surface uses that setting. SymbolList is the one setter
' that starts a data fetch. SetIProxy, SetMyTimeOut, SetMyKeepAlive, SetMySoapVersion and
' SetMyHttpVersion write straight through to WebService.
Partial Public Class wcTradeLog
    Inherits System.Windows.Forms.UserControl

#Region "Controls"
#End Region

#Region "Variables"

#End Region

#Region "Addition Event"
#End Region

#Region "Declarations"

    ''' <summary>
    ''' Created as soon as the control is constructed, so the proxy and timeout setters can be used
    ''' before the control loads. WithEvents lets other parts of this partial class handle its
    ''' events through Handles clauses.
    ''' </summary>
    Private WithEvents WebService As New TorneRel.Libraries.WebService.wsRef.Service

#End Region

#Region "Properties"
    ''' <summary>
    ''' Only stores the mode; changing it does not redraw anything.
    ''' </summary>
    Public Property DisplayMode() As enumDisplayMode
        Get
            Return oDisplayMode
        End Get
        Set(ByVal value As enumDisplayMode)
            oDisplayMode = value
        End Set
    End Property

    ''' <summary>
    ''' Stored on mdlTradeLogs rather than in a field of this control, so reads and writes go
    ''' through that member.
    ''' </summary>
    Public Property ListOfInteratesRateCurrency() As List(Of String)
        Get
            Return mdlTradeLogs.oListOfInteratesRateCurrency
        End Get
        Set(ByVal value As List(Of String))
            mdlTradeLogs.oListOfInteratesRateCurrency = value
        End Set
    End Property

    Public Property BgTextBoxColor() As System.Drawing.Color
        Get
            Return m_BgTextBoxColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' The equality guard skips the helper call and the repaint when the same color is
            ' assigned again.
            If m_BgTextBoxColor <> value Then
                m_BgTextBoxColor = value
                If bLoaded Then
                    SetBgTextBoxColor()
                End If
            End If
        End Set
    End Property

    Public Property FontTextBoxColor() As System.Drawing.Color
        Get
            Return m_FontTextBoxColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_FontTextBoxColor <> value Then
                m_FontTextBoxColor = value
                If bLoaded Then
                    SetFontTextBoxColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only stores the flag, with no repaint, so the new value shows up only when the control next
    ''' draws.
    ''' </summary>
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

    ''' <summary>
    ''' Stored as raw text with no checks. SymbolList clears this value and StartTime when the
    ''' symbol changes.
    ''' </summary>
    Public Property EndTime() As String
        Get
            Return m_EndTime
        End Get
        Set(ByVal value As String)
            m_EndTime = value
        End Set
    End Property

    Public Property StartTime() As String
        Get
            Return m_StartTime
        End Get
        Set(ByVal value As String)
            m_StartTime = value
        End Set
    End Property

    ''' <summary>
    ''' Returns PictureBox1 only when ActivePicturebox holds exactly "PictureBox1"; for any other
    ''' value it returns PictureBox2.
    ''' </summary>
    Public ReadOnly Property PictureBox() As System.Windows.Forms.PictureBox
        Get
            If ActivePicturebox = "PictureBox1" Then
                Return PictureBox1
            End If
            Return PictureBox2
        End Get
    End Property

    Public Property BgColor() As System.Drawing.Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' The background affects both drawing surfaces, so once loaded both are repainted.
            If m_BgColor <> value Then
                m_BgColor = value
                If bLoaded Then
                    SetBgColor()
                    PictureBox1.Refresh()
                    PictureBox2.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns or replaces the combo box reference itself. Assigning a different ComboBox changes
    ''' which control later code such as SymbolList writes its text into.
    ''' </summary>
    Public Property ComboBox() As System.Windows.Forms.ComboBox
        Get
            Return ComboBox_AutoComplete
        End Get
        Set(ByVal value As System.Windows.Forms.ComboBox)
            ComboBox_AutoComplete = value
        End Set
    End Property

    Public Property AutoComplete() As Boolean
        Get
            Return m_AutoComplete
        End Get
        Set(ByVal value As Boolean)
            ' Rebuilds the auto-complete setup only after load. Before that, only the flag is
            ' kept.
            If m_AutoComplete <> value Then
                m_AutoComplete = value
                If bLoaded Then
                    InitialAutoComplete()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other connection setters, this assigns the proxy without a Nothing check on
    ''' WebService.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            WebService.Proxy = value
        End Set
    End Property

    ''' <summary>
    ''' Each of these write-only setters passes its value straight to the web-service client and
    ''' skips the call if the client reference is Nothing.
    ''' </summary>
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            If WebService IsNot Nothing Then
                WebService.Timeout = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            If WebService IsNot Nothing Then
                WebService.MyKeepAlive = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            If WebService IsNot Nothing Then
                WebService.SoapVersion = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion() As System.Version
        Set(ByVal value As System.Version)
            If WebService IsNot Nothing Then
                WebService.MyHttpVersion = value
            End If
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            ' The steps run in order: the font is applied first, then the column text and minimum
            ' widths are recomputed, then both picture boxes are resized before they repaint. This
            ' way the layout is measured with the new font.
            If m_FontName <> value Then
                m_FontName = value
                If bLoaded Then
                    SetFontName()
                    SetArrTextColumn()
                    SetMinColumnWidth()
                    ReSizePicturebox1()
                    ResizePictureBox2()
                    PictureBox1.Refresh()
                    PictureBox2.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            ' Runs the same sequence as FontName, because a size change also changes text
            ' measurements and therefore column widths and picture box sizes.
            If m_FontSize <> value Then
                m_FontSize = value
                If bLoaded Then
                    SetFontSize()
                    SetArrTextColumn()
                    SetMinColumnWidth()
                    ReSizePicturebox1()
                    ResizePictureBox2()
                    PictureBox1.Refresh()
                    PictureBox2.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FloorColor() As System.Drawing.Color
        Get
            Return m_FloorColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Floor and ceiling colors both go through SetFontColor(-1), so changing either one
            ' reapplies that shared routine. Only PictureBox2 is repainted.
            If m_FloorColor <> value Then
                m_FloorColor = value
                If bLoaded Then
                    SetFontColor(-1)
                    PictureBox2.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property CeilingColor() As System.Drawing.Color
        Get
            Return m_CeilingColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_CeilingColor <> value Then
                m_CeilingColor = value
                If bLoaded Then
                    SetFontColor(-1)
                    PictureBox2.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property NoChgColor() As System.Drawing.Color
        Get
            Return m_NoChgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Up, down and no-change colors each have their own helper and repaint only
            ' PictureBox2.
            If m_NoChgColor <> value Then
                m_NoChgColor = value
                If bLoaded Then
                    SetNoChgColor()
                    PictureBox2.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property DownColor() As System.Drawing.Color
        Get
            Return m_DownColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_DownColor <> value Then
                m_DownColor = value
                If bLoaded Then
                    SetDownColor()
                    PictureBox2.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property UpColor() As System.Drawing.Color
        Get
            Return m_UpColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_UpColor <> value Then
                m_UpColor = value
                If bLoaded Then
                    SetUpColor()
                    PictureBox2.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property VolumeColor() As System.Drawing.Color
        Get
            Return m_VolumeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Calls SetVolumeColor with -1, in the same style as SetFontColor, then repaints
            ' PictureBox2.
            If m_VolumeColor <> value Then
                m_VolumeColor = value
                If bLoaded Then
                    SetVolumeColor(-1)
                    PictureBox2.Refresh()
                End If
            End If
            m_VolumeColor = value
        End Set
    End Property

    Public Property DateTimeColor() As System.Drawing.Color
        Get
            Return m_DateTimeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_DateTimeColor <> value Then
                m_DateTimeColor = value
                If bLoaded Then
                    SetDateTimeColor(-1)
                    PictureBox2.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Normal color repaints only PictureBox1, while the sub-header, header-font, buy, sell and
    ''' grid colors below repaint both surfaces.
    ''' </summary>
    Public Property Normalcolor() As System.Drawing.Color
        Get
            Return m_NormalColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_NormalColor <> value Then
                m_NormalColor = value
                If bLoaded Then
                    SetNormalColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property SubHeaderBgColor() As System.Drawing.Color
        Get
            Return m_SubHeaderBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_SubHeaderBgColor <> value Then
                m_SubHeaderBgColor = value
                If bLoaded Then
                    SetSubHeaderBgColor()
                    PictureBox1.Refresh()
                    PictureBox2.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FontHeaderColor() As System.Drawing.Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_FontHeaderColor <> value Then
                m_FontHeaderColor = value
                If bLoaded Then
                    SetFontHeaderColor()
                    PictureBox1.Refresh()
                    PictureBox2.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property SellColor() As System.Drawing.Color
        Get
            Return m_SellColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_SellColor <> value Then
                m_SellColor = value
                If bLoaded Then
                    SetSellColor(-1)
                    PictureBox1.Refresh()
                    PictureBox2.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property BuyColor() As System.Drawing.Color
        Get
            Return m_BuyColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_BuyColor <> value Then
                m_BuyColor = value
                If bLoaded Then
                    SetBuyColor(-1)
                    PictureBox1.Refresh()
                    PictureBox2.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property GridColor() As System.Drawing.Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_GridColor <> value Then
                m_GridColor = value
                If bLoaded Then
                    SetGridColor()
                    PictureBox1.Refresh()
                    PictureBox2.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Header background changes repaint only PictureBox1.
    ''' </summary>
    Public Property HeaderBgColor() As System.Drawing.Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_HeaderBgColor <> value Then
                m_HeaderBgColor = value
                If bLoaded Then
                    SetHeaderBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Assigns WebService.Url on every set, even when the value is unchanged, so the client's
    ''' endpoint always matches m_URL.
    ''' </summary>
    Public Property Url() As String
        Get
            Return m_URL
        End Get
        Set(ByVal value As String)
            m_URL = value
            WebService.Url = m_URL
        End Set
    End Property

    ''' <summary>
    ''' Only stores the key; no request is made here.
    ''' </summary>
    Public Property KeyAuth() As String
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal value As String)
            If m_KeyAuth <> value Then
                m_KeyAuth = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only stores the type. SymbolList's reload calls SetTradeLogType separately.
    ''' </summary>
    Public Property TradeLogType() As enumTradeLogType
        Get
            Return m_TradelogType
        End Get
        Set(ByVal value As enumTradeLogType)
            If m_TradelogType <> value Then
                m_TradelogType = value
            End If
        End Set
    End Property

    Public Property SymbolList() As String
        Get
            Return m_SymbolList
        End Get
        Set(ByVal value As String)
            ' A new symbol triggers a reload only when CheckInAutoComplete accepts it and the
            ' control has loaded. Otherwise only m_SymbolList changes and the display keeps its
            ' old data.
            If m_SymbolList <> value Then
                m_SymbolList = value
                If CheckInAutoComplete(m_SymbolList) AndAlso bLoaded Then
                    ' The combo text is updated first, then the trade-log type is set. Both times
                    ' are cleared before SetStartTime runs so it starts from empty values, and
                    ' GetWebService is called last, after that state is in place.
                    ComboBox_AutoComplete.Text = m_SymbolList
                    SetTradeLogType()
                    m_StartTime = ""
                    m_EndTime = ""
                    SetStartTime()
                    GetWebService()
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
                ' The AndAlso chain tests bLoaded and a non-Nothing ActiveSymbol before reading
                ' .Symbols.Count. When there are no symbols, only the flag is kept and nothing is
                ' repainted.
                With oListOfSymbol.ActiveSymbol
                    If bLoaded AndAlso oListOfSymbol.ActiveSymbol IsNot Nothing AndAlso .Symbols.Count <> 0 Then
                        ' Repaints the volume data of the active symbol and then refreshes
                        ' PictureBox2 to show it.
                        .PainDataVolume()
                        PictureBox2.Refresh()
                    End If
                End With
            End If
        End Set
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Public so callers can reapply the stored color. An exception is not thrown to the caller; it
    ''' is reported through SendErrorMsg with the method signature and the message joined to
    ''' GetErrorLineNumber's result.
    ''' </summary>
    Public Sub SetFontTextBoxColor()
        Try
            txtSearchPage.ForeColor = m_FontTextBoxColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Handles errors the same way as SetFontTextBoxColor, applying m_BgTextBoxColor to
    ''' txtSearchPage.
    ''' </summary>
    Public Sub SetBgTextBoxColor()
        Try
            txtSearchPage.BackColor = m_BgTextBoxColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

End Class
