''' <summary>
''' Holds the settings of one alert rule and turns them into a display expression; clsFrequency
''' wraps an enumFrequency value so that ToString gives the member's name. Condition exposes its
''' settings as read/write properties, which an XmlSerializer would write out, while XmlIgnore keeps
''' the list view item out. BuildExpression reads AlertType, UserOperator, UserValue and Symbol, so
''' set those first. Active depends on both the stored flag and Frequency.
''' </summary>
Public Class clsFrequency
    ''' <summary>
    ''' Starts at Continues, and ToString returns this member's name rather than the class name.
    ''' </summary>
    Public oFrequency As enumFrequency = enumFrequency.Continues

    Public Overrides Function ToString() As String
        Return oFrequency.ToString
    End Function
End Class
Public Class Condition

    Dim _lvitem As System.Windows.Forms.ListViewItem

    ''' <summary>
    ''' Ties this rule to a ListViewItem and is left out of XML because of XmlIgnore.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public Property lvitem() As System.Windows.Forms.ListViewItem
        Get
            Return _lvitem
        End Get
        Set(ByVal value As System.Windows.Forms.ListViewItem)
            _lvitem = value
        End Set
    End Property


    Dim _Tag As String = ""
    Dim _Symbol As String = ""
    Dim _Expression As String = ""
    Dim _Memo As String = ""
    Dim _AlertType As AlertTypes
    Dim _UserOperator As String = ""

    Dim _Mode As ConditionModes

    Dim _UserValue As String = ""

    Dim _MsgType As String = ""
    Dim _PortId As String = ""
    Dim _HiddenValue As String = ""
    Dim _Active As Boolean = True
    ''' <summary>
    ''' Backing value for Frequency, which the Active getter also reads, starting at Continues.
    ''' </summary>
    Dim oFrequency As enumFrequency = enumFrequency.Continues

    ''' <summary>
    ''' The field starts False, but the constructor sets it True, so every new instance starts with
    ''' ActiveAlert True.
    ''' </summary>
    Dim bActiveAlert As Boolean = False

    Public Property ActiveAlert() As Boolean
        Get
            Return bActiveAlert
        End Get
        Set(ByVal value As Boolean)
            bActiveAlert = value
        End Set
    End Property


    Public Property Frequency() As enumFrequency
        Get
            Return oFrequency
        End Get
        Set(ByVal value As enumFrequency)
            oFrequency = value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns True only when _Active is True and Frequency is above Disable. The setter
    ''' stores only _Active, so setting True can still read back as False.
    ''' </summary>
    Public Property Active() As Boolean
        Get
            If _Active = False Then Return False
            ' Frequencies ordered at or below Disable in enumFrequency read as inactive even when
            ' _Active is True, so reordering that enum changes which rules are active.
            If Me.Frequency <= enumFrequency.Disable Then Return False
            Return True
        End Get
        Set(ByVal value As Boolean)
            _Active = value
        End Set
    End Property

    Public Property HiddenValue() As String
        Get
            Return _HiddenValue
        End Get
        Set(ByVal value As String)
            _HiddenValue = value
        End Set
    End Property


    Public Property Mode() As ConditionModes
        Get
            Return _Mode
        End Get
        Set(ByVal value As ConditionModes)
            _Mode = value
        End Set
    End Property

    Public Property UserOperator() As String
        Get
            Return _UserOperator
        End Get
        Set(ByVal value As String)
            _UserOperator = value
        End Set
    End Property

    Public Property AlertType() As AlertTypes
        Get
            Return _AlertType
        End Get
        Set(ByVal value As AlertTypes)
            _AlertType = value
        End Set
    End Property
    Public Property Memo() As String
        Get
            Return _Memo

        End Get
        Set(ByVal value As String)
            _Memo = value
        End Set
    End Property

    Public Property Expression() As String
        Get
            Return _Expression
        End Get
        Set(ByVal value As String)
            _Expression = value
        End Set
    End Property

    Public Property Symbol() As String
        Get
            Return _Symbol
        End Get
        Set(ByVal value As String)
            _Symbol = value
        End Set
    End Property

    Public Property Tag() As String
        Get
            Return _Tag
        End Get
        Set(ByVal value As String)
            _Tag = value
        End Set
    End Property

    Public Property UserValue() As String
        Get
            Return _UserValue
        End Get
        Set(ByVal value As String)
            _UserValue = value
        End Set

    End Property
    Public Property MsgType() As String
        Get
            Return _MsgType
        End Get
        Set(ByVal value As String)
            _MsgType = value
        End Set
    End Property
    Public Property PortId() As String
        Get
            Return _PortId
        End Get
        Set(ByVal value As String)
            _PortId = value
        End Set
    End Property

    ''' <summary>
    ''' Builds Expression from the type name upper-cased, the operator upper-cased and the value as
    ''' typed, then applies keyword renames and a symbol clause. For example, Price, "&gt;=", "10"
    ''' and symbol "ABC" give "PRICE &gt;= 10 AND SYMBOL=ABC". For Custom, the existing Expression
    ''' is kept and only the symbol clause may be appended.
    ''' </summary>
    Public Sub BuildExpression()


        If Me.AlertType <> AlertTypes.Custom Then
            If Me.AlertType = AlertTypes.News OrElse Me.AlertType = AlertTypes.BigLot Then
                ' News and BigLot use the type name alone, ignoring UserOperator and UserValue.
                Me.Expression = String.Format("{0}", Me.AlertType.ToString.ToUpper)
            Else
                Me.Expression = String.Format("{0} {1} {2}", Me.AlertType.ToString.ToUpper, Me.UserOperator.ToUpper, Me.UserValue)
            End If

        End If

        ' The renames match the upper-cased names made above. For example, PChange with "<" and
        ' "5" turns "PCHANGE < 5" into "%CHG < 5".
        If Me.AlertType = AlertTypes.PChange Then
            Me.Expression = Replace(Me.Expression, "PCHANGE", "%CHG")
        ElseIf Me.AlertType = AlertTypes.Change Then
            Me.Expression = Replace(Me.Expression, "CHANGE", "CHG")
        ElseIf Me.AlertType = AlertTypes.BigLot Then
            Me.Expression = Replace(Me.Expression, "BIGLOT", "BIGLOT/BLOCKTRADE")
        End If
        ' "All Symbol" in any letter case skips the clause. Any other Symbol, including an empty
        ' one, is appended exactly as stored.
        If UCase(Me.Symbol) <> "ALL SYMBOL" Then
            Me.Expression &= " AND SYMBOL=" & Me.Symbol
        End If
    End Sub


    ''' <summary>
    ''' Member names become expression keywords through ToString.ToUpper, so renaming a member
    ''' changes the built text. HotNews takes the operator-and-value form.
    ''' </summary>
    Public Enum AlertTypes
        Price
        Change
        PChange
        Volume
        Value
        News
        HotNews
        BigLot
        Custom
    End Enum
    Public Enum ConditionModes
        Normal
        Advance
    End Enum

    Public Sub New()
        bActiveAlert = True

    End Sub

    ''' <summary>
    ''' Sets ActiveAlert back to True when the timer fires, and any exception from doing so is
    ''' caught and discarded.
    ''' </summary>
    Private Sub tmTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)


        Try
            ActiveAlert = True

        Catch ex As Exception

        End Try

    End Sub

  
End Class
