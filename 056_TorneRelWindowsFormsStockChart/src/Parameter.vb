''' <summary>
''' Parameter
''' </summary>
''' <remarks></remarks>
Public Class Parameter

#Region " Constructors "
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="name">The name of the Parameter.</param>
    ''' <param name="value">The value assumed by the parameter.</param>
    ''' <param name="maxValue">The maximum acceptable value for the parameter.</param>
    ''' <param name="minValue">The minimum acceptable value for the parameter.</param>
    ''' <param name="stepIncDec">The value by which the parameter should be incremented or decremented.</param>
    Public Sub New(ByVal Name As String, _
             ByVal Value As Single, _
             ByVal MaxValue As Single, _
             ByVal MinValue As Single, _
             ByVal StepIncDec As Single)
        ' Argument order is value, max, min, step, so New Parameter("Periods", 4, 65500, 1, 1)
        ' means a default of 4 within 1 to 65500.
        Me.Name = Name
        Me.Value = Value
        Max = MaxValue
        Min = MinValue
        Me.StepIncDec = StepIncDec
    End Sub

#End Region


#Region " Public Properties "

    Dim _Name As String
    Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    Dim _Value As Single
    ''' <summary>
    ''' The setter stores any value. Min, Max and StepIncDec are not applied here, so range and
    ''' stepping are left to callers. Indicators turn Value into a count with CInt, which rounds
    ''' halves to even.
    ''' </summary>
    Property Value() As Single
        Get
            Return _Value
        End Get
        Set(ByVal Value As Single)
            _Value = Value
        End Set
    End Property

    Dim _Max As Single
    Property Max() As Single
        Get
            Return _Max
        End Get
        Set(ByVal Value As Single)
            _Max = Value
        End Set
    End Property

    Dim _Min As Single
    Property Min() As Single
        Get
            Return _Min
        End Get
        Set(ByVal Value As Single)
            _Min = Value
        End Set
    End Property

    Dim _StepIncDec As Single
    Property StepIncDec() As Single
        Get
            Return _StepIncDec
        End Get
        Set(ByVal Value As Single)
            _StepIncDec = Value
        End Set
    End Property
#End Region

End Class
