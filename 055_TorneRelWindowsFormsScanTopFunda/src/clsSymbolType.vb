''' <summary>
''' Pairs a name with a number kept as text; both setters write only on a change, and because
''' Nothing compares equal to "", assigning Nothing over the initial empty value keeps "".
''' </summary>
Public Class clsSymbolType
    Private strName As String = ""
    Private strNo As String = ""
    Public Property Name() As String
        Get
            Return strName
        End Get
        Set(ByVal [Value] As String)
            If (Me.strName <> [Value]) Then
                Me.strName = [Value]
            End If
        End Set
    End Property
    Public Property No() As String
        Get
            Return strNo
        End Get
        Set(ByVal [Value] As String)
            If (Me.strNo <> [Value]) Then
                Me.strNo = [Value]
            End If
        End Set
    End Property
End Class
