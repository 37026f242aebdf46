' Partial class of a Windows Forms user control that shows ranking boards on one docked picture
' box, with a timer that ticks every 300 ms and a balloon tooltip that starts inactive. Fields
' hold a model object per board, two web service references, display colours and fonts, and
' exclusion and filter flags. Most properties only store their value. The exclusion setters and
' the FilterAvgValue5 setter call GetWebservice, but only after bLoaded is True. FilterAvgValue5
' keeps one flag per ranking type and uses m_RankingType to choose which flag it reads or writes,
' so set the ranking type before touching the filter.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.EncryptCharacter
Imports TorneRel.Libraries.BroadcastMsg

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class wcRanking
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components is Nothing until InitializeComponent has run, so this check stops a null call
        ' when the control is disposed before it was built; disposing the container also releases
        ' Timer1 and ToolTip1, which were created inside it.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs whether or not disposing is True, so the control's own handle and
        ' child controls are always released.
        MyBase.Dispose(disposing)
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
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(839, 600)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 300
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
        'wcRanking
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "wcRanking"
        Me.Size = New System.Drawing.Size(839, 600)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Docked with Fill, so the picture box covers the whole control and receives all painting and
    ''' mouse input; the read-only PictureBox property hands it to callers.
    ''' </summary>
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Enabled is set to True in InitializeComponent, so the timer ticks every 300 ms from the
    ''' moment the control is built, even before bLoaded is set.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    ''' <summary>
    ''' Created with Active set to False, so nothing shows until code turns it on; the ToolTip
    ''' property below only records bToolTip and does not change Active.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

#Region "Members"
    ''' <summary>
    ''' Gate for the property setters: while False, setting an Exclude property or FilterAvgValue5
    ''' only stores the value and makes no GetWebservice call, so properties set during construction
    ''' cause no request.
    ''' </summary>
    Private bLoaded As Boolean
    Public oList As clsList
    ''' <summary>
    ''' Several boards share the clsMainboard type but each keeps its own instance, so the data for
    ''' one board does not overwrite another's.
    ''' </summary>
    Dim oMainboard As clsMainboard
    Dim oForeign As clsMainboard
    Dim oMAI As clsMainboard
    Dim oImpact As clsImpact
    Dim oDerivative As clsMainboard
    Dim oDR As clsMainboard
    Dim oETF As clsMainboard
    Dim oPO As clsPO
    Dim oMsg As TorneRel.Libraries.BroadcastMsg.Message
    Dim gDC As Graphics
    ''' <summary>
    ''' Declared WithEvents so that its events can be handled with Handles clauses in this class.
    ''' </summary>
    Public WithEvents oGridList As clsGridList.clsGridList
    ''' <summary>
    ''' Two separate service instances, each declared WithEvents, so the handler for an ordinary
    ''' request and the handler for a historical-day request can be told apart by the instance that
    ''' raised the event.
    ''' </summary>
    Private WithEvents ws As wsRef.Service
    Private WithEvents wsGetHistoricalDay As wsRef.Service

    ''' <summary>
    ''' Together with bLoaded, this decides whether a change to ChgPChgImpactStyle is applied and
    ''' redrawn straight away.
    ''' </summary>
    Public FlagGetWS As Boolean
    Dim FlagSorting As Boolean
    Dim FlagGetWSComplete As Boolean
    Dim arrMinWidthColumn() As Long
    Dim arrTextColumn() As String
    Private FlagNewObj As Boolean

    ''' <summary>
    ''' One last-value string per board type, so each board keeps its own value instead of sharing
    ''' one.
    ''' </summary>
    Private gLastValue As String
    Private gLastValue_Foreign As String
    Private gLastValue_MAI As String
    Private gLastValue_Option As String
    Private gLastValue_SingleStk As String
    Private gLastValue_Derivative As String
    Dim RankingGroup As Byte

    Public FlagBoardlot As Boolean

    Public FlagStartForeign As Boolean
    Public FlagStartMAI As Boolean
    Public FlagStartDerivative As Boolean
    Public FlagStartDR As Boolean
    Private gLastValue_DR As String

    Public FlagStartETF As Boolean
    Private gLastValue_ETF As String

    Public FlagStartTFEXOption As Boolean
    Private strForeign() As String
    ''' <summary>
    ''' Keyed by a string and holding Single values; it is public, so callers can fill it directly.
    ''' </summary>
    Public dictIPO As Dictionary(Of String, Single)

    Public oListATOATC As clsListATOATC

    Private strTimeOfServer As String
    Public ListOfTFEXInterest As List(Of String)

    Private strTFEXInterestFormat As String
    Private bytColPO As Byte

    Public bPermissionAuthen As Boolean

    Private bAllowGetHistorical As Boolean
    ''' <summary>
    ''' Used with IndexListOfHistoricalDay as a list and a cursor into it; a maintainer must keep
    ''' the index within the list's bounds.
    ''' </summary>
    Public ListOfHistoricalDay As List(Of String)
    Public IndexListOfHistoricalDay As Integer
    Private bGetHistoricalProcess As Boolean
    Private FlagGetWsHistoricalDay As Boolean
    Public bIsStanddardTemplate As Boolean
#End Region

#Region "Event"
    Public Event Activated As ActivatedEventHandler
    Public Event Drag As DragEventHandler
    Public Event Active As ActiveEventHandler

    Public Event DoubleClickColumn As DoubleClickColumnEventHandler
    Public Event SendErrorMsg As SendErrorMsgEventHandler
    Public Event StartGetWs As StartGetWsEventHandler
    Public Event LoadComplete As LoadCompleteEventHandler
    Public Event OpenWith As OpenWithEventHandler
    Public Event MouseOverColumn As MouseOverColumnEventHandler
    Public Event MouseLeaveColumn As MouseLeaveColumnEventHandler
    Public Event EnableLoading As EnableLoadingEventHandler
    Public Event DisableLoading As DisableLoadingEventHandler
    Public Event GetDateTimeServer As GetDateTimeServerEventHandler

#End Region


#Region "Browse Properties"
    Dim Width1 As Double
    Dim Width2 As Double
    Dim WidthPO As Double
    Dim m_ColorUp As Color
    Dim m_ColorDown As Color
    Dim m_ColorNoChg As Color
    Dim m_NormalColor As Color
    Dim m_FloorColor As Color
    Dim m_CeilingColor As Color
    Dim m_KeyAuth As String
    Dim m_HeaderBgColor As Color
    Dim m_SortColumnColor As Color
    Dim m_FontHeaderColor As Color
    Dim m_FontSize As Integer
    Dim m_FontName As String
    Dim m_URL As String


    Dim m_BgColor As Color
    Dim m_GridColor As Color
    Dim m_VolumeColor As Color
    Dim m_ValueColor As Color
    Dim m_PrevColor As Color
    Dim m_DateTimeColor As Color

    Dim m_Flash As Boolean

    ''' <summary>
    ''' Selects which per-type filter flag FilterAvgValue5 reads and writes, so changing it changes
    ''' what that property returns.
    ''' </summary>
    Dim m_RankingType As enumRankingType
    Public SymbolTfexFuture As Dictionary(Of String, String)
    Public SymbolTfexSingleStk As Dictionary(Of String, String)
    Public SymbolTfexOptionList As List(Of String)

    Private m_DisplayVolume As Boolean
    Private m_FilterAvgValue5 As Boolean

    ''' <summary>
    ''' One filter flag per ranking type; a ranking type that has no case in FilterAvgValue5 has no
    ''' flag of its own here.
    ''' </summary>
    Private m_FilterAvgValue5_MainboardGainer As Boolean
    Private m_FilterAvgValue5_MainboardLoser As Boolean
    Private m_FilterAvgValue5_ForeignGainer As Boolean
    Private m_FilterAvgValue5_ForeignLoser As Boolean
    Private m_FilterAvgValue5_MAIGainer As Boolean
    Private m_FilterAvgValue5_MAILoser As Boolean

    Private m_PermissionMode As enumPermissionMode

    Private m_FilterAvgValue5_DWGainer As Boolean
    Private m_FilterAvgValue5_DWLoser As Boolean
    Private m_FilterAvgValue5_DWValue As Boolean
    Private m_FilterAvgValue5_DWVolume As Boolean
    Private m_FilterAvgValue5_DRGainer As Boolean
    Private m_FilterAvgValue5_DRLoser As Boolean
    Private m_FilterAvgValue5_DRValue As Boolean
    Private m_FilterAvgValue5_DRVolume As Boolean
    Private m_FilterAvgValue5_ETFGainer As Boolean
    Private m_FilterAvgValue5_ETFLoser As Boolean
    Private m_FilterAvgValue5_ETFValue As Boolean
    Private m_FilterAvgValue5_ETFVolume As Boolean
    Private bToolTip As Boolean

    Private eChgPChgImpactStyle As enumChgPChgStyle
    Private m_DisplayPOVol As Boolean
    Private bExcludeW As Boolean
    Public arrListOfSymbolW As List(Of String)

    Private bExcludeDW As Boolean
    Private arrDerivativeWarrantSymbols As List(Of String)

    Public arrListOfSymbolDR As List(Of String)

    Private bExcludeETF As Boolean
    Private bExclude2L_ETF As Boolean
    Private bExclude1R_ETF As Boolean
    Private bExclude2R_ETF As Boolean
    Public arrListOfSymbolETF As List(Of String)
    Public arrListOfSymbol2L_ETF As List(Of String)
    Public arrListOfSymbol1R_ETF As List(Of String)
    Public arrListOfSymbol2R_ETF As List(Of String)

    Private bgWorker As BackgroundWorker
    Private oEncryptDecrypt As EncryptCharacter
    ''' <summary>
    ''' Both counters are Byte, so each holds values from 0 to 255 only.
    ''' </summary>
    Dim GetWS_Count As Byte
    Dim GetWSHistorical_Count As Byte
#End Region

    ''' <summary>
    ''' Stores the flag only; unlike the exclusion properties, it makes no GetWebservice call.
    ''' </summary>
    Public Property AllowGetHistorical() As Boolean
        Get
            Return bAllowGetHistorical
        End Get
        Set(ByVal value As Boolean)
            bAllowGetHistorical = value
        End Set
    End Property

    ''' <summary>
    ''' Once the control is loaded, every assignment calls GetWebservice, even when the new value
    ''' equals the old one; ExcludeDW is the only exclusion setter that compares the values first.
    ''' </summary>
    Public Property ExcludeW() As Boolean
        Get
            Return bExcludeW
        End Get
        Set(ByVal value As Boolean)
            bExcludeW = value
            If bLoaded Then
                GetWebservice()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as ExcludeW: store the value, then call GetWebservice if bLoaded is True, with
    ''' no check for an unchanged value.
    ''' </summary>
    Public Property ExcludeETF() As Boolean
        Get
            Return bExcludeETF
        End Get
        Set(ByVal value As Boolean)
            bExcludeETF = value
            If bLoaded Then
                GetWebservice()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same store-then-call pattern as the other ETF exclusion properties, so setting all four in a
    ''' row after loading makes four GetWebservice calls.
    ''' </summary>
    Public Property Exclude1R_ETF() As Boolean
        Get
            Return bExclude1R_ETF
        End Get
        Set(ByVal value As Boolean)
            bExclude1R_ETF = value
            If bLoaded Then
                GetWebservice()
            End If
        End Set
    End Property

    Public Property Exclude2R_ETF() As Boolean
        Get
            Return bExclude2R_ETF
        End Get
        Set(ByVal value As Boolean)
            bExclude2R_ETF = value
            If bLoaded Then
                GetWebservice()
            End If
        End Set
    End Property

    Public Property Exclude2L_ETF() As Boolean
        Get
            Return bExclude2L_ETF
        End Get
        Set(ByVal value As Boolean)
            bExclude2L_ETF = value
            If bLoaded Then
                GetWebservice()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Compares before storing, so assigning the current value neither changes state nor calls
    ''' GetWebservice.
    ''' </summary>
    Public Property ExcludeDW() As Boolean
        Get
            Return bExcludeDW
        End Get
        Set(ByVal value As Boolean)
            If bExcludeDW <> value Then
                bExcludeDW = value
                If bLoaded Then
                    GetWebservice()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stores the list reference as given, so changes the caller later makes to the same list are
    ''' seen here; assigning it makes no GetWebservice call.
    ''' </summary>
    Public Property DerivativeWarrantSymbols() As List(Of String)
        Get
            Return arrDerivativeWarrantSymbols
        End Get
        Set(ByVal value As List(Of String))
            arrDerivativeWarrantSymbols = value
        End Set
    End Property

    ''' <summary>
    ''' Records the preference only; ToolTip1.Active is not touched by this setter.
    ''' </summary>
    Public Property ToolTip() As Boolean
        Get
            Return bToolTip
        End Get
        Set(ByVal value As Boolean)
            bToolTip = value
        End Set
    End Property

    ''' <summary>
    ''' Acts only on a real change. SetChgPChgImpactStyle and the repaint run only when the control
    ''' is loaded and FlagGetWS is True; otherwise the new style is just stored.
    ''' </summary>
    Public Property ChgPChgImpactStyle() As enumChgPChgStyle
        Get
            Return eChgPChgImpactStyle
        End Get
        Set(ByVal value As enumChgPChgStyle)
            If eChgPChgImpactStyle <> value Then
                eChgPChgImpactStyle = value
                If bLoaded AndAlso FlagGetWS Then
                    SetChgPChgImpactStyle()
                    ' Refresh repaints the picture box at once rather than waiting for a queued
                    ' paint, so the new style shows before the setter returns.
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property DisplayPOVol() As Boolean
        Get
            Return m_DisplayPOVol
        End Get
        Set(ByVal value As Boolean)
            m_DisplayPOVol = value
        End Set
    End Property

    ''' <summary>
    ''' The comparison only skips a store of an equal string; no other action follows a change.
    ''' </summary>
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

    ''' <summary>
    ''' Plain store; the property name is spelled PermisionMode, and callers must use that spelling.
    ''' </summary>
    Public Property PermisionMode() As enumPermissionMode
        Get
            Return m_PermissionMode
        End Get
        Set(ByVal value As enumPermissionMode)
            m_PermissionMode = value
        End Set
    End Property

    ''' <summary>
    ''' Copies the current ranking type's flag into m_FilterAvgValue5 and returns it; for a ranking
    ''' type with no case here, the value cached by the last access is returned unchanged.
    ''' </summary>
    Public Property FilterAvgValue5() As Boolean
        Get
            Select Case m_RankingType
                Case enumRankingType.MainboardGainer
                    m_FilterAvgValue5 = m_FilterAvgValue5_MainboardGainer
                Case enumRankingType.MainboardLoser
                    m_FilterAvgValue5 = m_FilterAvgValue5_MainboardLoser
                Case enumRankingType.ForeignGainer
                    m_FilterAvgValue5 = m_FilterAvgValue5_ForeignGainer
                Case enumRankingType.ForeignLoser
                    m_FilterAvgValue5 = m_FilterAvgValue5_ForeignLoser
                Case enumRankingType.MAIGainer
                    m_FilterAvgValue5 = m_FilterAvgValue5_MAIGainer
                Case enumRankingType.MAILoser
                    m_FilterAvgValue5 = m_FilterAvgValue5_MAILoser
                Case enumRankingType.DerivativeGainer
                    m_FilterAvgValue5 = m_FilterAvgValue5_DWGainer
                Case enumRankingType.DerivativeLoser
                    m_FilterAvgValue5 = m_FilterAvgValue5_DWLoser
                Case enumRankingType.DerivativeValue
                    m_FilterAvgValue5 = m_FilterAvgValue5_DWValue
                Case enumRankingType.DerivativeVolume
                    m_FilterAvgValue5 = m_FilterAvgValue5_DWVolume
                Case enumRankingType.DRGainer
                    m_FilterAvgValue5 = m_FilterAvgValue5_DRGainer
                Case enumRankingType.DRLoser
                    m_FilterAvgValue5 = m_FilterAvgValue5_DRLoser
                Case enumRankingType.DRValue
                    m_FilterAvgValue5 = m_FilterAvgValue5_DRValue
                Case enumRankingType.DRVolume
                    m_FilterAvgValue5 = m_FilterAvgValue5_DRVolume
                Case enumRankingType.ETFVolume
                    m_FilterAvgValue5 = m_FilterAvgValue5_ETFVolume
                Case enumRankingType.ETFValue
                    m_FilterAvgValue5 = m_FilterAvgValue5_ETFValue
                Case enumRankingType.ETFGainer
                    m_FilterAvgValue5 = m_FilterAvgValue5_ETFGainer
                Case enumRankingType.ETFLoser
                    m_FilterAvgValue5 = m_FilterAvgValue5_ETFLoser
            End Select
            Return m_FilterAvgValue5
        End Get
        Set(ByVal value As Boolean)
            ' Refreshes the cache the same way the getter does, so the comparison below is made
            ' against the flag of the current ranking type and not against a value left over from
            ' an earlier type.
            Select Case m_RankingType
                Case enumRankingType.MainboardGainer
                    m_FilterAvgValue5 = m_FilterAvgValue5_MainboardGainer
                Case enumRankingType.MainboardLoser
                    m_FilterAvgValue5 = m_FilterAvgValue5_MainboardLoser
                Case enumRankingType.ForeignGainer
                    m_FilterAvgValue5 = m_FilterAvgValue5_ForeignGainer
                Case enumRankingType.ForeignLoser
                    m_FilterAvgValue5 = m_FilterAvgValue5_ForeignLoser
                Case enumRankingType.MAIGainer
                    m_FilterAvgValue5 = m_FilterAvgValue5_MAIGainer
                Case enumRankingType.MAILoser
                    m_FilterAvgValue5 = m_FilterAvgValue5_MAILoser
                Case enumRankingType.DerivativeGainer
                    m_FilterAvgValue5 = m_FilterAvgValue5_DWGainer
                Case enumRankingType.DerivativeLoser
                    m_FilterAvgValue5 = m_FilterAvgValue5_DWLoser
                Case enumRankingType.DerivativeValue
                    m_FilterAvgValue5 = m_FilterAvgValue5_DWValue
                Case enumRankingType.DerivativeVolume
                    m_FilterAvgValue5 = m_FilterAvgValue5_DWVolume
                Case enumRankingType.DRGainer
                    m_FilterAvgValue5 = m_FilterAvgValue5_DRGainer
                Case enumRankingType.DRLoser
                    m_FilterAvgValue5 = m_FilterAvgValue5_DRLoser
                Case enumRankingType.DRValue
                    m_FilterAvgValue5 = m_FilterAvgValue5_DRValue
                Case enumRankingType.DRVolume
                    m_FilterAvgValue5 = m_FilterAvgValue5_DRVolume
                Case enumRankingType.ETFVolume
                    m_FilterAvgValue5 = m_FilterAvgValue5_ETFVolume
                Case enumRankingType.ETFValue
                    m_FilterAvgValue5 = m_FilterAvgValue5_ETFValue
                Case enumRankingType.ETFGainer
                    m_FilterAvgValue5 = m_FilterAvgValue5_ETFGainer
                Case enumRankingType.ETFLoser
                    m_FilterAvgValue5 = m_FilterAvgValue5_ETFLoser
            End Select
            ' Example: with m_RankingType set to MainboardGainer and its flag False, setting True
            ' stores True in m_FilterAvgValue5_MainboardGainer, updates the cache and, if loaded,
            ' calls GetWebservice; setting True again finds the values equal and does nothing.
            If value <> m_FilterAvgValue5 Then
                Select Case m_RankingType
                    Case enumRankingType.MainboardGainer
                        m_FilterAvgValue5_MainboardGainer = value
                    Case enumRankingType.MainboardLoser
                        m_FilterAvgValue5_MainboardLoser = value
                    Case enumRankingType.ForeignGainer
                        m_FilterAvgValue5_ForeignGainer = value
                    Case enumRankingType.ForeignLoser
                        m_FilterAvgValue5_ForeignLoser = value
                    Case enumRankingType.MAIGainer
                        m_FilterAvgValue5_MAIGainer = value
                    Case enumRankingType.MAILoser
                        m_FilterAvgValue5_MAILoser = value
                    Case enumRankingType.DerivativeGainer
                        m_FilterAvgValue5_DWGainer = value
                    Case enumRankingType.DerivativeLoser
                        m_FilterAvgValue5_DWLoser = value
                    Case enumRankingType.DerivativeValue
                        m_FilterAvgValue5_DWValue = value
                    Case enumRankingType.DerivativeVolume
                        m_FilterAvgValue5_DWVolume = value
                    Case enumRankingType.DRGainer
                        m_FilterAvgValue5_DRGainer = value
                    Case enumRankingType.DRLoser
                        m_FilterAvgValue5_DRLoser = value
                    Case enumRankingType.DRValue
                        m_FilterAvgValue5_DRValue = value
                    Case enumRankingType.DRVolume
                        m_FilterAvgValue5_DRVolume = value
                    Case enumRankingType.ETFGainer
                        m_FilterAvgValue5_ETFGainer = value
                    Case enumRankingType.ETFLoser
                        m_FilterAvgValue5_ETFLoser = value
                    Case enumRankingType.ETFValue
                        m_FilterAvgValue5_ETFValue = value
                    Case enumRankingType.ETFVolume
                        m_FilterAvgValue5_ETFVolume = value
                End Select
                ' Keeps the cache equal to the stored flag, so a read made without changing the
                ' ranking type returns the new value.
                m_FilterAvgValue5 = value
                If bLoaded Then
                    GetWebservice()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read-only, so callers can paint on the inner picture box or attach handlers to it but cannot
    ''' replace the docked instance.
    ''' </summary>
    Public ReadOnly Property PictureBox() As System.Windows.Forms.PictureBox
        Get
            Return PictureBox1
        End Get
    End Property

End Class
