''' <summary>
''' Holds the state of one chart drawing tool: its start and end anchors as a record index (Long)
''' plus a value (Double), timestamps kept as unparsed strings, line appearance, edge-extension
''' flags, text display settings and some trade-related fields. Most state sits in private backing
''' fields behind pass-through properties that store and return values unchanged; only ToolType's
''' setter converts its input. The remaining members are public fields read and written directly.
''' Nothing here checks that anchors or flags agree, so callers must keep them consistent.
''' </summary>
Public Class Tool
    Private _ToolName As String
    Private _StartValue As Double
    Private _StartRecord As Long
    Private _EndValue As Double
    Private _EndRecord As Long
    ''' <summary>
    ''' Stored as Short although the ToolType property exposes it as Integer; the setter does the
    ''' narrowing.
    ''' </summary>
    Private _ToolType As Short
    Private _LineColor As String
    Private _LineWeight As Short
    Private _LineStyle As Short
    Public SnapType As Short
    Private _ExtRight As Boolean
    Private _ExtLeft As Boolean
    Public SLideGX As Double
    Private _MethodType As Integer
    Private _Params As String
    Private _Linked As Boolean

    ''' <summary>
    ''' Starts True, unlike the other private Boolean flags, which stay False until set.
    ''' </summary>
    Private _DisplayValue As Boolean = True
    Private _Revert As Boolean
    Public FixBugTimeStamp As String
    ''' <summary>
    ''' Starts at 0, as does RecordCountSimple; neither counter has bounds enforced here.
    ''' </summary>
    Public OverRecordToolList As Integer = 0
    Public EndTimeStamp2 As String
    Public EndTimeStamp3 As String
    Public EndTimeStamp4 As String
    Public EndTimeStamp5 As String
    Public StartDateCarlendar As String
    Public EndDateCarlendar As String
    ''' <summary>
    ''' The extra anchor points follow the start/end typing: X coordinates are Long like StartRecord
    ''' and EndRecord, Y coordinates are Double like StartValue and EndValue, and all default to 0.
    ''' </summary>
    Public X3Value As Long
    Public Y3Value As Double
    Public X4Value As Long
    Public Y4Value As Double
    Public X5Value As Long
    Public Y5Value As Double
    Public X6Value As Long
    Public Y6Value As Double
    Public RecordCountSimple As Integer = 0

    Private _StartTimeStamp As String
    Public Property StartTimeStamp() As String
        Get
            Return _StartTimeStamp
        End Get
        Set(ByVal value As String)
            _StartTimeStamp = value
        End Set
    End Property

    Private _EndTimeStamp As String
    Public Property EndTimeStamp() As String
        Get
            Return _EndTimeStamp
        End Get
        Set(ByVal value As String)
            _EndTimeStamp = value
        End Set
    End Property
    ''' <summary>
    ''' Backs the StartValueCustom property declared further down, while the EndValueCustom property
    ''' that follows reads _EndValueCustom, declared after it; class-level fields can be used before
    ''' their declaration.
    ''' </summary>
    Private _StartValueCustom As Double
    Public Property EndValueCustom() As Double
        Get
            Return _EndValueCustom
        End Get
        Set(ByVal value As Double)
            _EndValueCustom = value
        End Set
    End Property

    Private _EndValueCustom As Double
    Public Property StartValueCustom() As Double
        Get
            Return _StartValueCustom
        End Get
        Set(ByVal value As Double)
            _StartValueCustom = value
        End Set
    End Property
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so string operations on it work before
    ''' anything is assigned; listOfPararelle below does the same.
    ''' </summary>
    Public strText As String = ""
    Public Display_PL_Value As Boolean = True
    Public _DisplayStartValue As Boolean = True
    ''' <summary>
    ''' Text defaults to size 15 and a fixed color string; the color is kept as text like LineColor
    ''' and is not validated here.
    ''' </summary>
    Public FontSize As Integer = 15
    Public FontColor As String = "#FFFF55"
    Public Display_TEXT_Right As Boolean = False
    Public listOfPararelle As String = ""

    Public Property Revert() As Boolean
        Get
            Return _Revert
        End Get
        Set(ByVal value As Boolean)
            _Revert = value
        End Set
    End Property
    Public Property Linked() As Boolean
        Get
            Return _Linked
        End Get
        Set(ByVal value As Boolean)
            _Linked = value
        End Set
    End Property

    Public Property ExtLeft() As Boolean
        Get
            Return _ExtLeft
        End Get
        Set(ByVal value As Boolean)
            _ExtLeft = value
        End Set
    End Property
    Public Property ExtRight() As Boolean
        Get
            Return _ExtRight
        End Get
        Set(ByVal value As Boolean)
            _ExtRight = value
        End Set
    End Property
    Public Property Params() As String
        Get
            Return _Params
        End Get
        Set(ByVal value As String)
            _Params = value
        End Set
    End Property
    Public Property MethodType() As Integer
        Get
            Return _MethodType
        End Get
        Set(ByVal value As Integer)
            _MethodType = value
        End Set
    End Property
    Public Property LineColor() As String
        Get
            Return _LineColor
        End Get
        Set(ByVal value As String)
            _LineColor = value
        End Set
    End Property

    Public Property ToolType() As Integer
        Get
            Return _ToolType
        End Get
        Set(ByVal value As Integer)
            ' CShort raises an OverflowException for values outside -32768 to 32767, so setting
            ' 40000 fails while 7 is stored as 7; the getter widens back to Integer without loss.
            _ToolType = CShort(value)
        End Set
    End Property
    Public Property EndRecord() As Long
        Get
            Return _EndRecord
        End Get
        Set(ByVal value As Long)
            _EndRecord = value
        End Set
    End Property
    Public Property EndValue() As Double
        Get
            Return _EndValue
        End Get
        Set(ByVal value As Double)
            _EndValue = value
        End Set
    End Property
    Public Property StartRecord() As Long
        Get
            Return _StartRecord
        End Get
        Set(ByVal value As Long)
            _StartRecord = value
        End Set
    End Property
    Public Property StartValue() As Double
        Get
            Return _StartValue
        End Get
        Set(ByVal value As Double)
            _StartValue = value
        End Set
    End Property

    Public Property ToolName() As String
        Get
            Return _ToolName
        End Get
        Set(ByVal value As String)
            _ToolName = value
        End Set
    End Property
    Public Property LineWeight() As Short
        Get
            Return _LineWeight
        End Get
        Set(ByVal value As Short)
            _LineWeight = value
        End Set
    End Property
    Public Property LineStyle() As Short
        Get
            Return _LineStyle
        End Get
        Set(ByVal value As Short)
            _LineStyle = value
        End Set
    End Property

    Public Property DisplayValue() As Boolean
        Get
            Return _DisplayValue
        End Get
        Set(ByVal value As Boolean)
            _DisplayValue = value
        End Set
    End Property


    ''' <summary>
    ''' These trade-related fields default to 0, empty strings and False, and nothing in this class
    ''' reads them.
    ''' </summary>
    Public VolumeTrade As Integer = 0
    Public accountTrade As String = ""
    Public pin As String = ""
    Public doMoreBuySell As Boolean = False

End Class
