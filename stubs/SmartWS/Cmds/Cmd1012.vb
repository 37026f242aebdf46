' Stands in for: the server's Cmd 1012, which saves a user's choice to start the program with the
' portal (069 mdiPortal SetGeneralConfigProcess sends it when the Options' AutoRun flag is first
' known and when it changes). Param: "userId|flag", the flag True or False as ConvertFlagOption
' gives it. The flag is kept in memory (AutoRun). Reply: the saved "userId|flag", which the program
' writes to its log ("Set AutoRun Complete ..."); a param without a user id answers a WS_ERROR.
<Cmd("1012")>
Public Class Cmd1012
    Implements ICmd

    ''' <summary>Each user's saved AutoRun flag.</summary>
    Public Shared ReadOnly AutoRun As New Concurrent.ConcurrentDictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        If arrParam(0).Trim() = "" OrElse arrParam.Length < 2 Then Throw New ArgumentException("no user in " & oRequest.Param)
        AutoRun(arrParam(0).Trim()) = Boolean.Parse(arrParam(1).Trim())
        Return arrParam(0).Trim() & "|" & AutoRun(arrParam(0).Trim())
    End Function

End Class
