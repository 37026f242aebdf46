''' <summary>
''' Holds one filter-and-sort condition: a comparison with one or two string values, a sort
''' direction, display and permission flags, and the control type used to edit it. Every field
''' starts at a default, so a new instance has no comparison, no sort type, is displayed, is Useable
''' and uses the Ordering control type. Most properties pass values straight through to their
''' backing fields. Two do more: ConditionList ignores empty strings, and Value2 reformats numeric
''' text when it is read.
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
    ''' Default comma-separated comparison labels, beginning with None; the ConditionList setter
    ''' never replaces them with an empty string.
    ''' </summary>
    Private strConditionList As String = "None,>,>=,=,<=,<,<>,Between,Not Between"
    Private bSortable As Boolean = True
    Private strValueList As String = ""
    Public Property strDisplay As String = ""
    Public Property HideCol As enumHideCol = enumHideCol.Yes
    Public Property ValueList As String
        Get
            Return strValueList
        End Get
        Set(value As String)
            strValueList = value
        End Set
    End Property
    Public Property ConditionList As String
        Get
            Return strConditionList
        End Get
        Set(value As String)
            ' An empty assignment is ignored, so this list keeps its last non-empty value. For
            ' example, setting "" after ">,<" still returns ">,<".
            If value <> "" Then strConditionList = value
        End Set
    End Property
    Public Property Sortable As Boolean
        Get
            Return bSortable
        End Get
        Set(value As Boolean)
            bSortable = value
        End Set
    End Property
    Public Property ControlType As enumControlType
        Get
            Return eControlType
        End Get
        Set(value As enumControlType)
            eControlType = value
        End Set
    End Property
    Public Property Permission As enumPermission
        Get
            Return ePermission
        End Get
        Set(value As enumPermission)
            ePermission = value
        End Set
    End Property
    Public Property Display As Boolean
        Get
            Return bDisplay
        End Get
        Set(value As Boolean)
            bDisplay = value
        End Set
    End Property
    Public Property Tag As String
        Get
            Return strTag
        End Get
        Set(value As String)
            strTag = value
        End Set
    End Property
    Public Property SortType As enumSortType
        Get
            Return eSortType
        End Get
        Set(value As enumSortType)
            eSortType = value
        End Set
    End Property
    Public Property Value2 As String
        Get
            ' Numeric text is returned as a number with thousands separators and two decimals
            ' under the current culture. For example, a stored "1234.5" returns "1,234.50" with
            ' comma grouping. Non-numeric text is returned unchanged. Value1 has no such
            ' formatting, so the two values can come back in different forms.
            If IsNumeric(strValue2) Then Return Format(CDbl(strValue2), "#,##0.00")
            Return strValue2
        End Get
        Set(value As String)
            strValue2 = value
        End Set
    End Property
    Public Property Value1 As String
        Get
            Return strValue1
        End Get
        Set(value As String)
            strValue1 = value
        End Set
    End Property
    Public Property Comparision As enumComparisons
        Get
            Return eComparision
        End Get
        Set(value As enumComparisons)
            eComparision = value
        End Set
    End Property
    Public Property Seq As String
        Get
            Return strSeq
        End Get
        Set(value As String)
            strSeq = value
        End Set
    End Property
End Class
