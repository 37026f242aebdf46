''' <summary>
''' Holds one scan condition and a container for a list of them. clsCondition keeps a condition's
''' text, its condition and indicator types, two field types with an SQL string for each, a replace
''' string, a period, an active flag and a problems flag. clsConditions only wraps a List of these
''' conditions. There is no logic beyond storage: each setter stores its value, and most first check
''' whether the value changed, which has no other effect. A condition can be tied to a grid row
''' through its public lvitem field.
''' </summary>
Public Class clsCondition

    Private eConditionType As enumConditionType
    Private eIndicatorType As enumConditionType
    Private strCondition As String
    Private bActive As Boolean
    ''' <summary>
    ''' Both field types start as NUMBER, so a new condition reports NUMBER for each SQL field until
    ''' a caller sets another type.
    ''' </summary>
    Private eFieldType1 As enumConditionType = enumConditionType.NUMBER
    Private eFieldType2 As enumConditionType = enumConditionType.NUMBER
    Private strSql1 As String
    Private strSql2 As String
    Private strReplaceString As String
    ''' <summary>
    ''' Period is the only string that starts as "" rather than Nothing. VB string comparison treats
    ''' Nothing and "" as equal, so setting Period to Nothing leaves it "". In the same way, setting
    ''' Condition to "" on a new object leaves strCondition as Nothing.
    ''' </summary>
    Private strPeriod As String = ""
    ''' <summary>
    ''' Public reference to the DataGridViewRow for this condition; nothing here creates or assigns
    ''' it, so it stays Nothing until a caller sets it.
    ''' </summary>
    Public lvitem As DataGridViewRow
    ''' <summary>
    ''' Problems starts True, so a new condition reports problems until a caller clears the flag.
    ''' </summary>
    Private bProblems As Boolean = True

    Public Property Problems() As Boolean
        Get
            Return bProblems
        End Get
        Set(ByVal value As Boolean)
            bProblems = value
        End Set
    End Property

    Public Property Period() As String
        Get
            Return strPeriod
        End Get
        Set(ByVal value As String)
            ' The change test only skips an identical assignment; because Nothing and "" compare
            ' equal, neither can replace the other through this setter.
            If strPeriod <> value Then
                strPeriod = value

            End If
        End Set
    End Property

    Public Property ReplaceString() As String
        Get
            Return strReplaceString
        End Get
        Set(ByVal value As String)
            If strReplaceString <> value Then
                strReplaceString = value

            End If
        End Set
    End Property

    Public Property Sql1() As String
        Get
            Return strSql1
        End Get
        Set(ByVal value As String)
            If strSql1 <> value Then
                strSql1 = value

            End If
        End Set
    End Property

    Public Property Sql2() As String
        Get
            Return strSql2
        End Get
        Set(ByVal value As String)
            If strSql2 <> value Then
                strSql2 = value

            End If
        End Set
    End Property

    Public Property FieldType1() As enumConditionType
        Get
            Return eFieldType1
        End Get
        Set(ByVal value As enumConditionType)
            If eFieldType1 <> value Then
                eFieldType1 = value

            End If
        End Set
    End Property

    Public Property FieldType2() As enumConditionType
        Get
            Return eFieldType2
        End Get
        Set(ByVal value As enumConditionType)
            If eFieldType2 <> value Then
                eFieldType2 = value

            End If
        End Set
    End Property

    Public Property IndicatorType() As enumConditionType
        Get
            Return eIndicatorType
        End Get
        Set(ByVal value As enumConditionType)
            If eIndicatorType <> value Then
                eIndicatorType = value

            End If
        End Set
    End Property

    Public Property Active() As Boolean
        Get
            Return bActive
        End Get
        Set(ByVal value As Boolean)
            If bActive <> value Then
                bActive = value

            End If
        End Set
    End Property

    Public Property ConditionType() As enumConditionType
        Get
            Return eConditionType
        End Get
        Set(ByVal value As enumConditionType)
            If eConditionType <> value Then
                eConditionType = value

            End If
        End Set
    End Property

    Public Property Condition() As String
        Get
            Return strCondition
        End Get
        Set(ByVal value As String)
            If strCondition <> value Then
                strCondition = value

            End If
        End Set
    End Property

End Class
''' <summary>
''' The constructor always creates an empty list, but the Conditions setter can swap in another list
''' or Nothing. Callers add to and read the same list instance that the getter returns.
''' </summary>
Public Class clsConditions
    Private oConditions As List(Of clsCondition)
    Public Property Conditions() As List(Of clsCondition)
        Get
            Return oConditions
        End Get
        Set(ByVal value As List(Of clsCondition))
            oConditions = value

        End Set
    End Property

    Public Sub New()
        oConditions = New List(Of clsCondition)
    End Sub

End Class
