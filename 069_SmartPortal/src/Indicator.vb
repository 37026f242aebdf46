' Holds one indicator's settings as plain text and flags, plus a list of the series it plots. Most
' members are pass-through properties or public fields that store and return values unchanged. The
' one piece of logic, AddSerie, parses a delimited string and appends Serie objects to the list
' that the Series property exposes. AddSerie and the Series setter therefore share that list.
' Parse failures are written to the error log instead of being raised.
Imports TorneRel.Libraries.Serialization
Imports System.Collections.Generic
''' <summary>
''' One indicator as read from a template line by AddInciator. Parameters, colours, MA types and
''' sources are kept as unparsed text. Fields that the line omits keep the defaults declared
''' here.
''' </summary>
Public Class Indicator

    ''' <summary>
    ''' Every text setting declared before Color4 starts as "", so reading one before it is assigned
    ''' yields an empty string rather than Nothing.
    ''' </summary>
    Private _Name As String = ""
    Private _MAType1 As String = ""

    Private _MAType2 As String = ""
    Private _Source1 As String = ""
    Private _Source2 As String = ""
    Private _Parameter1 As String = ""
    Private _Parameter2 As String = ""
    Private _Parameter3 As String = ""
    Private _Parameter4 As String = ""
    Private _Parameter5 As String = ""
    Private _Parameter6 As String = ""
    Private _Color1 As String = ""
    Private _Color2 As String = ""
    Private _Color3 As String = ""
    ''' <summary>
    ''' DisplayUpDownType, isSymbolOverlay, _SymbolSourceIndex, useSymbol and strNameBI are public
    ''' fields, not properties, so callers read and write them directly.
    ''' </summary>
    Public DisplayUpDownType As String = ""
    ''' <summary>
    ''' AddInciator never sets isSymbolOverlay or _SymbolSourceIndex, so they keep False and ""
    ''' after parsing.
    ''' </summary>
    Public isSymbolOverlay As Boolean
    Public _SymbolSourceIndex As String = ""
    Public useSymbol As String = ""
    ''' <summary>
    ''' Each Boolean backing field here has no initializer and starts as False.
    ''' </summary>
    Private _DisplayUpDownColor As Boolean
    Public strNameBI As String = ""
    Public Property DisplayUpDownColor As Boolean
        Get
            Return _DisplayUpDownColor
        End Get
        Set(ByVal value As Boolean)
            _DisplayUpDownColor = value
        End Set
    End Property
    Private _EnabledRealtimePortalMethod As Boolean
    Public Property EnabledRealtimePortalMethod As Boolean
        Get
            Return _EnabledRealtimePortalMethod
        End Get
        Set(ByVal value As Boolean)
            _EnabledRealtimePortalMethod = value
        End Set
    End Property
    Private _Alert As Boolean
    Public Property Alert As Boolean
        Get
            Return _Alert
        End Get
        Set(ByVal value As Boolean)
            _Alert = value
        End Set
    End Property
    Private _SignalPrice As Boolean

    Public Property SignalPrice As Boolean
        Get
            Return _SignalPrice
        End Get
        Set(ByVal value As Boolean)
            _SignalPrice = value
        End Set
    End Property
    ''' <summary>
    ''' Color4 to Color7 have no initializer and are Nothing until assigned, unlike Color1 to
    ''' Color3, which start as "". Code reading them must allow for Nothing.
    ''' </summary>
    Private _Color4 As String

    Public Property Color4 As String
        Get
            Return _Color4
        End Get
        Set(ByVal value As String)
            _Color4 = value
        End Set
    End Property
    Private _Color5 As String

    Public Property Color5 As String
        Get
            Return _Color5
        End Get
        Set(ByVal value As String)
            _Color5 = value
        End Set
    End Property
    Private _Color6 As String

    Public Property Color6 As String
        Get
            Return _Color6
        End Get
        Set(ByVal value As String)
            _Color6 = value
        End Set
    End Property
    Private _Color7 As String

    Public Property Color7 As String
        Get
            Return _Color7
        End Get
        Set(ByVal value As String)
            _Color7 = value
        End Set
    End Property
    ''' <summary>
    ''' The explicit False is the same value a Boolean gets by default.
    ''' </summary>
    Private _DisplayTick As Boolean = False
    ''' <summary>
    ''' A line of 1 is kept when the template line has no field 7.
    ''' </summary>
    Private _LineSize As Integer = 1

    Private _Simulate As Boolean
    Public Property Simulate As Boolean
        Get
            Return _Simulate
        End Get
        Set(ByVal value As Boolean)
            _Simulate = value
        End Set
    End Property
    ''' <summary>
    ''' Stays -1 when the template line has no field 9.
    ''' </summary>
    Private _DecimalPoint As Integer = -1
    Public Property DecimalPoint As Integer
        Get
            Return _DecimalPoint
        End Get
        Set(ByVal value As Integer)
            _DecimalPoint = value
        End Set
    End Property
    ''' <summary>
    ''' The list is created with the object, so Series is never Nothing unless the setter is given
    ''' Nothing.
    ''' </summary>
    Private _Series As List(Of Serie) = New List(Of Serie)
    ''' <summary>
    ''' Appends series parsed from '|'-separated entries, each
    ''' Name;FieldName;DisplayName;Panel;Visible[;DisplayType[;LineSize]]. Example:
    ''' "A;close;Close;0;True|B;vol;Vol;1;False;2;3" adds two series, the second with
    ''' DisplayType 2 and LineSize 3. An empty string adds nothing. Existing entries are not
    ''' cleared, so calling this twice duplicates them. A bad entry stops the loop: earlier
    ''' series stay added and later ones are lost.
    ''' </summary>
    Public Sub AddSerie(strSerie As String)
        Try
            ' VB string comparison treats Nothing as "", so a Nothing argument also skips parsing
            ' and adds nothing.
            If strSerie <> "" Then
                Dim strSeries() As String = strSerie.Split("|"c)
                ' A trailing '|' yields a last, empty entry. Splitting it gives one element, so
                ' reading strDetails(1) throws. For example, "A;c;C;0;True|" adds A and then logs
                ' an error.
                For i As Integer = 0 To strSeries.GetUpperBound(0)
                    Dim strDetails() As String = strSeries(i).Split(";"c)
                    Dim _Serie As New Serie
                    _Serie.Name = strDetails(0)
                    _Serie.FieldName = strDetails(1)
                    _Serie.DisplayName = strDetails(2)
                    ' CInt rounds half to even, so "2.5" gives 2. Non-numeric text throws
                    ' InvalidCastException. CBool accepts "True"/"False" and numeric text, where
                    ' "0" is False and any other number is True.
                    _Serie.Panel = CInt(strDetails(3))
                    _Serie.Visible = CBool(strDetails(4))
                    ' DisplayType and LineSize are optional, so entries with only five fields
                    ' still load.
                    If strDetails.Length > 5 Then
                        ' These assign Serie's _DisplayType and _LineSize members directly. This
                        ' per-series line size is separate from the indicator's own LineSize.
                        _Serie._DisplayType = CInt(strDetails(5))
                    End If
                    If strDetails.Length > 6 Then
                        _Serie._LineSize = CInt(strDetails(6))
                    End If
                    ' The Serie is added only after all its fields convert, so an entry that fails
                    ' leaves no half-filled Serie in the list.
                    Series.Add(_Serie)
                Next
            End If
        Catch ex As Exception
            ' The log line joins the declaring type, the method signature, the exception message,
            ' the line number from GetErrorLineNumber and the raw input. The exception is not
            ' rethrown, so a caller can see a failure only through the log or a shorter Series
            ' list.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex) & ", " & "Param : " & strSerie)
        End Try
    End Sub
    ''' <summary>
    ''' Defaults to 1 from _LineSize, and the setter accepts any integer, including zero or
    ''' negatives.
    ''' </summary>
    Public Property LineSize As Integer
        Get
            Return _LineSize
        End Get
        Set(ByVal value As Integer)
            _LineSize = value
        End Set
    End Property
    Public Property DisplayTick As Boolean
        Get
            Return _DisplayTick
        End Get
        Set(ByVal value As Boolean)
            _DisplayTick = value
        End Set
    End Property
    ''' <summary>
    ''' The getter hands out the live list, so callers that add or remove items change this
    ''' indicator's series. The setter stores the given reference, so later AddSerie calls append to
    ''' the caller's list. If it is set to Nothing, the Add in AddSerie throws and the Catch logs
    ''' it.
    ''' </summary>
    Public Property Series As List(Of Serie)
        Get
            Return _Series
        End Get
        Set(ByVal value As List(Of Serie))
            _Series = value
        End Set
    End Property
    ''' <summary>
    ''' Color1 to Color3 pass values through unchanged. Unlike Color4 to Color7, they hold "" until
    ''' set.
    ''' </summary>
    Public Property Color3 As String
        Get
            Return _Color3
        End Get
        Set(ByVal value As String)
            _Color3 = value
        End Set
    End Property
    Public Property Color2 As String
        Get
            Return _Color2
        End Get
        Set(ByVal value As String)
            _Color2 = value
        End Set
    End Property
    Public Property Color1 As String
        Get
            Return _Color1
        End Get
        Set(ByVal value As String)
            _Color1 = value
        End Set
    End Property
    ''' <summary>
    ''' Parameters stay unparsed text, so any numeric conversion happens wherever they are read.
    ''' </summary>
    Public Property Parameter4 As String
        Get
            Return _Parameter4
        End Get
        Set(ByVal value As String)
            _Parameter4 = value
        End Set
    End Property
    Public Property Parameter5 As String
        Get
            Return _Parameter5
        End Get
        Set(ByVal value As String)
            _Parameter5 = value
        End Set
    End Property
    Public Property Parameter6 As String
        Get
            Return _Parameter6
        End Get
        Set(ByVal value As String)
            _Parameter6 = value
        End Set
    End Property
    Public Property Parameter3 As String
        Get
            Return _Parameter3
        End Get
        Set(ByVal value As String)
            _Parameter3 = value
        End Set
    End Property

    Public Property Parameter2 As String
        Get
            Return _Parameter2
        End Get
        Set(ByVal value As String)
            _Parameter2 = value
        End Set
    End Property
    Public Property Parameter1 As String
        Get
            Return _Parameter1
        End Get
        Set(ByVal value As String)
            _Parameter1 = value
        End Set
    End Property
    Public Property Source2 As String
        Get
            Return _Source2
        End Get
        Set(ByVal value As String)
            _Source2 = value
        End Set
    End Property
    Public Property Source1 As String
        Get
            Return _Source1
        End Get
        Set(ByVal value As String)
            _Source1 = value
        End Set
    End Property

    ''' <summary>
    ''' MAType2 and Source2 accompany MAType1 and Source1 and are stored the same way, as unchecked
    ''' text.
    ''' </summary>
    Public Property MAType2 As String
        Get
            Return _MAType2
        End Get
        Set(ByVal value As String)
            _MAType2 = value
        End Set
    End Property
    Public Property MAType1 As String
        Get
            Return _MAType1
        End Get
        Set(ByVal value As String)
            _MAType1 = value
        End Set
    End Property

    ''' <summary>
    ''' Like every property in the class, the setter stores the value with no validation, so Nothing
    ''' or any text is accepted.
    ''' </summary>
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property


End Class
