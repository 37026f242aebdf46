''' <summary>
''' Describes a saved screen: its name, a broker and fund type, and two condition lists, one for
''' special conditions and one for the rest. Flags mark it as standard or default, and ToString
''' gives the trimmed name.
''' </summary>
Public Class Criteria
    Public no As Integer = 0
    Public name As String = ""
    Public conditions As List(Of Condition) = New List(Of Condition)
    Public special_conditions As List(Of Condition) = New List(Of Condition)
    Public broker_id As String = ""
    Public fund_type_id As String = ""
    Public is_standard As Boolean = False
    Public is_default As Boolean = False
    Public Overrides Function ToString() As String
        Return Me.name.Trim
    End Function
End Class
