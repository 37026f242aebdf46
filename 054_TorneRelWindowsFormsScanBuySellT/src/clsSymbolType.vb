''' <summary>
''' Pairs a name with a number, both stored as strings that start empty. The setters store only on
''' change and raise nothing, so they act as plain assignment.
''' </summary>
Public Class clsSymbolType
    Private strName As String = ""
    Private strNo As String = ""

    Public Property Name() As String
        Get
            Return strName
        End Get
        Set(ByVal Value As String)
            If Me.strName <> Value Then
                strName = Value
            End If
        End Set
    End Property

    Public Property No() As String
        Get
            Return strNo
        End Get
        Set(ByVal Value As String)
            If Me.strNo <> Value Then
                strNo = Value
            End If
        End Set
    End Property
End Class
