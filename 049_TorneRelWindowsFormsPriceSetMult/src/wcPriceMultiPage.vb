' Renders a price page onto a PictureBox docked to fill the control, with a hidden flat
' autocomplete combo box and a balloon tooltip laid over it. The properties store display
' settings: colours, fonts, column styles, the symbol list and the market status. Most display
' setters act only when the value differs and bLoaded is True; they then call VisibleComboBox and
' the matching Set routines, and some call PictureBox1.Refresh. Web-service settings are
' write-only and copied to both the ws and load_ws clients so the two stay configured alike. The
' public events are declared here for hosts to subscribe to.
Imports TorneRel.Libraries.WebService.wsRef
Imports clsGridList
Imports System.Drawing.Drawing2D
Imports System.Threading
Imports System.Xml.XPath
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.EncryptCharacter.clsEncryptdecript

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class wcPriceMultiPage
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base class dispose even if disposing the component container
        ' throws.
        Try
            ' Components are released only on an explicit Dispose (disposing True), not from the
            ' finalizer path, and only if the designer created the container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ComboBox_Autocomplete = New System.Windows.Forms.ComboBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(759, 495)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'ComboBox_Autocomplete
        '
        Me.ComboBox_Autocomplete.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.ComboBox_Autocomplete.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.ComboBox_Autocomplete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboBox_Autocomplete.FormattingEnabled = True
        Me.ComboBox_Autocomplete.Location = New System.Drawing.Point(307, 243)
        Me.ComboBox_Autocomplete.Name = "ComboBox_Autocomplete"
        Me.ComboBox_Autocomplete.Size = New System.Drawing.Size(121, 21)
        Me.ComboBox_Autocomplete.TabIndex = 1
        Me.ComboBox_Autocomplete.Visible = False
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = False
        Me.ToolTip1.AutomaticDelay = 1000
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.BackColor = System.Drawing.Color.White
        Me.ToolTip1.ForeColor = System.Drawing.Color.DarkBlue
        Me.ToolTip1.InitialDelay = 100
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ReshowDelay = 100
        Me.ToolTip1.ShowAlways = True
        Me.ToolTip1.StripAmpersands = True
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip1.ToolTipTitle = "Info guide"
        Me.ToolTip1.UseAnimation = False
        Me.ToolTip1.UseFading = False
        '
        'wcPriceMultiPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ComboBox_Autocomplete)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "wcPriceMultiPage"
        Me.Size = New System.Drawing.Size(759, 495)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' WithEvents lets handler methods attach to these controls through Handles clauses;
    ''' reassigning a field moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ComboBox_Autocomplete As System.Windows.Forms.ComboBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

#Region "Properties"

#Region "Events"
    Public Event Activated As ActivatedEventHandler
    Public Event GetDateTimeServer As GetDateTimeServerEventHandler
    Public Event Drag As DragEventHandler
    Public Event StartGetWs As StartGetWsEventHandler
    Public Event SendAlertMsg As SendAlertMsgEventHandler
    Public Event ItemChange As ItemChangeEventHandler
    Public Event DoubleClickColumn As DoubleClickColumnEventHandler
    Public Event LoadComplete As LoadCompleteEventHandler
    Public Event SendErrorMsg As SendErrorMsgEventHandler
    Public Event OpenWith As OpenWithEventHandler
    Public Event MouseOverColumn As MouseOverColumnEventHandler
    Public Event MouseLeaveColumn As MouseLeaveColumnEventHandler
    Public Event OpenBidOffPVol As OpenBidOffPVolEventHandler
    Public Event SendBidOff As SendBidOffEventHandler
#End Region

#Region "Variables"

    ''' <summary>
    ''' Gate for the property setters: while False, setters only store their values, so a host can
    ''' set up the control without running the redraw routines on a control that has not loaded.
    ''' </summary>
    Public bLoaded As Boolean
    Private gDC As System.Drawing.Graphics
    Private bIsKeyDown As Boolean
    Private bIsMouseWheel As Boolean
    ''' <summary>
    ''' Set to True by the DisplayVolume setter just before SetDisplayVolume runs; it is public, so
    ''' other code can read or reset it.
    ''' </summary>
    Public FlagBoardlot As Boolean
    Private strCurMarketStatus As String
    Private strTimeOfServer As String
    Private Timer1 As System.Windows.Forms.Timer
    Private _checkDisplayFlag As Object
    Private oBBO As Object

    ''' <summary>
    ''' Its Url, Proxy, Timeout, MyKeepAlive, SoapVersion and MyHttpVersion are always assigned
    ''' together with load_ws's through the setters below.
    ''' </summary>
    Private WithEvents ws As New TorneRel.Libraries.WebService.wsRef.Service

    Private strDragSymbol As String
    Private strSymbolList As String
    Public nPageIndex As Integer

    Private strFontName As String
    Private intFontSize As Integer
    Private strAutoCompleteSymbolList As String
    Private strUrl As String
    Private strKeyAuth As String
    Private oHeaderBgColor As System.Drawing.Color
    Private oFontHeaderColor As System.Drawing.Color
    Private strMaxPOTime As String
    Private bDisplayPoTime As Boolean
    Private bFlashBidOffVol As Boolean

#Region "Color"

    Private oBgColor As System.Drawing.Color
    Private oCeilingColor As System.Drawing.Color
    Private oFloorColor As System.Drawing.Color
    Private oDateTimeColor As System.Drawing.Color
    Private oDownColor As System.Drawing.Color
    Private oUpColor As System.Drawing.Color
    Private oNoChgColor As System.Drawing.Color
    Private oFlashColor As System.Drawing.Color
    Private oGridColor As System.Drawing.Color
    Private oPoColor As System.Drawing.Color
    Private oValueColor As System.Drawing.Color
    Private oVolumeColor As System.Drawing.Color
    Private oNormalColor As System.Drawing.Color

    ''' <summary>
    ''' A change to this colour re-applies both the PO average and the PO volume/accumulated volume
    ''' background styles.
    ''' </summary>
    Private oPOBgColor As System.Drawing.Color

    Private m_BidOffVolUpColor As System.Drawing.Color
    Private m_BidOffVolDownColor As System.Drawing.Color

#End Region

#End Region

    ''' <summary>
    ''' Returns the stored List itself, so changes a caller makes to it are seen by this control.
    ''' </summary>
    Public Property ListOfDRxSymbols() As List(Of String)
        Get
            Return oListOfDRxSymbols
        End Get
        Set(ByVal value As List(Of String))
            oListOfDRxSymbols = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the module field mdlMain._dictSymbolSecnum, so a value set through one
    ''' instance is shared by every instance and by any code that uses that module field.
    ''' </summary>
    Public Property dictSymbolSecnum() As Dictionary(Of String, String)
        Get
            Return mdlMain._dictSymbolSecnum
        End Get
        Set(ByVal value As Dictionary(Of String, String))
            mdlMain._dictSymbolSecnum = value
        End Set
    End Property

    Public Property OrderBookStateCode() As String
        Get
            Return strOrderBookStateCode
        End Get
        Set(ByVal value As String)
            strOrderBookStateCode = value
        End Set
    End Property

    Public Property FlashBidOffVol() As Boolean
        Get
            Return bFlashBidOffVol
        End Get
        Set(ByVal value As Boolean)
            bFlashBidOffVol = value
        End Set
    End Property

    Public Property CurMarketStatus() As String
        Get
            ' In VB a string compared with Nothing by = is also True for "", so both null and
            ' empty become "" before trimming.
            If strCurMarketStatus = Nothing Then
                strCurMarketStatus = ""
            End If
            ' The getter normalises again, so the result is trimmed upper case even if the field
            ' was filled another way, e.g. " open " reads as "OPEN".
            Return strCurMarketStatus.Trim().ToUpper()
        End Get
        Set(ByVal value As String)
            ' The raw value is compared with the already normalised field, so " open" against a
            ' stored "OPEN" counts as a change and is stored again as "OPEN"; a Nothing value is
            ' stored as "".
            If strCurMarketStatus <> value Then
                strCurMarketStatus = If(value, "").Trim().ToUpper()
            End If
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

    Public Property DisplayPOVol() As Boolean
        Get
            Return bDisplayPOVol
        End Get
        Set(ByVal value As Boolean)
            bDisplayPOVol = value
        End Set
    End Property

    Public Property POVolAccVolStyle() As enumAccVolPoVol
        Get
            Return ePoVolAccVolStyle
        End Get
        Set(ByVal value As enumAccVolPoVol)
            ' A new style re-applies the PO display, the PO vol/acc vol style and its background,
            ' then calls Refresh so the PictureBox repaints at once rather than on a later paint.
            If ePoVolAccVolStyle <> value Then
                ePoVolAccVolStyle = value
                If bLoaded Then
                    VisibleComboBox()
                    SetDisplayPOPC()
                    SetPOVolAccVolStyle()
                    SetPOVolAccVolBgStyle()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property MaxPOTime() As String
        Get
            Return strMaxPOTime
        End Get
        Set(ByVal value As String)
            strMaxPOTime = value
        End Set
    End Property

    Public Property TimeServer() As String
        Get
            Return strTimeOfServer
        End Get
        Set(ByVal value As String)
            If strTimeOfServer <> value Then
                strTimeOfServer = value
            End If
        End Set
    End Property

    Public ReadOnly Property PictureBox() As System.Windows.Forms.PictureBox
        Get
            Return PictureBox1
        End Get
    End Property

    ''' <summary>
    ''' These setters have no getters; each value is pushed to both service clients in the same
    ''' call.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            ws.Proxy = value
            load_ws.Proxy = value
        End Set
    End Property

    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            ws.Timeout = value
            load_ws.Timeout = value
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            ws.MyKeepAlive = value
            load_ws.MyKeepAlive = value
        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            ws.SoapVersion = value
            load_ws.SoapVersion = value
        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion() As System.Version
        Set(ByVal value As System.Version)
            ws.MyHttpVersion = value
            load_ws.MyHttpVersion = value
        End Set
    End Property

    Public Property HeaderBgColor() As System.Drawing.Color
        Get
            Return oHeaderBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Unlike most colour setters, this one calls neither VisibleComboBox nor Refresh; only
            ' SetHeaderBgColor runs.
            If oHeaderBgColor <> value Then
                oHeaderBgColor = value
                If bLoaded Then
                    SetHeaderBgColor()
                End If
            End If
        End Set
    End Property

    Public Property FontHeaderColor() As System.Drawing.Color
        Get
            Return oFontHeaderColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oFontHeaderColor <> value Then
                oFontHeaderColor = value
                If bLoaded Then
                    SetFontHeaderColor()
                End If
            End If
        End Set
    End Property

    Public Property SymbolList() As String
        Get
            Return strSymbolList
        End Get
        Set(ByVal value As String)
            ' The list is stored on every assignment, even when it is unchanged.
            strSymbolList = value
            If bLoaded Then
                ' InStr returns 0 when ";" is absent, so once loaded a single entry becomes the
                ' drag symbol ("ABC" gives "ABC") and any list with a separator clears it
                ' ("ABC;XYZ" gives ""). An empty or Nothing list also gives 0 and is copied as it
                ' is. Before load, strDragSymbol is left untouched.
                If InStr(strSymbolList, ";") <= 0 Then
                    strDragSymbol = strSymbolList
                Else
                    strDragSymbol = ""
                End If
            End If
        End Set
    End Property

    Public Property BgLinkColor() As System.Drawing.Color
        Get
            Return oBgLinkColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            oBgLinkColor = value
        End Set
    End Property

    Public Property ToolTip() As Boolean
        Get
            Return bToolTip
        End Get
        Set(ByVal value As Boolean)
            bToolTip = value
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

    Public Property URL() As String
        Get
            Return strUrl
        End Get
        Set(ByVal value As String)
            ' Each assignment re-targets both clients, even when the URL is the same.
            strUrl = value
            ws.Url = strUrl
            load_ws.Url = strUrl
        End Set
    End Property

    Public Property DisplayVolume() As Boolean
        Get
            Return bDisplayVolume
        End Get
        Set(ByVal value As Boolean)
            If bDisplayVolume <> value Then
                bDisplayVolume = value
                If bLoaded Then
                    VisibleComboBox()
                    ' FlagBoardlot is raised before SetDisplayVolume runs.
                    FlagBoardlot = True
                    SetDisplayVolume()
                End If
            End If
        End Set
    End Property

    Public Property AutoCompleteSymbolList() As String
        Get
            Return strAutoCompleteSymbolList
        End Get
        Set(ByVal value As String)
            If strAutoCompleteSymbolList <> value Then
                strAutoCompleteSymbolList = value
                ' Unlike the AutoComplete setter, this one runs VisibleComboBox and
                ' initialAutoComplete even when bLoaded is False.
                VisibleComboBox()
                initialAutoComplete()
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
                If bLoaded Then
                    VisibleComboBox()
                    initialAutoComplete()
                End If
            End If
        End Set
    End Property

    Public Property ChgPChgStyle() As enumChgPChg
        Get
            Return eChgPChgStyle
        End Get
        Set(ByVal value As enumChgPChg)
            ' After the new style is applied, Refresh repaints the PictureBox.
            If eChgPChgStyle <> value Then
                eChgPChgStyle = value
                If bLoaded Then
                    VisibleComboBox()
                    SetChgPChgStyle()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property PoAvgStyle() As enumPoAvg
        Get
            Return ePoAvgStyle
        End Get
        Set(ByVal value As enumPoAvg)
            ' Mirrors POVolAccVolStyle: the PO display is set first, then the average style and
            ' its background, then a repaint.
            If ePoAvgStyle <> value Then
                ePoAvgStyle = value
                If bLoaded Then
                    VisibleComboBox()
                    SetDisplayPOPC()
                    SetPoAvgStyle()
                    SetPoAvgBgStyle()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return strFontName
        End Get
        Set(ByVal value As String)
            ' A font change runs SetFont, SetMinColumnWidth and ResizePictureBox in that order,
            ' then repaints.
            If strFontName <> value Then
                strFontName = value
                If bLoaded Then
                    VisibleComboBox()
                    SetFont()
                    SetMinColumnWidth()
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
            ' Same sequence as FontName, so a size change also recalculates column widths and
            ' resizes the PictureBox.
            If intFontSize <> value Then
                intFontSize = value
                If bLoaded Then
                    VisibleComboBox()
                    SetFont()
                    SetMinColumnWidth()
                    ResizePictureBox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property BidOffVolDownColor() As System.Drawing.Color
        Get
            Return m_BidOffVolDownColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Only stored; no routine or redraw runs here, even when bLoaded is True.
            If m_BidOffVolDownColor <> value Then
                m_BidOffVolDownColor = value
            End If
        End Set
    End Property

    Public Property BidOffVolUpColor() As System.Drawing.Color
        Get
            Return m_BidOffVolUpColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_BidOffVolUpColor <> value Then
                m_BidOffVolUpColor = value
            End If
        End Set
    End Property

    Public Property POBgColor() As System.Drawing.Color
        Get
            Return oPOBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' No VisibleComboBox call here, unlike BgColor and GridColor.
            If oPOBgColor <> value Then
                oPOBgColor = value
                If bLoaded Then
                    SetPoAvgBgStyle()
                    SetPOVolAccVolBgStyle()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property BgColor() As System.Drawing.Color
        Get
            Return oBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oBgColor <> value Then
                oBgColor = value
                If bLoaded Then
                    VisibleComboBox()
                    SetBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property ComboBox() As System.Windows.Forms.ComboBox
        Get
            Return ComboBox_Autocomplete
        End Get
        Set(ByVal value As System.Windows.Forms.ComboBox)
            ComboBox_Autocomplete = value
        End Set
    End Property

    Public Property GridColor() As System.Drawing.Color
        Get
            Return oGridColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Re-applies the grid colour and repaints immediately.
            If oGridColor <> value Then
                oGridColor = value
                If bLoaded Then
                    VisibleComboBox()
                    SetGridColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property PoColor() As System.Drawing.Color
        Get
            Return oPoColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' No Refresh is called, so whether the new colour shows at once depends on SetPoColor.
            If oPoColor <> value Then
                oPoColor = value
                If bLoaded Then
                    VisibleComboBox()
                    SetPoColor()
                End If
            End If
        End Set
    End Property

    Public Property CeilingColor() As System.Drawing.Color
        Get
            Return oCeilingColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' A ceiling colour change goes through SetFontColor, and no Refresh is called here.
            If oCeilingColor <> value Then
                oCeilingColor = value
                If bLoaded Then
                    VisibleComboBox()
                    SetFontColor()
                End If
            End If
        End Set
    End Property

#End Region

End Class
