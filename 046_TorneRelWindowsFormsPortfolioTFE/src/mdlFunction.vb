''' <summary>
''' Shared members of the part: the control that dialogs and classes report to, error reporting,
''' the commission-tier helpers, the Main grid's column numbers and the warning texts.
''' </summary>
Module mdlFunction

    ''' <summary>The control constructed last; frmSetting reads its strConfigPath.</summary>
    Public frmMainAppRef As wcPortfolioTFEX = Nothing

    ''' <summary>The upper end of an open-ended commission tier ("and more").</summary>
    Public Const MAX_CONTRACT_LIMIT As Integer = 10000

    ' Columns of the Main grid: Symbol, L/S, Date, Price, Contract (then Last, Net, P/L)
    Public Const cSide As Integer = 1
    Public Const cLS As Integer = 2
    Public Const cDateTime As Integer = 3
    Public Const cPrice As Integer = 4
    Public Const cContract As Integer = 5

    Public Const STRING_INVALID_CONTRACT As String = "Invalid contract range: the tiers must not overlap and must cover every contract."
    Public Const STRING_INVALID_STARTEND_CONTRACT As String = "The end contract must not be less than the start contract."
    Public Const STRING_INVALID_COMMISION As String = "Invalid commission."
    Public Const STRING_INVALID_INITIAL_MARGIN As String = "Invalid initial margin."
    Public Const STRING_INVALID_MAINTENANCE_MARGIN As String = "Invalid maintenance margin."
    Public Const STRING_INVALID_CASH_BALANCE As String = "Invalid cash balance."
    Public Const STRING_INVALID_VAT As String = "Invalid VAT."

    Public Sub DetectErrorMsg(ByVal strMethodName As String, ByVal oEx As Exception)
        Try
            If frmMainAppRef IsNot Nothing Then
                frmMainAppRef.SendErrorMsgToMainApp(strMethodName, If(oEx Is Nothing, "", oEx.Message))
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The text of a tier's contract range: "1 - 10", or "11 +" for an open-ended tier.
    ''' </summary>
    Public Function BulidContract(ByVal intMin As Integer, ByVal intMax As Integer) As String
        If intMax >= MAX_CONTRACT_LIMIT Then Return intMin & " +"
        Return intMin & " - " & intMax
    End Function

    ''' <summary>"0" for empty or non-numeric text, else the text unchanged.</summary>
    Public Function ChkVal(ByVal strValue As String) As String
        If strValue Is Nothing OrElse strValue = "" OrElse Not IsNumeric(strValue) Then Return "0"
        Return strValue
    End Function

End Module
