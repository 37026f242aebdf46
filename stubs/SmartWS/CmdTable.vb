' Stands in for: the vendor's command dispatcher behind ReturnValue(Key, Cmd, Param).
' To add a Cmd, write one file Cmds/CmdNNNN.vb holding a class with <Cmd("NNNN")> that implements
' ICmd; it is found by its attribute when the server starts. Cmd codes are exact strings ("034"
' and "0034" differ). An unknown Cmd, or a handler that fails, answers "WS_ERROR: ...", the way
' the clients' error checks expect an error to look.
Public Interface ICmd
    Function Reply(ByVal oRequest As CmdRequest) As String
End Interface

<AttributeUsage(AttributeTargets.Class, AllowMultiple:=True)>
Public Class CmdAttribute
    Inherits Attribute

    Public ReadOnly Code As String

    Public Sub New(ByVal strCode As String)
        Code = strCode
    End Sub
End Class

Public Class CmdRequest
    Public Key As String
    Public Cmd As String
    Public Param As String
    ''' <summary>The address the caller reached this server by, "http://host:port".</summary>
    Public Root As String = ""

    ''' <summary>What the calling user (Key) has bought.</summary>
    Public ReadOnly Property UserEntitlements As Entitlements
        Get
            Return Entitlements.OfUser(Key)
        End Get
    End Property
End Class

Public Module CmdTable

    Private ReadOnly dictHandlers As Dictionary(Of String, ICmd) = FindHandlers()

    Public Function Run(ByVal strKey As String, ByVal strCmd As String, ByVal strParam As String, Optional ByVal strRoot As String = "") As String
        Dim oHandler As ICmd = Nothing
        If Not dictHandlers.TryGetValue(strCmd, oHandler) Then Return "WS_ERROR: unknown Cmd " & strCmd
        Try
            Return oHandler.Reply(New CmdRequest With {.Key = strKey, .Cmd = strCmd, .Param = strParam, .Root = strRoot})
        Catch ex As Exception
            Return "WS_ERROR: Cmd " & strCmd & ": " & ex.Message
        End Try
    End Function

    Private Function FindHandlers() As Dictionary(Of String, ICmd)
        Dim dict As New Dictionary(Of String, ICmd)(StringComparer.Ordinal)
        For Each oType As Type In GetType(CmdTable).Assembly.GetTypes()
            For Each oAttr As CmdAttribute In oType.GetCustomAttributes(GetType(CmdAttribute), False)
                dict.Add(oAttr.Code, CType(Activator.CreateInstance(oType), ICmd))
            Next
        Next
        Return dict
    End Function

End Module
