''' <summary>
''' Holds one named page as a list of matrix views plus a text name and rows-per-page setting.
''' GetParamList gathers the value of one named parameter from every view and returns them as a
''' single semicolon-joined string.
''' </summary>
Public Class PageViewCollection

    Private _Matrixs As New List(Of MatrixViewCollection)
    Private _Name As String = ""
    Private _TextName As String = ""
    Private _RowPerPage As Integer

    Property RowPerPage() As Integer
        Get
            Return _RowPerPage
        End Get
        Set(ByVal Value As Integer)
            _RowPerPage = Value
        End Set
    End Property

    Property TextName() As String
        Get
            Return _TextName
        End Get
        Set(ByVal Value As String)
            _TextName = Value
        End Set
    End Property

    Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    Property Matrixs() As List(Of MatrixViewCollection)
        Get
            Return _Matrixs
        End Get
        Set(ByVal Value As List(Of MatrixViewCollection))
            _Matrixs = Value
        End Set
    End Property

    ''' <summary>
    ''' Walks the views in list order and takes the value of the first parameter whose name equals
    ''' Name, appending it with a trailing ';'. Views without such a parameter add nothing. Example:
    ''' views holding A, no match, and B build "A;B;", which is trimmed to "A;B".
    ''' </summary>
    Public Function GetParamList(ByVal Name As String) As String
        Dim strParams As String = ""

        Try
            For Each oMatrixView As MatrixViewCollection In Matrixs
                For Each oParam As Parameter In oMatrixView.Parameters
                    If (oParam.Name = Name) Then
                        strParams = strParams & oParam.Value & ";"
                        ' Exit For leaves only the inner loop, so a second match in the same view
                        ' is ignored but the next view is still searched.
                        Exit For
                    End If
                Next
            Next
            ' Skipped when nothing matched, because Mid with a length of -1 would throw on the
            ' empty string; the result is then "".
            If Not (strParams = "") Then
                strParams = Mid(strParams, 1, strParams.Length - 1) '--strip last Char
            End If
        Catch ex As Exception
            ' On any exception, for example Matrixs set to Nothing, the error is logged and
            ' whatever was gathered so far is returned, which may still end in ';'.
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return strParams

    End Function

End Class
