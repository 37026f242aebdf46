''' <summary>
''' Abstract base for chart annotations: it holds an identifying key, a caption, an x/y position as
''' Single, a deleted flag and a starting record and value as Double, all through plain get/set
''' properties with no checks or side effects. AnotationText derives from it, adds border, font and
''' colour settings, and fills in defaults when constructed.
''' </summary>
Public MustInherit Class Anotation


#Region "Member"


    Private _Key As String
    Private _Caption As String
    Private _x As Single
    Private _y As Single

    ''' <summary>
    ''' A plain flag: setting Deleted changes no other state in this class.
    ''' </summary>
    Private _Deleted As Boolean

    Private _StartRecord As Double
    Private _StartValue As Double

    ''' <summary>
    ''' ใช้เก็บวันที่ เริ่มต้นเก็บในรูปแบบปี พศ
    ''' </summary>
    Public StartDateCarlendar As String = ""

    ''' <remarks>
    ''' ใช้เวลา สร้าง StartDateCarlendar ค่าจำนวน แท่งที่เรียกตามรอบ Period
    ''' </remarks>
    Public RecordCountFormSimple As Integer = 0

#End Region


#Region "Property Group"


    Public Property StartRecord As Double
        Get
            Return Me._StartRecord
        End Get
        Set(value As Double)
            Me._StartRecord = value
        End Set
    End Property

    Public Property StartValue As Double
        Get
            Return Me._StartValue
        End Get
        Set(value As Double)
            Me._StartValue = value
        End Set
    End Property

    Public Property Deleted As Boolean
        Get
            Return Me._Deleted
        End Get
        Set(value As Boolean)
            Me._Deleted = value
        End Set
    End Property

    Public Property Key As String
        Get
            Return Me._Key
        End Get
        Set(value As String)
            Me._Key = value
        End Set
    End Property

    Public Property Caption As String
        Get
            Return Me._Caption
        End Get
        Set(value As String)
            Me._Caption = value
        End Set
    End Property

    Public Property x As Single
        Get
            Return Me._x
        End Get
        Set(value As Single)
            Me._x = value
        End Set
    End Property

    Public Property y As Single
        Get
            Return Me._y
        End Get
        Set(value As Single)
            Me._y = value
        End Set
    End Property


#End Region


End Class

''' <summary>
''' Text annotation whose text is the inherited Caption, drawn with the settings below.
''' </summary>
Public Class AnotationText
    Inherits Anotation


#Region "Property Group"


    Private _Border As Boolean
    Public Property Border As Boolean
        Get
            Return Me._Border
        End Get
        Set(value As Boolean)
            Me._Border = value
        End Set
    End Property

    Private _Font As Font
    Public Property Font As Font
        Get
            Return Me._Font
        End Get
        Set(value As Font)
            Me._Font = value
        End Set
    End Property

    Private _ForeColor As Color
    Public Property ForeColor As Color
        Get
            Return Me._ForeColor
        End Get
        Set(value As Color)
            Me._ForeColor = value
        End Set
    End Property

#End Region


#Region "Constructor"


    ''' <summary>
    ''' Each default is assigned through its property setter, in order. If any step throws, the rest
    ''' are skipped, so, for example, a failed key call leaves Key, Caption and Font as Nothing,
    ''' ForeColor as the empty Color and Border False.
    ''' </summary>
    Public Sub New()
        Try
            Me.Key = GenerateKeyByPrefix("Text")
            Me.Caption = ""
            ' The three-argument Font constructor measures size 20 in points.
            Me.Font = New Font("AngsanaUPC", 20, FontStyle.Regular)
            Me.ForeColor = Color.White
            Me.Border = False

        Catch ex As Exception
            ' The log text is the declaring type, the method signature, the exception message and
            ' the GetErrorLineNumber result, joined in that order, and the exception is not
            ' rethrown.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub


#End Region


#Region "Function Group"


    ''' <summary>
    ''' Returns the Caption itself, so a freshly built annotation gives "" and one whose Caption was
    ''' set to Nothing gives Nothing.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim Result As String = ""
        Try
            Result = Me.Caption

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex), Nothing)
        End Try
        Return Result
    End Function


#End Region


End Class
