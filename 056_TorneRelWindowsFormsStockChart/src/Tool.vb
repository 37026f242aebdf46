''' <summary>
''' Holds the settings of one drawn chart tool: its kind, its start and end points as record
''' indices, prices and timestamps, its line look, its snap and extension flags, and numeric level
''' parameters. Most capability properties (AllowSnap, AllowExtendRight and the like) are derived
''' from ToolType on every read, so ToolType must be set before they mean anything. The typed
''' constructor fills defaults and then calls RestoreParamsOption, which seeds Params for the
''' Fibonacci kinds. Everything else is plain state for other code to read and write.
''' </summary>
Public Class Tool

    Public Enum ToolLineStyle
        Solid
        Dash
        Dot
        DashDot
        DashDotDot
    End Enum

    Public Enum ToolLineWeight
        None
        Thin
        Medium
        Thick
        VeryThick
    End Enum

    Public Enum SnapTypes
        None
        SnapShadow
        SnapBody
        SnapCustom
    End Enum

    Public Enum Methods
        Midpoint
        Mean
    End Enum

    Public Property PanelIndex As Integer

    ''' <summary>
    ''' Backing field for SnapType; the getter may rewrite it, so it does not always hold the last
    ''' value set.
    ''' </summary>
    Private _SnapType As SnapTypes

#Region "Extension For Revision 114 9.8.2012"
    ''' <summary>
    ''' For a FiboRet tool, any snap other than None is turned into SnapCustom on read, and that
    ''' change is written back to _SnapType. For example, setting SnapShadow on a FiboRet tool reads
    ''' back as SnapCustom, while None stays None. Other tool types return the stored value
    ''' unchanged.
    ''' </summary>
    Public Property SnapType As SnapTypes
        Get
            If (ToolType = LineStudy.FiboRet AndAlso _SnapType <> Tool.SnapTypes.None) Then
                'see settings for that tool snap top,body or custom, this could be defined as more global settings for estimating fibonacci
                _SnapType = SnapTypes.SnapCustom
            End If
            Return _SnapType
        End Get
        Set(ByVal value As SnapTypes)
            _SnapType = value
        End Set
    End Property

    Public Property DisplayStartValue As Boolean = True


    ''' <summary>
    ''' True only for Horizontal and AnnoTationText, which is exactly the set for which
    ''' AllowAdjustStartEndDate is False.
    ''' </summary>
    Public ReadOnly Property AllowDisplayStartValue() As Boolean
        Get
            Select Case _ToolType
                Case LineStudy.Horizontal, LineStudy.AnnoTationText
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property

    Public ReadOnly Property AllowAdjustStartEndDate As Boolean
        Get
            Select Case _ToolType
                Case LineStudy.Horizontal, LineStudy.AnnoTationText
                    Return False

                Case Else
                    Return True
            End Select
        End Get
    End Property

    ''' <summary>
    ''' False for the five listed kinds and True for every other kind, including Horizontal.
    ''' </summary>
    Public ReadOnly Property AllowAdjustStartEndValue As Boolean
        Get
            Select Case _ToolType
                Case LineStudy.TironLevels, LineStudy.Quadrant, LineStudy.RaffRegress, LineStudy.ErrorChannel, LineStudy.AnnoTationText
                    Return False

                Case Else
                    Return True
            End Select
        End Get
    End Property

    Public Property StartDate As String

    Public Property EndDate As String
#End Region

#Region "Extension For Revision 113 13.07.2012"
    Public Property EndValueCustom As Double
    Public Property StartValueCustom As Double
#End Region

    ''' <summary>
    ''' Choice between Midpoint and Mean, offered only where AllowMethod reads True.
    ''' </summary>
    Public Property MethodType() As Methods

    ''' <summary>
    ''' The getter recomputes the flag from ToolType and overwrites _AllowMethod, so it is True only
    ''' for TironLevels whatever was set before.
    ''' </summary>
    Property AllowMethod() As Boolean
        Get
            Select Case ToolType
                Case LineStudy.TironLevels
                    _AllowMethod = True
                Case Else
                    _AllowMethod = False
            End Select
            Return _AllowMethod
        End Get
        Set(ByVal value As Boolean)
            _AllowMethod = value
        End Set
    End Property
    ''' <summary>
    ''' The read result depends only on ToolType (TrendLine, Parellel, Horizontal); the setter
    ''' stores into _AllowLinked, which this getter does not consult.
    ''' </summary>
    Public Property AllowLinked() As Boolean
        Get
            Select Case ToolType
                Case LineStudy.TrendLine, LineStudy.Parellel, LineStudy.Horizontal
                    Return True
                Case Else
                    Return False
            End Select

        End Get
        Set(ByVal value As Boolean)
            _AllowLinked = value
        End Set
    End Property
    ''' <summary>
    ''' Same kinds as AllowLinked, but recomputed into _AllowParallel on each read, so a set value
    ''' lasts only until the next get.
    ''' </summary>
    Public Property AllowParallel As Boolean
        Get
            Select Case ToolType
                Case LineStudy.TrendLine, LineStudy.Parellel, LineStudy.Horizontal
                    _AllowParallel = True
                Case Else
                    _AllowParallel = False
            End Select
            Return _AllowParallel
        End Get
        Set(ByVal value As Boolean)
            _AllowParallel = value
        End Set
    End Property
    ''' <summary>
    ''' Recomputed on each read: True for TrendLine, FiboRet and Parellel, the kinds where SnapType
    ''' applies.
    ''' </summary>
    Public Property AllowSnap As Boolean
        Get
            Select Case ToolType
                Case LineStudy.TrendLine, LineStudy.FiboRet, LineStudy.Parellel
                    _AllowSnap = True
                Case Else
                    _AllowSnap = False
            End Select
            Return _AllowSnap
        End Get
        Set(ByVal value As Boolean)
            _AllowSnap = value
        End Set
    End Property

    ''' <summary>
    ''' Recomputed on each read, like the other Allow flags. FiboRet is in this list but not in
    ''' AllowExtendLeft, so a retracement may extend right only.
    ''' </summary>
    Public Property AllowExtendRight As Boolean
        Get
            Select Case ToolType
                Case LineStudy.TrendLine, LineStudy.FiboRet, LineStudy.Parellel, LineStudy.Quadrant, LineStudy.TironLevels, LineStudy.RaffRegress,
                LineStudy.ErrorChannel
                    _AllowExtendRight = True
                Case Else
                    _AllowExtendRight = False
            End Select
            Return _AllowExtendRight
        End Get
        Set(ByVal value As Boolean)
            _AllowExtendRight = value
        End Set
    End Property

    Public Property AllowExtendLeft As Boolean
        Get
            Select Case ToolType
                Case LineStudy.TrendLine, LineStudy.Parellel, LineStudy.Quadrant, LineStudy.TironLevels, LineStudy.RaffRegress,
                LineStudy.ErrorChannel
                    _AllowExtendLeft = True
                Case Else
                    _AllowExtendLeft = False
            End Select
            Return _AllowExtendLeft
        End Get
        Set(ByVal value As Boolean)
            _AllowExtendLeft = value
        End Set
    End Property

    Private _AllowSnap As Boolean
    Private _AllowExtendRight As Boolean
    Private _AllowExtendLeft As Boolean
    Private _AllowParallel As Boolean
    Private _AllowMethod As Boolean
    Private _AllowLinked As Boolean
    Private _Linked As Boolean

    ''' <summary>
    ''' Linked, Revert, ExtLeft and ExtRight are plain stored flags, not gated by the matching Allow
    ''' properties.
    ''' </summary>
    Public Property Linked As Boolean
        Get
            Return _Linked
        End Get
        Set(ByVal value As Boolean)
            _Linked = value
        End Set
    End Property

    Private _Revert As Boolean

    Public Property Revert As Boolean
        Get
            Return _Revert
        End Get
        Set(ByVal value As Boolean)
            _Revert = value
        End Set
    End Property
    Private _ExtLeft As Boolean
    Public Property ExtLeft() As Boolean
        Get
            Return _ExtLeft
        End Get
        Set(ByVal value As Boolean)
            _ExtLeft = value
        End Set
    End Property

    Private _ExtRight As Boolean
    Public Property ExtRight() As Boolean
        Get
            Return _ExtRight
        End Get
        Set(ByVal value As Boolean)
            _ExtRight = value
        End Set
    End Property
#Region "extension for fibo arc"

    ''' <summary>
    ''' Starts as an empty list, so a tool built with the parameterless constructor has no levels.
    ''' RestoreParamsOption clears whatever list is current, so it expects Params to be non-null.
    ''' </summary>
    Private _Params As New List(Of Double)()
    Public Property Params() As List(Of Double)
        Get
            Return _Params
        End Get
        Set(ByVal value As List(Of Double))
            _Params = value
        End Set
    End Property

#End Region

    Private _LineColor As Color
    ''' <summary>
    ''' The Category and DisplayName attributes group and label this property in a PropertyGrid.
    ''' </summary>
    <System.ComponentModel.Category("Color")>
    <System.ComponentModel.DisplayName("Color")>
    Public Property LineColor As Color
        Get
            Return _LineColor
        End Get
        Set(ByVal value As Color)
            _LineColor = value
        End Set
    End Property

#Region "Properties"
    Private _ToolName As String
    Private _StartValue As Double
    ''' <summary>
    ''' Record positions are Long indices into the chart data; the separate timestamp fields below
    ''' hold the matching bar times.
    ''' </summary>
    Private _StartRecord As Long
    Private _EndValue As Double
    Private _EndRecord As Long
    Private _ToolType As LineStudy
    Private _LineWeight As ToolLineWeight
    Private _LineStyle As ToolLineStyle
    Private _StartRecordTimestamp As Long
    Private _EndRecordTimestamp As Long

    ''' <summary>
    ''' Browsable(False) hides these geometry and identity properties from a PropertyGrid, while
    ''' LineWeight, LineStyle and LineColor stay visible.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Property ToolType() As LineStudy
        Get
            Return _ToolType
        End Get
        Set(ByVal value As LineStudy)
            _ToolType = value
        End Set
    End Property


    <System.ComponentModel.Browsable(False)>
    Public Property EndRecord() As Long
        Get
            Return _EndRecord
        End Get
        Set(ByVal value As Long)
            _EndRecord = value
        End Set
    End Property


    <System.ComponentModel.Browsable(False)>
    Public Property EndValue() As Double
        Get
            Return _EndValue
        End Get
        Set(ByVal value As Double)
            _EndValue = value
        End Set
    End Property


    <System.ComponentModel.Browsable(False)>
    Public Property StartRecord() As Long
        Get
            Return _StartRecord
        End Get
        Set(ByVal value As Long)
            _StartRecord = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Property StartValue() As Double
        Get
            Return _StartValue
        End Get
        Set(ByVal value As Double)
            _StartValue = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Property ToolName() As String
        Get
            Return _ToolName
        End Get
        Set(ByVal value As String)
            _ToolName = value
        End Set
    End Property


    Public Property LineWeight() As ToolLineWeight
        Get
            Return _LineWeight
        End Get
        Set(ByVal value As ToolLineWeight)
            _LineWeight = value
        End Set
    End Property


    Public Property LineStyle() As ToolLineStyle
        Get
            Return _LineStyle
        End Get
        Set(ByVal value As ToolLineStyle)
            _LineStyle = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Property StartRecordTimestamp As Long
        Get
            Return _StartRecordTimestamp
        End Get
        Set(ByVal value As Long)
            _StartRecordTimestamp = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Property EndRecordTimestamp As Long
        Get
            Return _EndRecordTimestamp
        End Get
        Set(ByVal value As Long)
            _EndRecordTimestamp = value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Public fields carry extra per-tool state with inline defaults; they are not reset by
    ''' RestoreParamsOption or by either constructor body.
    ''' </summary>
    Public RemovedRecords As Integer = 0
    Public FixBugTimeStamp As String
    Public OverRecordToolList As Integer = 0
    Public StartDateCarlendar As String = ""
    Public EndDateCarlendar As String = ""
    Public RecordCountFormSimple As Integer = 0
    Public strText As String = ""
    Public listOfPararelle As String = ""
    Public VolumeTrade As Integer
    Public TradeEnabled As Boolean = False
    Public accountTrade As String = ""
    Public pin As String = ""
    Public doMoreBuySell As Boolean = False

    ''' <summary>
    ''' Leaves every field at its type default: ToolName is Nothing, so ToString returns Nothing;
    ''' LineWeight is None; Params is empty.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal ToolType As LineStudy)
        Me._ToolName = "Tool"
        Me._StartValue = 0
        Me._StartRecord = 0
        Me._EndValue = 0
        Me._EndRecord = 0
        Me._LineWeight = ToolLineWeight.Thin
        Me._LineStyle = ToolLineStyle.Solid
        ' _ToolType must be assigned before RestoreParamsOption, which picks the default levels
        ' from ToolType.
        Me._ToolType = ToolType
        RestoreParamsOption()

        ' A Horizontal tool starts extended both ways, set directly on the fields, even though
        ' AllowExtendLeft and AllowExtendRight read False for it.
        If ToolType = LineStudy.Horizontal Then
            _ExtLeft = True
            _ExtRight = True
        End If
    End Sub

    ''' <summary>
    ''' Clearing first makes repeated calls idempotent instead of appending duplicates. FiboRet gets
    ''' six percentages (0, 23.6, 38.2, 50, 61.8, 100), FiboArc gets three (38.2, 50, 61.8), and any
    ''' other kind is left empty.
    ''' </summary>
    Public Sub RestoreParamsOption()
        Params.Clear()
        If ToolType = LineStudy.FiboRet Then
            Params.Add(0)
            Params.Add(23.6)
            Params.Add(38.2)
            Params.Add(50)
            Params.Add(61.8)
            Params.Add(100)
        ElseIf ToolType = LineStudy.FiboArc Then

            Params.Add(38.2)
            Params.Add(50)
            Params.Add(61.8)
        End If
    End Sub

    ''' <summary>
    ''' Lets list controls show the tool by name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return _ToolName
    End Function

    ''' <summary>
    ''' Extra anchor points come in record and value pairs: X is a Long record position like
    ''' StartRecord, and Y is a Double value like StartValue.
    ''' </summary>
    Public SlideGX As Double
    Public X3Value As Long
    Public Y3Value As Double

    Public X4Value As Long
    Public Y4Value As Double

    Public X5Value As Long
    Public Y5Value As Double

    Public X6Value As Long
    Public Y6Value As Double


    Public EndTimeStamp2 As String
    Public EndTimeStamp3 As String
    Public EndTimeStamp4 As String
    Public EndTimeStamp5 As String

    ''' <summary>
    ''' Text display options; FontColor is kept as a hex color string rather than a Color, so
    ''' callers must convert it themselves.
    ''' </summary>
    Public Display_PL_Value As Boolean = True
    Public FontSize As Integer = 15
    Public FontColor As String = "#FFFF55"
    Public Display_TEXT_Right As Boolean = False

    Public DisplayValue As Boolean = True
End Class
