''' <summary>
''' Parses a pipe-separated option string and adds each "source" entry to the news bar's source
''' list; the constructor must get the wcNewsBar first, because AssignValueToVariable writes into
''' its oSource.
''' </summary>
Public Class clsAddNewsOptions
    Private oNews As wcNewsBar
    ''IN:ใส่ parameter ในการแยกค่าของsource
    ''Release Date: 17/10/2009
    ''OUT:''''
    ''PRE:strValues
    ''POST:''''
    ''Memo:  Public Sub AssignValueToVariable(ByVal strValues As String)
    ''
    ''Error Condition:
    ''
    Sub AssignValueToVariable(ByVal strValues As String)
        Dim CommandArray As String() = Nothing
        Dim ParameterArray As String() = Nothing
        Dim StringArray() As String = Nothing
        If Trim(strValues) = "" Then Exit Sub
        CommandArray = Split(Trim(strValues), "|")
        For i = 0 To UBound(CommandArray)
            If Trim(CommandArray(i)) = "" Then Continue For
            ' A command such as source#a;b;c#d;e;f names its kind before the first # and has one
            ' entry in each later segment.
            ParameterArray = CommandArray(i).Split("#")
            Select Case (ParameterArray(0))
                Case "source"
                    For j = 1 To ParameterArray.GetLength(0) - 1
                        If ParameterArray(j) = "" Then Continue For
                        StringArray = (ParameterArray(j)).Split(";")
                        ' The fields are passed in reverse, so a;b;c becomes Add("c", "b", "a",
                        ' ""); an entry with fewer than three fields throws.
                        oNews.oSource.Add(StringArray(2), StringArray(1), StringArray(0), "")
                    Next
            End Select
        Next
    End Sub
    Public Sub New(ByRef News As wcNewsBar)
        oNews = News
    End Sub
End Class
