' Members of the main window for the broker trading bars that the trade windows call and that no
' part of mdiPortal declared. The bars themselves are stand-ins (stubs/BarTrade) that answer as a
' user who is not logged in.

Partial Public Class mdiPortal

    ''' <summary>The broker login window (trade bar): shown when a trade window needs a logged-in user.</summary>
    Public Sub DisplayefinBarTradeLogin(ByVal strMsg As String, ByVal bShowFormLogin As Boolean)
        If Me.InvokeRequired Then
            Me.Invoke(New DisplayefinBarTradeLoginHandler(AddressOf DisplayefinBarTradeLogin), strMsg, bShowFormLogin)
            Exit Sub
        End If
        If strMsg <> "" Then MsgBox(strMsg, MsgBoxStyle.Exclamation, Text)
        If Not bShowFormLogin Then Exit Sub
        If frmBarTradeLogin Is Nothing OrElse frmBarTradeLogin.IsDisposed Then frmBarTradeLogin = New frmBarTradeMainLoginF
        frmBarTradeLogin.InitTrade()
        frmBarTradeLogin.ShowDialog()
    End Sub

    ''' <summary>The trade bar's start parameter, kept for the other trade windows.</summary>
    Public Sub Initiali2TradeInfoResult(ByVal strParam As String)
        strBarTradeParam = strParam
    End Sub

    ''' <summary>At start: with the eFinTrade permission the trade bar of the main window is made.</summary>
    Private Sub InitialEFINTrade()
        If dictPermission.ContainsKey(FeatureType.eFinTrade) AndAlso BarTradeMain Is Nothing Then
            BarTradeMain = New tordaNoBarTrade.BarTrade_NewDesign
            BarTradeMain.SetParentForm(Me)
        End If
    End Sub

#Region "Session lock: a bar locked by the broker locks every trade bar"

    Public Sub efinBarTradeOnSessionLock(ByVal isLock As Boolean, ByVal message As String, ByVal bFromMain As Boolean)
        If isLock AndAlso message <> "" Then MsgBox(message, MsgBoxStyle.Exclamation, Text)
        efinBarTradeOnSessionLockProcess(message, Not isLock)
    End Sub

    ''' <summary>Every trade bar takes the state: unlocked (logged in again) or locked.</summary>
    Public Sub efinBarTradeOnSessionLockProcess(ByVal message As String, ByVal bUnlock As Boolean)
        Try
            If BarTradeMain IsNot Nothing Then BarTradeMain.SetSessionLock(Not bUnlock)
            If BarTrade1 IsNot Nothing Then BarTrade1.SetSessionLock(Not bUnlock)
            For Each oTemplate As Template In TemplateList.Templates
                For Each oModule As ModuleController In oTemplate.Windows
                    If oModule.FeatureTypeId = FeatureType.efinTradeBuySellWidget AndAlso oModule.Form IsNot Nothing Then
                        CType(oModule.Form, efinTradeBuySellWidgetF).wcefinBarTrade1.SetSessionLock(Not bUnlock)
                    End If
                Next
            Next
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Sub tordanoBarTradeOnSessionLock(ByVal isLock As Boolean, ByVal message As String, ByVal bFromMain As Boolean)
        efinBarTradeOnSessionLock(isLock, message, bFromMain)
    End Sub

    Public Sub tordanoBarTradeOnSessionLockProcess(ByVal message As String, ByVal bUnlock As Boolean)
        efinBarTradeOnSessionLockProcess(message, bUnlock)
    End Sub

#End Region

End Class
