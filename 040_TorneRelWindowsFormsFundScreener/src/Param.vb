''' <summary>
''' Describes one screening parameter: its names, type, comparison kind, column, SQL text and
''' format. Condition reads these fields to build labels and queries.
''' </summary>
Public Class Param
    Private _id As String = ""
    Public name As String = ""
    Public parent As String = ""
    Public desc As String = ""
    Public param_type As enumParamTypes = enumParamTypes.special
    Public compare_type As enumCompareTypes = enumCompareTypes.value
    Public column_name As String = ""
    Public display_column As Boolean = True
    Public sql As String = ""
    Public format As String = ""
    Private display_name As String = ""
    Public Property id As String
        Get
            ' The id is normalised on every read, while the setter stores it raw. For example, "
            ' pe ratio " is returned as "PERATIO".
            Return Me._id.Trim.ToUpper.Replace(" ", "")
        End Get
        Set(value As String)
            _id = value
        End Set
    End Property
    Public Property DisplayName As String
        Get
            ' An empty display_name falls back to name, so DisplayName is never blank when name is
            ' set.
            If display_name <> "" Then
                Return Me.display_name
            Else
                Return Me.name
            End If
        End Get
        Set(value As String)
            Me.display_name = value
        End Set
    End Property
    Public Overrides Function ToString() As String
        Return Me.DisplayName.Trim
    End Function
End Class
