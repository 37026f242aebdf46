''' <summary>
''' Holds one filter or sort condition as plain state: a comparison operator with up to two values,
''' a sort direction, display and permission flags, and the text lists offered for choosing. Only
''' two properties do more than store what they are given: ConditionList refuses empty input, and
''' Value2 reformats numeric text when it is read. clsConditions keeps these objects in a list.
''' </summary>
Public Class clsCondition
    Private strSeq As String = ""
    Private strOption As String = ""
    Private eComparision As enumComparisons = enumComparisons.None
    Private strValue1 As String = ""
    Private strValue2 As String = ""
    Private eSortType As enumSortType = enumSortType.None
    Private strTag As String = ""
    Private bDisplay As Boolean = True
    Private ePermission As enumPermission = enumPermission.Useable
    Private eControlType As enumControlType = enumControlType.Ordering
    ''' <summary>
    ''' Default comma-separated operator choices, nine entries from "None" to "Not Between"; it
    ''' changes only when ConditionList receives non-empty text.
    ''' </summary>
    Private strConditionList As String = "None,>,>=,=,<=,<,<>,Between,Not Between"
    Private bSortable As Boolean = True
    ''' <summary>
    ''' Starts empty, and unlike ConditionList its setter accepts any value, including empty text.
    ''' </summary>
    Private strValueList As String = ""
    Public Property strDisplay As String = ""
    Public Property ValueList() As String
        Get
            Return strValueList
        End Get
        Set(ByVal value As String)
            strValueList = value
        End Set
    End Property
    Public Property ConditionList() As String
        Get
            Return strConditionList
        End Get
        Set(ByVal value As String)
            ' Empty text is ignored, so the default list survives; Visual Basic compares Nothing
            ' equal to "", so assigning Nothing is ignored too.
            If value <> "" Then strConditionList = value
        End Set
    End Property
    Public Property Sortable() As Boolean
        Get
            Return bSortable
        End Get
        Set(ByVal value As Boolean)
            bSortable = value
        End Set
    End Property
    Public Property ControlType() As enumControlType
        Get
            Return eControlType
        End Get
        Set(ByVal value As enumControlType)
            eControlType = value
        End Set
    End Property
    Public Property Permission() As enumPermission
        Get
            Return ePermission
        End Get
        Set(ByVal value As enumPermission)
            ePermission = value
        End Set
    End Property
    Public Property Display() As Boolean
        Get
            Return bDisplay
        End Get
        Set(ByVal value As Boolean)
            bDisplay = value
        End Set
    End Property
    Public Property Tag() As String
        Get
            Return strTag
        End Get
        Set(ByVal value As String)
            strTag = value
        End Set
    End Property
    Public Property SortType() As enumSortType
        Get
            Return eSortType
        End Get
        Set(ByVal value As enumSortType)
            eSortType = value
        End Set
    End Property
    Public Property Value2() As String
        Get
            ' Numeric text comes back with thousands separators and two decimals, so "1234.5"
            ' reads as "1,234.50" under a culture using those separators; non-numeric text,
            ' including "", is returned as stored. Only this getter formats, so the field keeps
            ' the raw text and Value1 is never formatted.
            If IsNumeric(strValue2) Then
                Return Format(CDbl(strValue2), "#,##0.00")
            Else
                Return strValue2
            End If
        End Get
        Set(ByVal value As String)
            strValue2 = value
        End Set
    End Property
    Public Property Value1() As String
        Get
            Return strValue1
        End Get
        Set(ByVal value As String)
            strValue1 = value
        End Set
    End Property
    Public Property Comparision() As enumComparisons
        Get
            Return eComparision
        End Get
        Set(ByVal value As enumComparisons)
            eComparision = value
        End Set
    End Property
    Public Property Seq() As String
        Get
            Return strSeq
        End Get
        Set(ByVal value As String)
            strSeq = value
        End Set
    End Property
End Class
