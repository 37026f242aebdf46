' Stand-in for the broker trading bars (tordaNoBarTrade.BarTrade_NewDesign,
' tordaNoBarTrade.User_Control.ucAutoTrade, eFinBarTrade.BarTrade_NewDesign, BarTrade_Horizontal and
' BarTrade2): controls of a broker's trading system that can't be had. Each is a plain control that
' shows the current symbol and account, keeps what the shell hands it, and answers as a user who is
' not logged in to a broker: no load completes, no PIN verifies, no order is sent, no credit or
' equity is known. The events are those the shell handles; with no broker they are not raised.
Namespace tordaNoBarTrade
    ''' <summary>What every trading bar shares: the events the shell handles and a status line.</summary>
    Public MustInherit Class BarTradeStandIn
        Inherits UserControl

        Public Const NotLoggedIn As String = "Not logged in to a broker"

        Public Event OnLoadInfoComplete(ds As DataSet)
        Public Event OnStartMain()
        Public Event OnLogin()
        Public Event OnLogout()
        Public Event OnSessionLock(isLock As Boolean, message As String)
        Public Event OnStockChanged(stock As String)
        Public Event OnAccountChanged(account As String, accountType As String)
        Public Event OnMouseDown()
        Public Event OnMsgLog(message As String)

        Private ReadOnly m_Status As New Label
        Protected Symbol As String = ""
        Protected Account As String = ""

        Protected Sub New()
            m_Status.Dock = DockStyle.Fill
            m_Status.TextAlign = ContentAlignment.MiddleCenter
            Controls.Add(m_Status)
            AddHandler m_Status.MouseDown, Sub() RaiseEvent OnMouseDown()
            ShowStatus(NotLoggedIn)
        End Sub

        Protected Sub ShowStatus(message As String)
            m_Status.Text = If(Symbol <> "", Symbol & "  ", "") & If(Account <> "", "[" & Account & "]  ", "") & message
        End Sub

        Public Sub SetCurrentStock(stock As String)
            Symbol = stock
            ShowStatus(NotLoggedIn)
        End Sub

        ''' <summary>A one-click order needs a broker login, so none is placed.</summary>
        Public Sub SetSmartOneClick(side As String, stock As String, price As String, volume As Long)
            Symbol = stock
            ShowStatus(NotLoggedIn & ": no " & If(side = "B", "buy", "sell") & " order at " & price)
        End Sub

        Public Sub SetSessionLock(isLock As Boolean)
            ShowStatus(If(isLock, "Session locked", NotLoggedIn))
        End Sub
    End Class

    ''' <summary>The main node of the broker bar; the shell asks it for PIN, equity and credit.</summary>
    Public Class BarTrade_NewDesign
        Inherits BarTradeStandIn

        Private m_Param As String = ""
        Private m_ParentForm As Form

        Public Property Default_Font As Font
            Get
                Return Font
            End Get
            Set(value As Font)
                Font = value
            End Set
        End Property
        Public Property MainNode As Boolean = True
        Public ReadOnly Property loadInfoComplete As Boolean = False
        Public ReadOnly Property BSBoxSavePincode As Boolean = False

        ''' <summary>Keeps the "key=value;..." parameters; with no broker the load never completes.</summary>
        Public Sub Init(ParamArray param() As String)
            If param.Length > 0 Then m_Param = String.Join(";", param)
            ShowStatus(NotLoggedIn)
        End Sub

        Public Sub UnInit(closing As Boolean)
            m_Param = ""
        End Sub

        Public Sub SetParentForm(parent As Form)
            m_ParentForm = parent
        End Sub

        Public Sub StartMainNode()
            MainNode = True
        End Sub

        Public Sub SwitchAccount(accountNo As String, accountType As String)
            Account = accountNo
            ShowStatus(NotLoggedIn)
        End Sub

        Public Sub SetLogout()
            Account = ""
            ShowStatus(NotLoggedIn)
        End Sub

        Public Function VerifyPincode(pin As String, ByRef errorDesc As String) As Boolean
            errorDesc = NotLoggedIn
            Return False
        End Function

        Public Function GetEquity(stock As String) As String
            Return "0"
        End Function

        ''' <summary>No credit is known without a login.</summary>
        Public Function GetCredit(accountId As String, stock As String, isNvdr As Boolean) As DataSet
            Return Nothing
        End Function
    End Class

    Namespace User_Control
        ''' <summary>The auto-trade panel.</summary>
        Public Class ucAutoTrade
            Inherits BarTradeStandIn

            Public Property IsSetStockComplete As Boolean

            Public Sub SetCurrentSymbol(stock As String)
                SetCurrentStock(stock)
                IsSetStockComplete = True
            End Sub

            Public Sub Reload()
                ShowStatus(NotLoggedIn)
            End Sub

            Public Sub InitAccount()
                Account = ""
                ShowStatus(NotLoggedIn)
            End Sub

            Public Sub SetSwitchAccount()
                InitAccount()
            End Sub
        End Class
    End Namespace
End Namespace

Namespace eFinBarTrade
    ''' <summary>The same bar under the other broker's name, fed real-time lines and status.</summary>
    Public Class BarTrade_NewDesign
        Inherits Global.tordaNoBarTrade.BarTrade_NewDesign

        Public Sub DataIn(message As String)
        End Sub

        Public Sub UpdateRealtimeStatus(connected As Boolean, isActive As Boolean)
            ShowStatus(NotLoggedIn & If(connected, "", " (real-time off)"))
        End Sub
    End Class

    ''' <summary>The horizontal bar in the main window.</summary>
    Public Class BarTrade_Horizontal
        Inherits Global.tordaNoBarTrade.BarTradeStandIn

        Public Property BarTradeFont As Font
            Get
                Return Font
            End Get
            Set(value As Font)
                Font = value
            End Set
        End Property
    End Class

    ''' <summary>The account information panel.</summary>
    Public Class BarTrade2
        Inherits Global.tordaNoBarTrade.BarTradeStandIn

        Public Sub SelectMenu(menu As String)
            ShowStatus(NotLoggedIn & ": " & menu)
        End Sub

        Public Sub SetFontSize(fontName As String, fontSize As Single)
            Font = New Font(fontName, fontSize)
        End Sub

        ''' <summary>The shell's account data; without a login there is none to show.</summary>
        Public Sub UpdateInfo(info As DataSet)
            ShowStatus(NotLoggedIn)
        End Sub
    End Class
End Namespace
