''' <summary>
''' Pairs a Name and a No string, each starting empty. The setters write only when the new value
''' differs, so the stored value ends up the same either way, and no event or check is added.
''' </summary>
Public Class clsSymbolType

    Private strName As String = ""
    Private strNo As String = ""

    Public Property Name() As String
        Get
            Name = strName
        End Get
        Set(ByVal value As String)
            If strName <> value Then
                strName = value
            End If
        End Set
    End Property

    Public Property No() As String
        Get
            No = strNo
        End Get
        Set(ByVal value As String)
            If strNo <> value Then
                strNo = value
            End If
        End Set
    End Property
End Class
