''' <summary>
''' Pairs a name with a number, both kept as strings; mdlFunction finds these in mdlMain's
''' dictionaries by trimmed, upper-cased name and returns No.
''' </summary>
Public Class clsSymbolType
    Dim strName As String
    Dim strNo As String

    Public Property Name() As String
        Get
            Return strName
        End Get
        Set(ByVal value As String)
            If strName <> value Then
                strName = value
            End If
        End Set
    End Property

    Public Property No() As String
        Get
            Return strNo
        End Get
        Set(ByVal value As String)
            If strNo <> value Then
                strNo = value
            End If
        End Set
    End Property
End Class
