' A Windows Forms user control for alert conditions on market feed messages. The user builds
' conditions in an editor of combos, a value box and market check boxes, sees them in a list view,
' and keeps them in a ConditionCollection. Incoming feed text enters DataIn, which parses it with
' a shared Message object, fills the collection's field mappings for the message type and passes
' the derived figures to ConditionTestNew. ConditionTestNew raises OnAlert for each condition that
' ExecuteNew returns. btnSave either adds a condition through AddCondition or rewrites the
' selected ones, depending on FlagAction, and RefreshList rebuilds the list and saves the
' collection. Value thresholds are typed in thousands and stored multiplied by 1000, and memo
' suggestions arrive asynchronously from a web-service call made on the first Load.
Imports System.Threading
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.Serialization

Public Class AlertSettingsControl
    Dim cmbAll As Boolean
    Dim strcmb As String
    Dim bLoaded As Boolean
    ''' <summary>
    ''' Placeholder token that InsertCommand and InsertCommandGroup put into expression text.
    ''' SelectText finds it by its first and last characters ("{" and "}"), so changing the token
    ''' changes what SelectText selects.
    ''' </summary>
    Dim Expr As String = "{expr}"
    Dim m_FilePath As String = ""
    ''' <summary>
    ''' Category code for hot news. DataIn adds a HiddenValue mapping when an NH category field
    ''' contains it, and the HotNews editor path and the default hot-news condition store it as
    ''' their hidden value.
    ''' </summary>
    Private HotNewsID As String = "6700"

    ''' <summary>
    ''' Web-service proxy declared WithEvents so that ws_ReturnValueCompleted receives the result of
    ''' the asynchronous request sent on the first Load. The connection properties below forward
    ''' their values to it.
    ''' </summary>
    Private WithEvents ws As wsRef.Service = Nothing

    ''' <summary>
    ''' Holds either "INSERT" or "UPDATE". btnSave_Click reads it to choose between adding a new
    ''' condition and rewriting the selected ones. Selecting list rows sets UPDATE; New, Load and a
    ''' finished insert set INSERT.
    ''' </summary>
    Private FlagAction As String = "INSERT"
    ''' <summary>
    ''' When False, selection changes in the list do not load a condition into the editor. Hovering
    ''' over the list sets it back to True.
    ''' </summary>
    Public bCanSelectListView As Boolean = True

    ''' <summary>
    ''' Tickers, matched without quotes, whose change, percent change and price are shown in alerts
    ''' with four decimals instead of two. For example, 1234.5 becomes "1,234.5000" rather than
    ''' "1,234.50".
    ''' </summary>
    Public ListOfTFEXInterest As New List(Of String)
    Dim strFormatTFEXInterest As String = "#,##0.0000"
    Dim bDisplayVol As Boolean

    ''' <summary>
    ''' Display text for the BigLot alert type in cmbAlert. ValidateAlert matches its upper-case
    ''' form alongside "BIGLOT".
    ''' </summary>
    Private strExpression_BigLot_BlockTrade As String = "BigLot/BlockTrade"
#Region "Declare Event"
    ''' <summary>
    ''' Raised once for each matched condition. It carries the ticker, the display expression, the
    ''' memo and the formatted figures of the triggering message, all passed as text.
    ''' </summary>
    Event OnAlert(ByVal Symbol As String, ByVal Expression As String, ByVal Memo As String, ByVal strPrice As String, ByVal strPChang As String, ByVal strChang As String, ByVal strValue As String, ByVal strVolume As String, ByVal strTime As String, ByVal strBuySell As String, ByVal strTitleNews As String, ByVal strNewsID As String, ByVal strFrequency As String)
    Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Event HidePopup()
    Event ShowPopup()
#End Region

#Region "Declare NameSpace Property"
    ''' <summary>
    ''' The opener sets this before showing the control so that the next Load keeps the editor
    ''' contents instead of calling ClickButtonNew. Load clears it again, so it covers one Load
    ''' only.
    ''' </summary>
    Public bOpenAlertSetting As Boolean
    Dim strUserId As String = ""
    ''' <summary>
    ''' Stored trimmed and lower-cased, with Nothing becoming "", so " AbC " reads back as "abc".
    ''' DataIn sends a SendErrorMsg for messages without a time only when this value contains "98-".
    ''' </summary>
    Public Property UserId() As String
        Get
            Return strUserId
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                value = ""
            End If
            value = value.Trim.ToLower
            strUserId = value
        End Set
    End Property
    Dim _SymbolList As String
    ''' <summary>
    ''' Holds the user's conditions, the per-message field mappings that DataIn fills, and the saved
    ''' alert sound, popup and popup-style settings. Most edits in this control end with its Save.
    ''' </summary>
    Public _ConditionList As New ConditionCollection
    Public _SaveConditionList As New ConditionCollection

    Private oPupUpStyle As PopupStyle = PopupStyle.PopUpOutSide
    Public Property PopUpStyle() As PopupStyle
        Get
            Return oPupUpStyle
        End Get
        Set(ByVal value As PopupStyle)
            oPupUpStyle = value
        End Set
    End Property

    Public Property DisplayVolume() As Boolean
        Get
            Return bDisplayVol
        End Get
        Set(ByVal value As Boolean)
            bDisplayVol = value
        End Set
    End Property

    ''' <summary>
    ''' Category codes whose news DataIn drops. The property hands out the list reference itself, so
    ''' additions the caller makes afterwards apply to the next message.
    ''' </summary>
    Public Property ExceptCatgory() As List(Of String)
        Get
            Return _ExceptCatgory
        End Get
        Set(ByVal value As List(Of String))
            _ExceptCatgory = value
        End Set
    End Property

    Public Property FilePath() As String
        Get
            Return m_FilePath
        End Get
        Set(ByVal value As String)
            m_FilePath = value
        End Set
    End Property

    Private Property Mode() As Condition.ConditionModes
        Get
            Return _Mode
        End Get
        Set(ByVal value As Condition.ConditionModes)
            _Mode = value
        End Set
    End Property

    ''' <summary>
    ''' Pushes a new value into cmbSymbol's text only when it differs from the stored one. Setting
    ''' the same value again therefore does not fire cmbSymbol_TextChanged.
    ''' </summary>
    Public Property SymbolList() As String
        Get
            Return m_SymbolList
        End Get
        Set(ByVal value As String)
            If value <> m_SymbolList Then
                cmbSymbol.Text = value
                m_SymbolList = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Switches cmbSymbol between a drop-down with suggestions and a simple box without
    ''' auto-complete. Before the first Load the value is only stored, and Load applies it.
    ''' </summary>
    Public Property AutoComplete() As Boolean
        Get
            Return m_AutoComplete
        End Get
        Set(ByVal value As Boolean)
            m_AutoComplete = value
            If bLoaded Then
                initialAutoComplete()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Exposes the symbol combo itself so the host can fill or replace its items.
    ''' </summary>
    Public Property ComboBox() As System.Windows.Forms.ComboBox
        Get
            Return cmbSymbol
        End Get
        Set(ByVal value As System.Windows.Forms.ComboBox)
            cmbSymbol = value
        End Set
    End Property

    ''' <summary>
    ''' Forwards a changed address to the web-service proxy. Assigning the same value again does
    ''' nothing.
    ''' </summary>
    Public Property URL() As Object
        Get
            Return m_URL
        End Get
        Set(ByVal value As Object)
            If m_URL <> value Then
                m_URL = value
                ws.Url = m_URL
            End If
        End Set
    End Property

    Public Property KeyAuth() As Object
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal value As Object)
            m_KeyAuth = value
        End Set
    End Property

    ''' <summary>
    ''' Write-only connection settings forwarded to the proxy. This one assigns without checking ws;
    ''' the ones below skip the assignment when ws is Nothing.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            ws.Proxy = value
        End Set
    End Property

    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            If Not ws Is Nothing Then
                ws.Timeout = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            If Not ws Is Nothing Then
                ws.MyKeepAlive = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            If Not ws Is Nothing Then
                ws.SoapVersion = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion() As System.Version
        Set(ByVal value As System.Version)
            If Not ws Is Nothing Then
                ws.MyHttpVersion = value
            End If
        End Set
    End Property
#End Region

    Dim m_AutoComplete As Boolean = True
    Private m_SymbolList As String = ""
    ''' <summary>
    ''' Authorization key sent as the first argument of the memo request on the first Load. It can
    ''' be replaced through KeyAuth.
    ''' </summary>
    Private m_KeyAuth As String = "YOUR_KEY_AUTH"
    Private m_URL As String = ""
    ''' <summary>
    ''' Either Normal or Advance. tabNormal_Enter sets Normal, and btnSave builds field-based
    ''' conditions only in Normal mode.
    ''' </summary>
    Dim _Mode As Condition.ConditionModes = Condition.ConditionModes.Normal

    Public Sub New()

        ' After InitializeComponent, the constructing thread's culture is forced to en-US. CDbl,
        ' CDate and Format on that thread then read and write numbers with "." decimals whatever
        ' the machine's regional settings.
        Try
            ' This call is required by the Windows Form Designer.
            InitializeComponent()
            ' Add any initialization after the InitializeComponent() call.

            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")

            ' Fills cmbAlert from the AlertTypes values, skipping Custom and relabelling PChange,
            ' Change and BigLot for display. btnSave and the list selection cast between
            ' SelectedIndex and AlertTypes directly, so this item order has to line up with the
            ' enum's numeric values.
            For Each e As [Enum] In [Enum].GetValues(GetType(Condition.AlertTypes))
                If e.ToString = Condition.AlertTypes.Custom.ToString = False Then
                    If e.ToString.ToUpper = "PCHANGE" Then
                        cmbAlert.Items.Add("%Chg")
                    ElseIf e.ToString.ToUpper = "CHANGE" Then
                        cmbAlert.Items.Add("Chg")
                    ElseIf e.ToString.ToUpper = "BIGLOT" Then
                        cmbAlert.Items.Add(strExpression_BigLot_BlockTrade)
                    Else
                        cmbAlert.Items.Add(e.ToString)
                    End If

                End If

            Next

            ' cmbOperator.SelectedIndex elsewhere refers to this order: 0 is ">=", 1 is "<=" and 2
            ' is "=".
            cmbOperator.Items.Add(">=")
            cmbOperator.Items.Add("<=")
            cmbOperator.Items.Add("=")

            ' The proxy is created last. If anything above throws, ws stays Nothing and the
            ' guarded connection setters do nothing.
            ws = New wsRef.Service

        Catch ex As Exception
            ' Errors go to DetectErrorMsg with the declaring type and method signature as the
            ' location. Most methods below report the same way.
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try

    End Sub

#Region "Sub Private"
    ''' <summary>
    ''' Disables every editor field after the symbol box. It runs when the symbol is cleared, before
    ''' a list row is loaded, and from ClearData.
    ''' </summary>
    Private Sub ResetDisabled()
        Try

            Me.cmbAlert.Enabled = False
            Me.cmbOperator.Enabled = False
            Me.txtValue.Enabled = False
            Me.cmbMemo.Enabled = False
            Me.cmbFrequancy.Enabled = False

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Enables the next editor fields once a symbol is typed: cmbAlert as soon as there is text,
    ''' and cmbOperator as well when an alert type other than News or HotNews is chosen. An empty
    ''' symbol disables the rest through ResetDisabled.
    ''' </summary>
    Private Sub ValidateSymbol()
        Try

            If Me.cmbSymbol.Text.Length > 0 Then
                Me.cmbAlert.Enabled = True
                If Me.cmbAlert.Text.Length > 0 Then
                    If (Me.cmbAlert.SelectedItem <> "News" AndAlso Me.cmbAlert.SelectedItem <> "HotNews") Then
                        Me.cmbOperator.Enabled = True
                    End If
                End If
            Else
                ResetDisabled()
            End If
            ' "ALL SYMBOL" shows both market check boxes ticked, so a new condition covers both
            ' message types. Any other symbol hides them, and btnSave reads hidden boxes as no
            ' market restriction.
            If Me.cmbSymbol.Text.ToUpper = "ALL SYMBOL" Then
                Me.chkSet.Show()
                Me.chkTfex.Show()
                Me.chkSet.Checked = True
                Me.chkTfex.Checked = True
                Me.chkSet.Enabled = True
                Me.chkTfex.Enabled = True

            Else
                Me.chkSet.Hide()
                Me.chkTfex.Hide()
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adjusts the editor to the chosen alert type. News types need no operator or value, so memo,
    ''' frequency and Save open at once. Value and Volume need an operator and a value first and
    ''' show a unit label. BigLot needs neither operator nor value.
    ''' </summary>
    Private Sub ValidateAlert()
        Try

            ' AndAlso binds tighter than OrElse, so this reads "nothing selected, or non-empty
            ' text other than Custom". Only Custom text, or empty text with an item selected,
            ' reaches the Else branch.
            If Me.cmbAlert.SelectedIndex = -1 OrElse Me.cmbAlert.Text.Length > 0 AndAlso Me.cmbAlert.Text <> Condition.AlertTypes.Custom.ToString Then
                Select Case Me.cmbAlert.Text.ToUpper
                    Case "NEWS"
                        Me.cmbSymbol.Enabled = True
                        Me.txtHiddenValue.Text = ""
                        Me.txtValue.Text = ""
                        Me.cmbOperator.SelectedIndex = -1
                        Me.cmbOperator.Enabled = False
                        Me.txtValue.Enabled = False

                        Me.cmbMemo.Enabled = True
                        Me.cmbFrequancy.Enabled = True
                        Me.cmbMemo.Focus()


                        Me.btnSave.Enabled = True
                        Me.chkSet.Enabled = False
                        Me.chkTfex.Enabled = False
                        Me.lblUnit.Visible = False
                    Case "HOTNEWS"
                        Me.cmbSymbol.Enabled = False
                        ' HotNews applies to every symbol, so the symbol is forced to "ALL SYMBOL"
                        ' and locked. The hidden value carries HotNewsID, which AddCondition
                        ' stores on the condition.
                        Me.cmbSymbol.SelectedItem = "ALL SYMBOL"
                        Me.txtHiddenValue.Text = Me.HotNewsID
                        Me.cmbOperator.SelectedIndex = -1
                        Me.cmbOperator.Enabled = False
                        Me.txtValue.Text = ""
                        Me.txtValue.Enabled = False

                        Me.cmbMemo.Enabled = True
                        Me.cmbFrequancy.Enabled = True
                        Me.cmbMemo.Focus()


                        Me.btnSave.Enabled = True
                        Me.chkSet.Enabled = False
                        Me.chkTfex.Enabled = False
                        Me.lblUnit.Visible = False
                    ' Value thresholds are typed in thousands, hence the "K" unit. AddCondition
                    ' and btnSave multiply the typed number by 1000.
                    Case "VALUE"
                        Me.txtHiddenValue.Text = ""
                        Me.cmbSymbol.Enabled = True
                        Me.cmbOperator.Enabled = True
                        Me.cmbMemo.Enabled = False
                        Me.cmbFrequancy.Enabled = False
                        Me.chkSet.Enabled = True
                        Me.chkTfex.Enabled = True
                        Me.lblUnit.Visible = True
                        Me.lblUnit.Text = "K฿"

                    Case "VOLUME"
                        Me.txtHiddenValue.Text = ""
                        Me.cmbSymbol.Enabled = True
                        Me.cmbOperator.Enabled = True
                        Me.cmbMemo.Enabled = False
                        Me.cmbFrequancy.Enabled = False
                        Me.chkSet.Enabled = True
                        Me.chkTfex.Enabled = True
                        Me.lblUnit.Visible = True
                        Me.lblUnit.Text = "Share(s)/Contract(s)"
                    ' Matches both the raw enum name and the upper-cased display label from
                    ' strExpression_BigLot_BlockTrade.
                    Case "BIGLOT", "BIGLOT/BLOCKTRADE"
                        Me.txtHiddenValue.Text = ""
                        Me.cmbSymbol.Enabled = True
                        Me.cmbOperator.Enabled = False
                        Me.cmbOperator.SelectedIndex = -1
                        Me.txtValue.Enabled = False
                        Me.txtValue.Text = ""

                        Me.cmbMemo.Enabled = True
                        Me.cmbFrequancy.Enabled = True

                        Me.chkSet.Enabled = True
                        Me.chkTfex.Enabled = True

                        lblUnit.Visible = False
                        Me.btnSave.Enabled = True
                    Case Else
                        Me.txtHiddenValue.Text = ""
                        Me.cmbSymbol.Enabled = True
                        Me.cmbOperator.Enabled = True
                        Me.cmbMemo.Enabled = False
                        Me.cmbFrequancy.Enabled = False
                        Me.chkSet.Enabled = True
                        Me.chkTfex.Enabled = True
                        Me.lblUnit.Visible = False
                End Select
                If Me.cmbOperator.Text.Length > 0 And Me.cmbOperator.SelectedIndex > 0 Then
                    Me.txtValue.Enabled = True
                End If
            Else
                ' Custom alerts are not edited on this tab, so another tab is shown and the alert
                ' combo is disabled.
                Me.tabRuleSetting.SelectTab(1)
                Me.cmbAlert.Enabled = False
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies m_AutoComplete to cmbSymbol. It is called from Load and, once the control is loaded,
    ''' from the AutoComplete setter.
    ''' </summary>
    Private Sub initialAutoComplete()

        Dim i As Int32 = 0
        Try
            If m_AutoComplete = True Then
                Me.cmbSymbol.DropDownStyle = ComboBoxStyle.DropDown
                Me.cmbSymbol.AutoCompleteMode = AutoCompleteMode.Suggest
            Else
                Me.cmbSymbol.DropDownStyle = ComboBoxStyle.Simple
                Me.cmbSymbol.AutoCompleteMode = AutoCompleteMode.None
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Date of the last re-arm, in yyyy-MM-dd form. It starts empty, so the first DataIn call
    ''' re-arms every condition.
    ''' </summary>
    Private strCurDate As String = "" 'Set initial class variables

    ''' <summary>
    ''' Runs at the start of each DataIn. On the first message of a new calendar day it sets
    ''' ActiveAlert back to True on every condition. Errors are swallowed so that a failure here
    ''' does not stop the message from being processed.
    ''' </summary>
    Private Sub ResetForAlertAgian()
        Dim [cDate] As String
        Try
            [cDate] = Now.ToString("yyyy-MM-dd")

            If [cDate] <> strCurDate Then
                strCurDate = [cDate]
                'Loop ค่า Conditions
                For Each cond As Condition In _ConditionList.Conditions
                    cond.ActiveAlert = True
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Sub Public"
    ''' <summary>
    ''' Backing list for ExceptCatgory; it starts empty, so no news is filtered until the host adds
    ''' codes.
    ''' </summary>
    Dim _ExceptCatgory As New List(Of String)
    ''' <summary>
    ''' Entry point for one feed message. It re-arms conditions daily, parses the text with oMsg,
    ''' fills _ConditionList.Mappings and the display figures according to the message type,
    ''' normalizes the time and then calls ConditionTestNew. Unknown types, filtered news and
    ''' unusable PD or 3G messages return without any test.
    ''' </summary>
    Public Sub DataIn(ByVal Text As String)
        ResetForAlertAgian()
        Dim strSymbol As String
        Dim strPrice As String
        Dim strPChang As String
        Dim strChang As String
        Dim strTime As String
        Dim strValue As String
        Dim strVolume As String
        Dim strExpire As String
        Dim strValueDate As String
        Dim strMsgType As String
        Dim decBoardLot As String
        Dim strTimestamp As String
        Dim strNH As String()
        Dim strNewsId As String
        Dim strSummary As String
        Dim strTitleNews As String
        Dim strValString As String
        Dim i As Integer
        Dim MsgNewsID As String

        Try

            strSymbol = ""
            strChang = ""
            strPChang = ""
            strPrice = ""
            strValue = ""
            strVolume = ""
            strValueDate = ""
            strExpire = ""
            strTime = ""
            strMsgType = ""
            ' Defaults to 1 for the message types that carry no board lot.
            decBoardLot = 1
            strTimestamp = ""
            strTitleNews = ""
            strNewsId = ""
            strSummary = ""

            ' Mappings are rebuilt for each message. Clearing them first keeps a field from the
            ' previous message out of this one's evaluation.
            _ConditionList.Mappings.Clear()

            If Text Is Nothing Then Text = ""
            Text = Text.Trim

            ' oMsg is shared by all calls, so its parsed fields belong to the most recent message.
            ' The Side read in the final call relies on that.
            oMsg.DataInMsg(Text)
            strMsgType = oMsg.MsgType

            Select Case oMsg.MsgType
                Case "LE"
                    ' LE: symbol, change, percent change and last price come from named fields,
                    ' while the board lot is read from the fifth field from the end.
                    strSymbol = oMsg.GetValue(Message.SET_LE.SYMBOL)           'LD
                    strChang = oMsg.GetValue(Message.SET_LE.CHANGE)           'LD
                    strPChang = oMsg.GetValue(Message.SET_LE.PCHG)           'LD
                    strPrice = oMsg.GetValue(Message.SET_LE.LAST)           'LD
                    decBoardLot = oMsg.GetValue(oMsg.GetFieldCount - 5)      'BOARD LOT
                    ' A non-numeric board lot falls back to 100.
                    If IsNumeric(decBoardLot) = False Then decBoardLot = 100

                    ' Value is price times exchanged volume times board lot, and volume is scaled
                    ' to units. For example, last 10, volume 5 and board lot 100 give value 5000
                    ' and volume 500. ConditionTestNew scales both back for display.
                    strValue = oMsg.GetValue(Message.SET_LE.LAST) * oMsg.GetValue(Message.SET_LE.ExcVolume) * decBoardLot
                    strVolume = oMsg.GetValue(Message.SET_LE.ExcVolume) * decBoardLot
                    strTime = oMsg.GetValue(Message.SET_LE.TIME)
                    strTimestamp = oMsg.GetValue(Message.SET_LE.TIMESTAMP)

                    If strTime Is Nothing Then strTime = ""

                    strTime = strTime.Trim
                    ' Diagnostic for user ids containing "98-" only. A message without a time
                    ' raises SendErrorMsg with the raw text, and processing continues with the
                    ' current time filled in later. Each branch that reads a time repeats this
                    ' check.
                    If UserId <> "" AndAlso InStr(UserId, "98-", CompareMethod.Text) > 0 AndAlso strTime = "" Then
                        RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, "Timestamp in msg is empty [ '" & Text & "' ]")
                    End If

                    ' Change and percent change are rounded to two decimals before mapping, so
                    ' 1.256 becomes "1.26". Empty or non-numeric text passes through unchanged.
                    If strChang <> "" AndAlso IsNumeric(strChang) = True Then
                        strChang = CDbl(strChang).ToString("###0.00")
                    End If
                    If strPChang <> "" AndAlso IsNumeric(strPChang) = True Then
                        strPChang = CDbl(strPChang).ToString("###0.00")
                    End If
                    If strPrice <> "" AndAlso IsNumeric(strPrice) = True Then
                        strPrice = CDbl(strPrice)
                    End If

                    ' The symbol is mapped wrapped in double quotes. The ticker passed to OnAlert
                    ' is cond.Tag with the quotes removed again.
                    _ConditionList.Mappings.Add(New FieldMapping("Symbol", """" & strSymbol & """"))
                    _ConditionList.Mappings.Add(New FieldMapping("Change", strChang))
                    _ConditionList.Mappings.Add(New FieldMapping("PChang", strPChang))
                    _ConditionList.Mappings.Add(New FieldMapping("Price", strPrice))
                    _ConditionList.Mappings.Add(New FieldMapping("Value", strValue))
                    _ConditionList.Mappings.Add(New FieldMapping("Volume", strVolume))
                    _ConditionList.Mappings.Add(New FieldMapping("MsgType", strMsgType))

                    'ชื่อหลักทรัพย์;ราคาสุดท้าย(LAST);เปลี่ยนแปลง;%เปลี่ยนแปลง;
                    'มูลค่าซื้อขาย(LAST X VOLUME X Board Lot);ปริมาณซื้อขาย(VOLUME X Board Lot);เวลา;ข่าวน่าสนใจ(News ID)
                Case "NH"
                    ' NH: the CATEGORY field is read into strExpire. It holds comma-separated
                    ' category codes, which are checked below against ExceptCatgory and HotNewsID.
                    MsgNewsID = oMsg.GetValue(Message.NEWS_NH.KEY)
                    strSymbol = oMsg.GetValue(Message.NEWS_NH.SYMBOL)
                    strTime = oMsg.GetValue(Message.NEWS_NH.PostDate)
                    strExpire = oMsg.GetValue(Message.NEWS_NH.CATEGORY)
                    strTitleNews = oMsg.GetValue(Message.NEWS_NH.Title)
                    strNewsId = oMsg.GetValue(Message.NEWS_NH.NewsID)
                    strSummary = oMsg.GetValue(Message.NEWS_NH.SUMMARY)

                    If strTime Is Nothing Then strTime = ""

                    strTime = strTime.Trim
                    If UserId <> "" AndAlso InStr(UserId, "98-", CompareMethod.Text) > 0 AndAlso strTime = "" Then
                        RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, "Timestamp in msg is empty [ '" & Text & "' ]")
                    End If

                    'If NH support Baht/aus ,BSESN
                    If IsNumeric(MsgNewsID) = True AndAlso MsgNewsID > 3000 AndAlso MsgNewsID < 4000 Then
                        ' News whose key is numeric and strictly between 3000 and 4000 ends here,
                        ' with no mapping and no alert.
                        Exit Sub '4036 is FOREX Msg, 4050 is MIU Msg, 4060 is FRIDX Msg
                    End If

                    ' If any one category of the message appears in ExceptCatgory, the whole
                    ' message is dropped.
                    If ExceptCatgory.Count > 0 Then
                        strNH = strExpire.Split(",")
                        For i = 0 To strNH.Length - 1
                            If ExceptCatgory.Contains(strNH(i)) = True Then
                                Exit Sub
                            End If
                        Next
                    End If

                    'Set NewsDateTime Format DD/MM/YY HH:MM:SS
                    Try
                        ' The first eight characters of the post date go through SetValueDate, and
                        ' the news id becomes "id;date;summary" for OnAlert's consumer. Errors in
                        ' this block are swallowed and leave the id and time as they were.
                        If strTime.Length >= 8 Then
                            strValString = strTime.Substring(0, 8)
                            strNewsId = strNewsId & ";" & SetValueDate(strValString) & ";" & strSummary
                        End If
                        ' A 14-character post date shaped "dd/MM/yy HH:mm" keeps only "HH:mm" and
                        ' gets the current second appended without padding, for example "HH:mm:7".
                        ' The block after the Select turns that into HH:mm:ss.
                        If strTime.Length = 14 Then
                            strTime = strTime.Substring(9, 5) & ":" & Now.Second
                        End If
                    Catch ex As Exception
                    End Try

                    _ConditionList.Mappings.Add(New FieldMapping("Symbol", """" & strSymbol & """"))
                    ' News messages map only the symbol, a constant News entry and the message
                    ' type.
                    _ConditionList.Mappings.Add(New FieldMapping("News", "News"))
                    _ConditionList.Mappings.Add(New FieldMapping("MsgType", strMsgType))
                    ' Hot news is recognized by HotNewsID appearing anywhere in the category text,
                    ' ignoring case. That adds the HiddenValue mapping that hot-news conditions
                    ' carry.
                    If InStr(strExpire, HotNewsID, CompareMethod.Text) > 0 Then
                        _ConditionList.Mappings.Add(New FieldMapping("HiddenValue", HotNewsID))
                    End If
                Case "PD"
                    Try
                        Dim strOP As String = ""
                        Dim strSET_PD_PreviousClosing As String = ""

                        ' PD: only messages whose LD_TYPE is "B", in either case, continue.
                        ' Everything else, including an empty type, returns without an alert.
                        strOP = oMsg.GetValue(Message.SET_PD.LD_TYPE)

                        If strOP = "" OrElse strOP.ToUpper <> "B" Then
                            Exit Sub
                        End If

                        strTime = oMsg.GetValue(Message.SET_PD.TIMESTAMP)
                        ' Previous close, board lot and symbol are the last three fields, read by
                        ' position from the end.
                        strSET_PD_PreviousClosing = oMsg.GetValue(oMsg.GetFieldCount - 3)
                        decBoardLot = oMsg.GetValue(oMsg.GetFieldCount - 2)
                        strSymbol = oMsg.GetValue(oMsg.GetFieldCount - 1)

                        strPrice = oMsg.GetValue(Message.SET_PD.LAST_DPRICE)
                        strVolume = oMsg.GetValue(Message.SET_PD.PDVALUE)

                        If strTime Is Nothing Then strTime = ""

                        strTime = strTime.Trim
                        If UserId <> "" AndAlso InStr(UserId, "98-", CompareMethod.Text) > 0 AndAlso strTime = "" Then
                            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, "Timestamp in msg is empty [ '" & Text & "' ]")
                        End If

                        ' An empty symbol, or one equal to the timestamp, marks a malformed
                        ' message, which is dropped.
                        If strSymbol.Trim = "" OrElse strSymbol = strTime Then Exit Sub

                        ' Derived figures are computed only when all four inputs are numeric.
                        ' Price 5.50, volume 10, board lot 100 and previous close 5.00 give value
                        ' 5500, change 0.5 and percent change 10. Otherwise they stay empty.
                        If IsNumeric(strPrice) = True AndAlso IsNumeric(strVolume) = True AndAlso IsNumeric(decBoardLot) = True AndAlso IsNumeric(strSET_PD_PreviousClosing) = True Then
                            strValue = CDbl(strPrice) * CDbl(strVolume) * CDbl(decBoardLot)
                            strChang = CDbl(strPrice) - CDbl(strSET_PD_PreviousClosing)
                            strPChang = CDbl(strChang) * 100 / CDbl(strSET_PD_PreviousClosing)
                            strVolume = strVolume
                        End If


                        ' PD and 3G map only symbol and type. Their computed figures are passed to
                        ' ConditionTestNew but are not added as mappings.
                        _ConditionList.Mappings.Add(New FieldMapping("Symbol", """" & strSymbol & """"))
                        _ConditionList.Mappings.Add(New FieldMapping("MsgType", strMsgType))

                    Catch ex As Exception
                        ' Any error while reading or converting a PD message drops it with neither
                        ' an alert nor a report.
                        Exit Sub
                    End Try
                Case "3S" 'This msg have ONLY SERIES

                    Dim decLastDealPrice As Double = 0

                    strSymbol = oMsg.GetValue(Message.TFEX_3S.SYMBOL)           'LD
                    strChang = oMsg.GetValue(Message.TFEX_3S.CHANGE)           'LD

                    strPrice = oMsg.GetValue(Message.TFEX_3S.LAST)           'LD

                    ' The previous price is rebuilt as last minus change, and percent change is
                    ' measured against it. Last 110 with change 10 gives a base of 100 and 10
                    ' percent. Non-numeric fields throw here, and the outer handler reports the
                    ' error, so no alert is raised.
                    decLastDealPrice = strPrice - strChang

                    strPChang = (oMsg.GetValue(Message.TFEX_3S.CHANGE) * 100 / decLastDealPrice)


                    ' 3S value and volume are taken directly from the message, with no board-lot
                    ' scaling.
                    strValue = oMsg.GetValue(Message.TFEX_3S.LastValue)
                    strVolume = oMsg.GetValue(Message.TFEX_3S.LastVolume)
                    strTime = oMsg.GetValue(Message.TFEX_3S.TIME)
                    strTimestamp = oMsg.GetValue(Message.TFEX_3S.TIMESTAMP)

                    If strTime Is Nothing Then strTime = ""

                    strTime = strTime.Trim
                    If UserId <> "" AndAlso InStr(UserId, "98-", CompareMethod.Text) > 0 AndAlso strTime = "" Then
                        RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, "Timestamp in msg is empty [ '" & Text & "' ]")
                    End If


                    _ConditionList.Mappings.Add(New FieldMapping("Symbol", """" & strSymbol & """"))
                    _ConditionList.Mappings.Add(New FieldMapping("Change", strChang))
                    _ConditionList.Mappings.Add(New FieldMapping("PChang", strPChang))
                    _ConditionList.Mappings.Add(New FieldMapping("Price", strPrice))
                    _ConditionList.Mappings.Add(New FieldMapping("Value", strValue))
                    _ConditionList.Mappings.Add(New FieldMapping("Volume", strVolume))
                    _ConditionList.Mappings.Add(New FieldMapping("MsgType", strMsgType))

                Case "3G"
                    Dim strPreviousClosingPrice As String = ""

                    Try
                        strSymbol = oMsg.GetValue(Message.TFEX_3G.SYMBOL)
                        strPrice = oMsg.GetValue(Message.TFEX_3G.LAST)           'LD
                        strVolume = oMsg.GetValue(Message.TFEX_3G.VOLUME)
                        strTime = oMsg.GetValue(Message.TFEX_3G.TIMESTAMP)


                        ' The previous close is read from the last field only when the raw text
                        ' has more than four ";"-separated parts. Without it, change and percent
                        ' change stay empty.
                        If Text.Split(";").Length > 4 Then
                            strPreviousClosingPrice = oMsg.GetValue(oMsg.GetFieldCount - 1)
                        End If

                        If strTime Is Nothing Then strTime = ""

                        strTime = strTime.Trim
                        If UserId <> "" AndAlso InStr(UserId, "98-", CompareMethod.Text) > 0 AndAlso strTime = "" Then
                            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, "Timestamp in msg is empty [ '" & Text & "' ]")
                        End If

                        If strSymbol.Trim = "" OrElse strSymbol = strTime Then Exit Sub

                        If IsNumeric(strPrice) = True AndAlso IsNumeric(strVolume) = True Then
                            ' 3G value is price times volume with no board lot; for example, 100.5
                            ' times 20 gives 2010.
                            strValue = CDbl(strPrice) * CDbl(strVolume)

                            If IsNumeric(strPreviousClosingPrice) = True Then

                                strChang = CDbl(strPrice) - CDbl(strPreviousClosingPrice)
                                strPChang = CDbl(strChang) * 100 / CDbl(strPreviousClosingPrice)
                            End If

                        End If

                        _ConditionList.Mappings.Add(New FieldMapping("Symbol", """" & strSymbol & """"))
                        _ConditionList.Mappings.Add(New FieldMapping("MsgType", strMsgType))

                    Catch ex As Exception
                        Exit Sub
                    End Try

                ' Any other message type ends here without testing conditions.
                Case Else
                    Exit Sub 'msgtype
            End Select

            ' Times become HH:mm:ss. An empty time takes the current clock and a parsable one is
            ' reformatted, so "3:05:09 PM" gives "15:05:09". An unparsable time is kept as
            ' received because the error is swallowed.
            Try
                If strTime = "" Then
                    strTime = Format(Now, "HH:mm:ss")
                Else
                    strTime = Format(CDate(strTime), "HH:mm:ss")
                End If
            Catch ex As Exception
            End Try


            ' B/S is the trade's side (LE and 3S carry it), not its time.
            ConditionTestNew(strPrice, strPChang, strChang, strValue, strVolume, strTime, If(strMsgType = "LE", oMsg.GetValue(Message.SET_LE.Side), If(strMsgType = "3S", oMsg.GetValue(Message.TFEX_3S.Side), "")), strTitleNews, strNewsId, decBoardLot, strMsgType)
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the host or helper code raise SendErrorMsg through this control.
    ''' </summary>
    Public Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal strErrorMsg As String)
        RaiseEvent SendErrorMsg(strMethodName, strErrorMsg)
    End Sub

    ''' <summary>
    ''' Parser reused by every DataIn call; DataInMsg loads each message into it.
    ''' </summary>
    Dim oMsg As New Message
    ''' <summary>
    ''' Takes the conditions returned by ExecuteNew and raises OnAlert for each one, formatting the
    ''' figures for its ticker first. DataIn calls it only after filling the mappings for the
    ''' current message.
    ''' </summary>
    Public Sub ConditionTestNew(ByVal strPrice As String, ByVal strPChang As String, ByVal strChang As String, ByVal strValue As String, ByVal strVolume As String, ByVal strTime As String, ByVal strBuySell As String, ByVal strTitleNews As String, ByVal strNewsID As String, ByVal strBoardLot As String, ByVal strMsgType As String)
        Dim strExp As String
        Dim conds As List(Of Condition)
        Dim strIsDerivatives As String
        Dim strTicker As String = ""

        conds = _ConditionList.ExecuteNew()
        strIsDerivatives = ""
        strExp = ""
        Try
            ' Nothing or an empty list means no alert, and Nothing entries inside the list are
            ' skipped.
            If Not conds Is Nothing AndAlso conds.Count > 0 Then
                For Each cond As Condition In conds
                    If cond Is Nothing = False Then
                        If cond.MsgType = "LE" Then
                            strIsDerivatives = " [SET]"
                        ElseIf cond.MsgType = "3S" Then
                            strIsDerivatives = " [TFEX]"
                        Else
                            strIsDerivatives = ""
                        End If
                        'Check Symbol is TFEX and symbol is in item of Interest(TF),if TRUE change format of several item
                        strTicker = Replace(cond.Tag.Trim, """", "")
                        ' Tickers in ListOfTFEXInterest get four decimals. Every other ticker, and
                        ' every ticker when the list is Nothing, gets "0.00" for the changes and
                        ' "#,##0.00" for the price, so 1234.5 becomes "1,234.50". The reformatted
                        ' strings carry over to later conditions in the same call.
                        If Not ListOfTFEXInterest Is Nothing Then
                            If ListOfTFEXInterest.Contains(strTicker) Then
                                If IsNumeric(strChang) Then strChang = Format(CDec(strChang), strFormatTFEXInterest)
                                If IsNumeric(strPChang) Then strPChang = Format(CDec(strPChang), strFormatTFEXInterest)
                                If IsNumeric(strPrice) Then strPrice = Format(CDec(strPrice), strFormatTFEXInterest)
                            Else
                                If IsNumeric(strChang) Then strChang = Format(CDec(strChang), "0.00")
                                If IsNumeric(strPChang) Then strPChang = Format(CDec(strPChang), "0.00")
                                If IsNumeric(strPrice) Then strPrice = Format(CDec(strPrice), "#,##0.00")
                            End If
                        Else 'Not Match any items
                            If IsNumeric(strChang) Then strChang = Format(CDec(strChang), "0.00")
                            If IsNumeric(strPChang) Then strPChang = Format(CDec(strPChang), "0.00")
                            If IsNumeric(strPrice) Then strPrice = Format(CDec(strPrice), "#,##0.00")
                        End If

                        ' Value and volume are scaled on copies, so each condition in the loop
                        ' starts from the unscaled figures. Value is shown in thousands, so 5000
                        ' becomes 5.
                        Dim strAlertValue As String = strValue
                        Dim strAlertVolume As String = strVolume
                        If IsNumeric(strAlertValue) Then strAlertValue = CDec(strAlertValue) / 1000

                        ' For LE with DisplayVolume off, volume is shown in board lots, so 500
                        ' units with a board lot of 100 become 5. Other message types keep the
                        ' figure as received.
                        If strMsgType = "LE" AndAlso DisplayVolume = False AndAlso IsNumeric(strAlertVolume) Then
                            strAlertVolume = CDec(strAlertVolume) / CDec(strBoardLot)
                        End If
                        strExp = cond.Expression
                        ' The expression passes through DisplayValueKBaht so that Value thresholds
                        ' read in thousands. The frequency is sent as its enum name.
                        RaiseEvent OnAlert(Replace(cond.Tag.Trim, """", ""), DisplayValueKBaht(strExp), cond.Memo, strPrice, strPChang, strChang, strAlertValue, strAlertVolume, strTime, strBuySell, strTitleNews, strNewsID, cond.Frequency.ToString)
                    End If
                Next

            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' 2013-06-11 Changed strLTD to strTime
    ''' </summary>
    Public Sub ConditionTest(ByVal strPrice As String, ByVal strPChang As String, ByVal strChang As String, ByVal strValue As String, ByVal strVolume As String, ByVal strTime As String, ByVal strBuySell As String, ByVal strTitleNews As String, ByVal strNewsID As String, ByVal strBoardLot As String, ByVal strMsgType As String)

        ' Single-match form of the test: Execute yields one condition or Nothing, and value and
        ' volume are scaled in place because at most one alert is raised.
        Dim cond As Condition
        Dim strExp As String
        Dim strIsDerivatives As String
        Dim strTicker As String = ""

        cond = _ConditionList.Execute()

        strIsDerivatives = ""
        strExp = ""

        Try
            If Not cond Is Nothing Then
                If cond.MsgType = "LE" Then
                    strIsDerivatives = " [SET]"
                ElseIf cond.MsgType = "3S" Then
                    strIsDerivatives = " [TFEX]"
                Else
                    strIsDerivatives = ""
                End If
                'Check Symbol is TFEX and symbol is in item of Interest(TF),if TRUE change format of several item
                strTicker = Replace(cond.Tag.Trim, """", "")
                If Not ListOfTFEXInterest Is Nothing Then
                    If ListOfTFEXInterest.Contains(strTicker) Then
                        If IsNumeric(strChang) Then strChang = Format(CDec(strChang), strFormatTFEXInterest)
                        If IsNumeric(strPChang) Then strPChang = Format(CDec(strPChang), strFormatTFEXInterest)
                        If IsNumeric(strPrice) Then strPrice = Format(CDec(strPrice), strFormatTFEXInterest)
                    Else
                        If IsNumeric(strChang) Then strChang = Format(CDec(strChang), "0.00")
                        If IsNumeric(strPChang) Then strPChang = Format(CDec(strPChang), "0.00")
                        If IsNumeric(strPrice) Then strPrice = Format(CDec(strPrice), "#,##0.00")
                    End If
                Else 'Not Match any items
                    If IsNumeric(strChang) Then strChang = Format(CDec(strChang), "0.00")
                    If IsNumeric(strPChang) Then strPChang = Format(CDec(strPChang), "0.00")
                    If IsNumeric(strPrice) Then strPrice = Format(CDec(strPrice), "#,##0.00")
                End If

                If IsNumeric(strValue) Then strValue = CDec(strValue) / 1000

                If strMsgType = "LE" AndAlso DisplayVolume = False AndAlso IsNumeric(strVolume) Then
                    strVolume = CDec(strVolume) / CDec(strBoardLot)
                End If
                strExp = cond.Expression
                RaiseEvent OnAlert(Replace(cond.Tag.Trim, """", ""), DisplayValueKBaht(strExp), cond.Memo, strPrice, strPChang, strChang, strValue, strVolume, strTime, strBuySell, strTitleNews, strNewsID, cond.Frequency.ToString)

            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Turns "dd/MM/yy"-shaped text into "yyyy/M/d", with CInt dropping leading zeros, so day "05"
    ''' and month "03" come out as ".../3/5". When the whole text parses as a date, the year comes
    ''' from CDate; otherwise "20" is prefixed to the two-digit year. Any error is reported and
    ''' yields "".
    ''' </summary>
    Private Function SetValueDate(ByVal [DateTime] As String)
        Dim strReturnDate As String
        Dim strDate() As String
        Try
            strDate = DateTime.Split("/")

            If IsDate(DateTime) Then
                strReturnDate = CDate(DateTime).ToString("yyyy") & "/" & CInt(strDate(1)) & "/" & CInt(strDate(0))
            Else
                strReturnDate = "20" & strDate(2).Split(" ")(0) & "/" & CInt(strDate(1)) & "/" & CInt(strDate(0))
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
            strReturnDate = ""
        End Try
        Return strReturnDate
    End Function

    ''' <summary>
    ''' Rewrites a Value condition's expression so that its threshold reads in thousands. "VALUE
    ''' &gt;= 100000" splits at "=" into "VALUE &gt;" and " 100000" and becomes "VALUE &gt;= 100 K"
    ''' followed by the unit character. Text without both VALUE and "=" comes back unchanged, and on
    ''' error the original text is returned.
    ''' </summary>
    Private Function DisplayValueKBaht(ByVal strExpression As String) As String
        'Split Value to K Baht if symbol is ALL SYMBOL, but do nothing if symbol is normal
        'เช่น Symbol("ROTH" And Symbol("ROTH") And (Value > 100,000) -> 100,000 จะโดน / 1000 แสดงเป็น 100 K฿
        Dim strAryFirstDiff() As String = Nothing
        Dim strAryMainExpression() As String = Nothing
        Dim strTempExpression As String

        strTempExpression = strExpression

        Try
            If InStr(strTempExpression.ToUpper, "VALUE", CompareMethod.Text) > 0 AndAlso InStr(strTempExpression.ToUpper, "=", CompareMethod.Text) > 0 Then
                If InStr(strTempExpression.ToUpper, "AND", CompareMethod.Text) > 0 Then
                    ' When AND is present, the whole expression is upper-cased, each AND becomes
                    ' "&", and only the first clause is converted. The second piece is then
                    ' re-attached after " AND ".
                    strTempExpression = strTempExpression.ToUpper.Replace("AND", "&")
                    strAryFirstDiff = strTempExpression.Split("&")
                    strTempExpression = strAryFirstDiff(0)
                End If
                strAryMainExpression = strTempExpression.Split("=")
                If Not strAryMainExpression Is Nothing AndAlso IsNumeric(strAryMainExpression(1)) Then
                    strAryMainExpression(1) = strAryMainExpression(1) / 1000
                    strTempExpression = strAryMainExpression(0) & "= " & strAryMainExpression(1) & " K" & ChrW(&HE3F)
                    If Not strAryFirstDiff Is Nothing AndAlso strAryFirstDiff(1) <> "" Then
                        strTempExpression = strTempExpression & " AND " & strAryFirstDiff(1)
                    End If
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
            Return strExpression
        End Try
        Return strTempExpression
    End Function


    Private Delegate Sub UpdateListHandler(ByVal c As Condition)
    ''' <summary>
    ''' Rewrites the list row already linked to a condition through c.lvitem after an edit. A call
    ''' from another thread is re-posted to the UI thread with Invoke.
    ''' </summary>
    Private Sub UpdateList(ByVal c As Condition)
        Dim lvItem As ListViewItem

        Dim xDetail As String

        Try


            If Me.InvokeRequired = True Then

                Me.Invoke(New UpdateListHandler(AddressOf UpdateList), New Object() {c})

            Else
                xDetail = ""

                If c.MsgType = "LE" Then
                    xDetail = " [SET]"
                ElseIf c.MsgType = "3S" Then
                    xDetail = " [TFEX]"
                Else
                    xDetail = ""
                End If

                ' Relies on AddList having stored the row in c.lvitem. Sub-items 1 to 3 hold the
                ' expression, memo and frequency.
                lvItem = c.lvitem
                If c.AlertType = Condition.AlertTypes.Value Then
                    lvItem.SubItems(1).Text = DisplayValueKBaht(c.Expression)
                Else
                    lvItem.SubItems(1).Text = c.Expression
                End If
                lvItem.SubItems(2).Text = c.Memo
                ' An inactive condition is shown, and stored, as Disable, so the frequency column
                ' and the condition agree.
                If c.Active = False Then
                    c.Frequency = enumFrequency.Disable
                End If
                lvItem.SubItems(3).Text = c.Frequency.ToString

                lvItem.Text = c.Symbol & xDetail
                lvConditions.ListViewItemSorter = lvColumnSorter

            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Delegate Sub AddListHandler(ByVal c As Condition)
    ''' <summary>
    ''' Creates the list row for a condition and links the two both ways (row.Tag to the condition,
    ''' c.lvitem to the row). Selection, removal and UpdateList use this link to find one from the
    ''' other.
    ''' </summary>
    Private Sub AddList(ByVal c As Condition)
        Dim lvItem As ListViewItem
        Dim xDetail As String

        Try

            If Me.InvokeRequired = True Then

                Me.Invoke(New AddListHandler(AddressOf AddList), New Object() {c})

            Else

                xDetail = ""

                If c.MsgType = "LE" Then
                    xDetail = " [SET]"
                ElseIf c.MsgType = "3S" Then
                    xDetail = " [TFEX]"
                Else
                    xDetail = ""
                End If

                lvItem = New ListViewItem
                lvItem.Text = c.Symbol & xDetail
                If c.AlertType = Condition.AlertTypes.Value Then
                    lvItem.SubItems.Add(DisplayValueKBaht(c.Expression))
                Else
                    lvItem.SubItems.Add(c.Expression)
                End If

                lvItem.SubItems.Add(c.Memo)
                If c.Active = False Then
                    c.Frequency = enumFrequency.Disable
                End If
                lvItem.SubItems.Add(c.Frequency.ToString)

                lvItem.Tag = c
                c.lvitem = lvItem

                ' bCheckAll is lowered while the row is added so that lvConditions_ItemChecked
                ' ignores any check event the insertion raises.
                bCheckAll = False
                lvConditions.Items.Add(lvItem)
                bCheckAll = True


                ' Assigning the sorter makes the list sort itself, so the new row takes its sorted
                ' place.
                lvConditions.ListViewItemSorter = lvColumnSorter
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the whole list from the collection with a fresh sorter, then saves the collection
    ''' to FilePath. Removals and portfolio updates go through here, so each of them is persisted at
    ''' once.
    ''' </summary>
    Public Sub RefreshList()
        Dim cond As Condition
        Dim strDetail As String = ""
        Try
            Me.lvConditions.Items.Clear()

            ' A new sorter resets any column sort the user had chosen.
            lvColumnSorter = Nothing
            lvColumnSorter = New ListViewColumnSorter

            For Each cond In _ConditionList.Conditions
                AddList(cond)

            Next

            _ConditionList.Filename = FilePath

            _ConditionList.Save()

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Wraps text in parentheses. With no selection, an empty box gets "({expr})" and a non-empty
    ''' box is wrapped whole. With a selection, only the selection is wrapped, so "a AND b" with "b"
    ''' selected becomes "a AND (b)".
    ''' </summary>
    Private Sub InsertCommandGroup(ByVal WorkingTextBox As TextBox)
        Dim text As String
        Dim FirstDiff As String
        Dim SecondDiff As String
        Dim Temp As String
        Try
            text = WorkingTextBox.SelectedText()
            ' If text is empty then insert byDefault "myText" and set focus on textbox
            If text.Length = 0 Then
                If WorkingTextBox.Text.Length = 0 Then
                    WorkingTextBox.Text &= String.Format("({0})", Expr)
                Else
                    WorkingTextBox.Text = String.Format("({0})", WorkingTextBox.Text)

                End If
            Else
                FirstDiff = ""
                SecondDiff = ""
                Temp = WorkingTextBox.Text
                ' The text before the selection (its first SelectionStart characters) and the text
                ' after it are kept around the wrapped part. Mid returns only what remains when
                ' the requested length runs past the end.
                FirstDiff = Mid(Temp, 1, WorkingTextBox.SelectionStart)
                SecondDiff = Mid(Temp, WorkingTextBox.SelectionStart + WorkingTextBox.SelectionLength + 1, Temp.Length - WorkingTextBox.SelectionStart + WorkingTextBox.SelectionLength + 1)
                WorkingTextBox.Text = String.Format("{0}({1}){2}", FirstDiff, text, SecondDiff)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Appends Symbol to an expression being typed and places Expr placeholders so the next operand
    ''' has a slot. An empty box becomes "{expr}Symbol{expr}", and text ending in a placeholder gets
    ''' Symbol followed by a new placeholder.
    ''' </summary>
    Private Sub InsertCommand(ByVal WorkingTextBox As TextBox, ByVal Symbol As String)
        Try
            If WorkingTextBox.Text.Length = 0 Then
                WorkingTextBox.Text &= String.Format("{0}{1}{2}", Expr, Symbol, Expr)
            Else
                ' Text without any placeholder gets Symbol followed by a placeholder.
                If InStr(WorkingTextBox.Text, Expr, CompareMethod.Text) > 0 Then
                    If Mid(Trim(WorkingTextBox.Text), WorkingTextBox.Text.Length - Expr.Length + 1) = Expr Then
                        WorkingTextBox.Text &= String.Format("{0}{1}", Symbol, Expr)
                    ElseIf Mid(WorkingTextBox.Text, WorkingTextBox.Text.Length - 1, 1) = ")" Then
                        WorkingTextBox.Text &= String.Format("{0}{1}", Symbol, Expr)
                    Else
                        WorkingTextBox.Text &= String.Format("{0}{1}", Expr, Symbol)
                    End If
                Else
                    WorkingTextBox.Text &= String.Format("{0}{1}", Symbol, Expr)
                End If

            End If
            ' The caret moves to the end so typing continues after the inserted text.
            WorkingTextBox.Focus()
            WorkingTextBox.SelectionStart = WorkingTextBox.Text.Length
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Selects the placeholder around the caret by scanning left from Position for its first
    ''' character and right for its last. In "a{expr}b" with Position 4, it finds "{" at 2 and "}"
    ''' at 7 and selects 6 characters from index 1, which is "{expr}". An existing selection or
    ''' Position 0 leaves things as they are, and a missing "}" leaves SecondPos at 0 so nothing is
    ''' selected.
    ''' </summary>
    Private Sub SelectText(ByVal WorkingTextBox As TextBox, ByVal Position As Long)
        Dim FirstPos As Integer
        Dim SecondPos As Integer
        Dim i As Integer
        Dim j As Integer
        Try
            FirstPos = 0
            SecondPos = 0
            ' If something is selected then do nothing
            If Position > 0 And WorkingTextBox.SelectedText.Length = 0 Then
                For i = Position To 1 Step -1
                    If Mid(WorkingTextBox.Text, i, 1) = Mid(Expr, 1, 1) Then
                        ' FirstPos is the zero-based index of "{" and SecondPos the one-based
                        ' index of "}". Their difference is therefore the placeholder's length,
                        ' both braces included.
                        FirstPos = i - 1
                        Exit For
                    End If
                Next
                For j = Position To WorkingTextBox.Text.Length
                    If Mid(WorkingTextBox.Text, j, 1) = Mid(Expr, Expr.Length, 1) Then
                        SecondPos = j
                        Exit For
                    End If
                Next
                If FirstPos >= 0 And SecondPos >= 0 Then
                    If SecondPos > FirstPos Then
                        WorkingTextBox.SelectionStart = FirstPos
                        WorkingTextBox.SelectionLength = SecondPos - FirstPos
                    End If
                End If
            End If
            Exit Sub
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the selection with Symbol, for example a selected placeholder with an operator.
    ''' With nothing selected, Symbol is appended.
    ''' </summary>
    Private Sub ReplaceCommand(ByVal WorkingTextBox As TextBox, ByVal Symbol As String)
        Dim text As String
        Dim Temp As String
        Dim FirstDiff As String
        Dim SecondDiff As String
        Try
            text = WorkingTextBox.SelectedText()
            FirstDiff = ""
            SecondDiff = ""
            Temp = WorkingTextBox.Text
            If text.Length > 0 Then

                FirstDiff = Mid(Temp, 1, WorkingTextBox.SelectionStart)

                SecondDiff = Mid(Temp, WorkingTextBox.SelectionStart + WorkingTextBox.SelectionLength + 1, Temp.Length - WorkingTextBox.SelectionStart + WorkingTextBox.SelectionLength + 1)

                WorkingTextBox.Text = String.Format("{0}{1}{2}", FirstDiff, Symbol, SecondDiff)
            Else
                WorkingTextBox.Text &= String.Format("{0}", Symbol)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a frequency name to enumFrequency, ignoring case and surrounding spaces. An unknown
    ''' name, Nothing or an error yields Continues.
    ''' </summary>
    Private Function GetFrequancyValue(ByVal strName As String) As enumFrequency
        Dim enValue As enumFrequency = enumFrequency.Continues
        Try
            Select Case strName.Trim.ToUpper
                Case enumFrequency.Continues.ToString.ToUpper
                    enValue = enumFrequency.Continues
                    Return enValue
                Case enumFrequency.Disable.ToString.ToUpper
                    enValue = enumFrequency.Disable
                    Return enValue
                Case enumFrequency.Once.ToString.ToUpper
                    enValue = enumFrequency.Once
            End Select

        Catch ex As Exception

        End Try

        Return enValue
    End Function

    ''' <summary>
    ''' Fills cmbFrequancy with one entry per enumFrequency name, each round-tripped through
    ''' GetFrequancyValue, and selects Continues. Elsewhere, frequencies are matched to these
    ''' entries by their ToString text.
    ''' </summary>
    Private Sub InitialFrequancy()
        Dim strFrequancy As String()
        Dim oFrequancy As clsFrequency
        Dim f As Integer
        Dim clsFrequativ As clsFrequency

        Try
            cmbFrequancy.Items.Clear()

            strFrequancy = [Enum].GetNames(GetType(enumFrequency))

            For f = 0 To UBound(strFrequancy)
                clsFrequativ = New clsFrequency
                clsFrequativ.oFrequency = GetFrequancyValue(strFrequancy(f))
                Me.cmbFrequancy.Items.Add(clsFrequativ.oFrequency.ToString)
            Next

            oFrequancy = New clsFrequency
            oFrequancy.oFrequency = enumFrequency.Continues
            cmbFrequancy.SelectedItem = oFrequancy.oFrequency.ToString

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)

        End Try
    End Sub


    ''' <summary>
    ''' Shows each ticked alert-channel check box in bold and the others in regular type. The font
    ''' size comes from CheckBoxAlert1.
    ''' </summary>
    Private Sub SetCheckAlert()
        Dim fBold As New Font(Me.chkSound.Font.Name, Me.CheckBoxAlert1.Font.Size, FontStyle.Bold)
        Dim fRegular As New Font(Me.chkSound.Font.Name, Me.CheckBoxAlert1.Font.Size, FontStyle.Regular)

        If Me.chkSound.Checked Then
            Me.chkSound.Font = fBold
        Else
            Me.chkSound.Font = fRegular
        End If

        If Me.chkPopup.Checked Then
            Me.chkPopup.Font = fBold
        Else
            Me.chkPopup.Font = fRegular
        End If

        If Me.chkPopupNotifier.Checked Then
            Me.chkPopupNotifier.Font = fBold
        Else
            Me.chkPopupNotifier.Font = fRegular
        End If

    End Sub

#End Region

    Private lvColumnSorter As New ListViewColumnSorter()

    ''' <summary>
    ''' Clicking the current sort column flips its order; clicking another column makes it the sort
    ''' column, ascending. Clicks are ignored until the first Load completes.
    ''' </summary>
    Private Sub lvConditions_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvConditions.ColumnClick
        Try
            If bLoaded = True Then

                If (e.Column = lvColumnSorter.SortColumn) Then
                    If (lvColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending) Then
                        lvColumnSorter.Order = System.Windows.Forms.SortOrder.Descending
                    Else
                        lvColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending
                    End If
                Else
                    ' sortercolumn
                    lvColumnSorter.SortColumn = e.Column
                    lvColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending
                End If

                lvConditions.Sort()

            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The first Load does one-time setup guarded by bLoaded. Every Load then resets the editor
    ''' unless the opener set bOpenAlertSetting, and removes the SmartAlert tab.
    ''' </summary>
    Private Sub AlertSettingsControl_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            If bLoaded = False Then
                SetControlText(lblSaveDataSuccess, "")
                initialAutoComplete()
                ' Requests the memo suggestions. The reply arrives later in
                ' ws_ReturnValueCompleted, so cmbMemo can be empty for a moment after loading.
                ws.ReturnValueAsync(m_KeyAuth, "075", "")

                If _ConditionList Is Nothing Then
                    _ConditionList = New ConditionCollection
                End If

                ' The default hot-news condition is added once for each saved collection. Setting
                ' DefaultHotNews and saving keeps it from being added again on later loads.
                If _ConditionList.DefaultHotNews = False OrElse _ConditionList.DefaultHotNews = False Then
                    ' AddCondition clears the fields: those the opener set (SendToAlertSetting) come back after.
                    Dim strSymbol As String = cmbSymbol.Text, strAlert As String = cmbAlert.Text
                    AddCondition("ALL SYMBOL", Condition.ConditionModes.Normal, Condition.AlertTypes.HotNews, "", "", "Default HotNews", "HOTNEWS", "NH", "", HotNewsID, enumFrequency.Continues)
                    cmbSymbol.Text = strSymbol : cmbAlert.Text = strAlert
                    _ConditionList.DefaultHotNews = True
                    _ConditionList.Save()

                End If

                CalComboBoxMemoWidth()

                InitialFrequancy()

                ' Saved flags are applied only when True; a False flag leaves the check box in its
                ' designer state.
                If _ConditionList.AlertSound = True Then
                    chkSound.Checked = _ConditionList.AlertSound
                End If

                If _ConditionList.AlertPopup = True Then
                    chkPopup.Checked = _ConditionList.AlertPopup
                End If

                If _ConditionList.AlertPopupNotifier = True Then
                    chkPopupNotifier.Checked = _ConditionList.AlertPopupNotifier
                End If
                ' The saved popup style is applied before bLoaded is set, so the radio buttons'
                ' change handler neither saves it back nor raises SendSetPopUpStyle.
                PopUpStyle = _ConditionList.AlertPopUpStyle
                SetPopUpStyle()

                FlagAction = "INSERT"

                bLoaded = True
            End If

            ' bOpenAlertSetting is consumed here and suppresses the reset for this Load only.
            If bOpenAlertSetting = False Then
                Me.ClickButtonNew()
            End If
            bOpenAlertSetting = False

            SetCheckAlert()

            tabRuleSetting.TabPages.Remove(SmartAlert)


        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the condition found by symbol, port and operator, then rebuilds the list and saves
    ''' through RefreshList. When nothing matches, nothing happens.
    ''' </summary>
    Public Sub RemoveCondition(ByVal Symbol As String, ByVal UserOperator As String, ByVal PortId As String)
        Dim c As Condition = Nothing
        Try
            c = _ConditionList.GetCondition(Symbol, PortId, UserOperator)
            If Not c Is Nothing Then
                _ConditionList.Conditions.RemoveAt(_ConditionList.Conditions.IndexOf(c))
                RefreshList()

            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a condition or, for an existing portfolio entry whose PortId contains "Port: ", updates
    ''' that entry in place. Value thresholds arrive in thousands and are stored multiplied by 1000,
    ''' so 100 becomes 100000. An empty expression is built from the fields by BuildExpression.
    ''' </summary>
    Public Sub AddCondition(ByVal Symbol As String, ByVal Mode As Condition.ConditionModes, ByVal AlertType As Condition.AlertTypes, ByVal UserOperator As String, ByVal UserValue As String, ByVal Memo As String, Optional ByVal expression As String = "", Optional ByVal MsgType As String = "", Optional ByVal PortId As String = "", Optional ByVal HiddenValue As String = "", Optional ByVal oFrequancy As enumFrequency = enumFrequency.Continues)
        Dim c As Condition
        Dim tmpC As Condition
        Dim ConAryIndex As Integer
        Dim oCon As Condition

        Try

            ' The update path replaces symbol, mode, type, operator, value, port and expression.
            ' It keeps the existing memo, frequency, hidden value and MsgType, and ends with
            ' RefreshList, which also saves.
            If PortId <> "" AndAlso InStr(PortId, "Port: ", CompareMethod.Text) > 0 Then
                tmpC = _ConditionList.GetCondition(Symbol, PortId, UserOperator)
                If Not tmpC Is Nothing Then
                    ConAryIndex = 0
                    ConAryIndex = _ConditionList.Conditions.IndexOf(tmpC)
                    oCon = tmpC
                    oCon.Symbol = Symbol
                    oCon.Mode = Mode
                    oCon.AlertType = AlertType
                    oCon.UserOperator = UserOperator
                    If oCon.AlertType = Condition.AlertTypes.Value AndAlso IsNumeric(UserValue) Then
                        oCon.UserValue = CDbl(UserValue) * 1000
                    Else
                        oCon.UserValue = UserValue
                    End If
                    oCon.PortId = PortId
                    If expression.Length > 0 Then
                        oCon.Expression = expression
                    Else
                        oCon.BuildExpression()
                    End If
                    oCon = Nothing

                    _ConditionList.Conditions.Item(ConAryIndex) = tmpC
                    RefreshList()
                    Exit Sub
                End If
            End If

            c = New Condition
            With c
                .Symbol = Symbol
                ' A portfolio condition created without a memo gets a fixed memo text.
                If Memo = "" AndAlso PortId <> "" AndAlso InStr(PortId, "Port: ", CompareMethod.Text) > 0 Then
                    Memo = "Alert Setting from my Portfolio"
                End If
                .Memo = Memo
                .Mode = Mode
                .AlertType = AlertType
                .UserOperator = UserOperator
                If .AlertType = Condition.AlertTypes.Value AndAlso IsNumeric(UserValue) Then
                    .UserValue = CDbl(UserValue) * 1000
                Else
                    .UserValue = UserValue
                End If
                .MsgType = MsgType
                .PortId = PortId
                .HiddenValue = HiddenValue
                .Frequency = oFrequancy
                ' A condition whose frequency is Disable starts inactive; any other frequency
                ' starts it active.
                If Not .Frequency = enumFrequency.Disable Then
                    .Active = True
                Else
                    .Active = False
                End If

                If expression.Length > 0 Then
                    .Expression = expression
                Else
                    .BuildExpression()
                End If

            End With

            _ConditionList.Conditions.Add(c)
            AddList(c)
            c = Nothing
            ' The new row, last in the list, is focused and selected. That fires
            ' lvConditions_SelectedIndexChanged, which loads the row and sets FlagAction to
            ' UPDATE. ClearData then empties the editor.
            If lvConditions.Items.Count > 0 Then
                lvConditions.Focus()
                lvConditions.Items(lvConditions.Items.Count - 1).Selected = True
            End If
            ClearData()

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

#Region "Button Control"

    ''' <summary>
    ''' Returns the editor to its empty state. Symbol, alert type and operator are unselected, the
    ''' value, memo and hidden value are empty, frequency is Continues, the later fields are
    ''' disabled and Save is off.
    ''' </summary>
    Public Sub ClearData()
        Try
            Me.chkSet.Hide()
            Me.chkTfex.Hide()
            Me.cmbSymbol.SelectedIndex = -1
            Me.cmbSymbol.Text = ""
            Me.cmbAlert.SelectedIndex = -1
            Me.cmbOperator.SelectedIndex = -1
            Me.txtValue.Text = ""
            Me.cmbMemo.Text = ""
            Dim oFrequancy As clsFrequency = New clsFrequency
            oFrequancy.oFrequency = enumFrequency.Continues
            cmbFrequancy.SelectedItem = oFrequancy.oFrequency.ToString
            Me.txtHiddenValue.Text = ""

            ResetDisabled()

            Me.btnSave.Enabled = False
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Removes the condition of every checked row, found through the row's Tag, then rebuilds the
    ''' list and saves. chkSelectAll is unticked with bCheckItem lowered so the untick does not
    ''' touch the rows.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim i As ListViewItem
        Try
            For Each i In lvConditions.Items
                If i.Checked = True Then
                    ' Only the collection changes inside the loop. The list rows are replaced
                    ' afterwards by RefreshList, so iterating lvConditions.Items is unaffected.
                    _ConditionList.Conditions.RemoveAt(_ConditionList.Conditions.IndexOf(CType(i.Tag, Condition)))
                End If
            Next
            Me.btnRemove.Enabled = False
            RefreshList()
            bCheckItem = False
            Me.chkSelectAll.Checked = False
            bCheckItem = True

            ClearData()

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

#End Region

#Region "Action Control"

    Private Delegate Sub SetControlTextHandler(ByVal oitem As Object, ByVal strRet As String)
    ''' <summary>
    ''' Sets the text of a label, status label, tab page, button or form from any thread by
    ''' re-posting through Invoke. Other control types are ignored.
    ''' </summary>
    Public Sub SetControlText(ByVal oitem As Object, ByVal strRet As String)
        Try
            If Me.InvokeRequired = True Then
                Me.Invoke(New SetControlTextHandler(AddressOf SetControlText), New Object() {oitem, strRet})
            Else
                If TypeOf oitem Is Label Then
                    CType(oitem, Label).Text = strRet
                ElseIf TypeOf oitem Is ToolStripStatusLabel Then
                    CType(oitem, ToolStripStatusLabel).Text = strRet
                ElseIf TypeOf oitem Is TabPage Then
                    CType(oitem, TabPage).Text = strRet
                ElseIf TypeOf oitem Is Button Then
                    CType(oitem, Button).Text = strRet
                ElseIf TypeOf oitem Is TabPage Then
                    CType(oitem, TabPage).Text = strRet
                ElseIf TypeOf oitem Is Form Then
                    CType(oitem, Form).Text = strRet
                End If
            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Delegate Sub SetControlVisibleHandler(ByVal oitem As Object, ByVal bRet As Boolean)
    ''' <summary>
    ''' Thread-safe visibility setter for labels, text boxes, panels and buttons, used by the timer
    ''' callback below.
    ''' </summary>
    Private Sub SetControlVisible(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If Me.InvokeRequired = True Then
                Me.Invoke(New SetControlVisibleHandler(AddressOf SetControlVisible), New Object() {oitem, bRet})
            Else

                If TypeOf oitem Is Label Then
                    CType(oitem, Label).Visible = bRet
                ElseIf TypeOf oitem Is TextBox Then
                    CType(oitem, TextBox).Visible = bRet
                ElseIf TypeOf oitem Is Panel Then
                    CType(oitem, Panel).Visible = bRet
                ElseIf TypeOf oitem Is Button Then
                    CType(oitem, Button).Visible = bRet

                End If


            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows a status message and starts a 900 ms timer whose Elapsed handler hides it again. Each
    ''' call creates its own timer.
    ''' </summary>
    Private Sub DisplaySaveResult(ByVal strRet As String)
        Dim tmDisplaySaveResult As System.Timers.Timer

        Try
            Me.SetControlText(lblSaveDataSuccess, strRet)
            Me.SetControlVisible(lblSaveDataSuccess, True)

            ' System.Timers.Timer raises Elapsed on a thread-pool thread. That is why the handler
            ' goes through SetControlVisible and SetControlText instead of touching the label
            ' directly.
            tmDisplaySaveResult = New System.Timers.Timer
            AddHandler tmDisplaySaveResult.Elapsed, AddressOf Me.tmDisplaySaveResult_Elapsed
            tmDisplaySaveResult.Interval = 900
            tmDisplaySaveResult.Start()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Sub tmDisplaySaveResult_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Try
            Me.SetControlVisible(lblSaveDataSuccess, False)
            Me.SetControlText(lblSaveDataSuccess, "")

            ' Stopping the sender makes each timer fire only once.
            CType(sender, System.Timers.Timer).Stop()
            sender = Nothing
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Saves the editor. In UPDATE mode it rewrites every selected condition in place and refreshes
    ''' its row; otherwise it collects the fields and adds a new condition through AddCondition.
    ''' Both paths clear the selection and lock the symbol box until New is clicked.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Dim cond As Condition
        Dim item As ListViewItem
        Dim alertType As Condition.AlertTypes
        Dim Expression As String
        Dim HiddenValue As String
        Dim Memo As String
        Dim MsgID As String
        Dim enFrequency As enumFrequency
        Dim Symbol As String
        Dim [Operator] As String
        Dim Value As String
        Try
            ' With an empty list there is nothing to update, so the save becomes an insert.
            If Me.lvConditions.Items.Count <= 0 Then
                FlagAction = "INSERT"
            End If

            If FlagAction = "UPDATE" Then
                cond = Nothing

                For Each item In Me.lvConditions.SelectedItems
                    cond = CType(item.Tag, Condition)
                    If Me.Mode = Condition.ConditionModes.Normal Then

                        With cond
                            .Symbol = cmbSymbol.Text.ToUpper
                            ' Ticking only one market restricts the condition to that message
                            ' type, "LE" or "3S". Ticking both or neither leaves it open to all
                            ' types.
                            If chkSet.Checked = True AndAlso chkTfex.Checked = False Then
                                .MsgType = "LE"
                            ElseIf chkSet.Checked = False AndAlso chkTfex.Checked = True Then
                                .MsgType = "3S"
                            Else
                                .MsgType = ""
                            End If
                            .Memo = Me.cmbMemo.Text.Trim
                            .Mode = Me.Mode
                            ' The alert type is cast from the combo index, so this depends on the
                            ' item order built in the constructor.
                            .AlertType = Me.cmbAlert.SelectedIndex
                            .UserOperator = cmbOperator.Text
                            ' Value thresholds typed in thousands are stored multiplied by 1000,
                            ' so 2.5 becomes 2500.
                            If .AlertType = Condition.AlertTypes.Value AndAlso IsNumeric(txtValue.Text.Trim) Then
                                .UserValue = CDbl(txtValue.Text) * 1000
                            Else
                                .UserValue = txtValue.Text
                            End If

                            ' Every edit sets ActiveAlert back to True, as the daily reset in
                            ' ResetForAlertAgian does.
                            .ActiveAlert = True
                            .Frequency = GetFrequancyValue(cmbFrequancy.SelectedItem)
                            If Not .Frequency = enumFrequency.Disable Then
                                .Active = True
                            Else
                                .Active = False
                            End If
                            .BuildExpression()
                        End With
                    End If
                    item.Tag = cond
                    UpdateList(cond)

                Next
                ClearData()
                DisplaySaveResult("Edit alert condition is successfully.")


            Else

                Expression = ""
                Memo = ""
                HiddenValue = ""
                MsgID = ""
                enFrequency = enumFrequency.Continues
                ' Create a new condition

                If Me.Mode = Condition.ConditionModes.Normal Then
                    Memo = cmbMemo.Text
                    Symbol = cmbSymbol.Text.ToUpper
                    alertType = Me.cmbAlert.SelectedIndex
                    [Operator] = cmbOperator.Text
                    Value = txtValue.Text
                    HiddenValue = txtHiddenValue.Text
                    enFrequency = GetFrequancyValue(cmbFrequancy.SelectedItem)
                    ' News conditions keep neither operator nor value. HotNews drops only the
                    ' operator, and its value box is already empty after ValidateAlert.
                    If alertType = Condition.AlertTypes.News Then
                        [Operator] = ""
                        Value = ""
                    ElseIf alertType = Condition.AlertTypes.HotNews Then
                        [Operator] = ""
                    End If

                    ' Hidden market boxes (a single symbol) give no type restriction. With both
                    ' boxes ticked, MsgID keeps its initial "".
                    If chkSet.Visible = False AndAlso chkTfex.Visible = False Then
                        MsgID = ""
                    ElseIf chkSet.Checked = True AndAlso chkTfex.Checked = False Then
                        MsgID = "LE"
                    ElseIf chkSet.Checked = False AndAlso chkTfex.Checked = True Then
                        MsgID = "3S"
                    End If

                Else
                    ' In Advance mode the condition is saved as Custom with empty symbol, operator
                    ' and value.
                    alertType = Condition.AlertTypes.Custom
                    [Operator] = ""
                    Value = ""
                    Symbol = ""
                End If
                AddCondition(Symbol, Me.Mode, alertType, [Operator], Value, Memo, Expression, MsgID, "", HiddenValue, enFrequency)
                DisplaySaveResult("Add alert condition is successfully.")
                FlagAction = "INSERT"
            End If
            If Not Me.lvConditions.SelectedItems Is Nothing Then
                Me.lvConditions.SelectedItems.Clear()
            End If
            cmbSymbol.Enabled = False
            lblDescription.Text = "Add new alert setting condition..."
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Sub cmbSymbol_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSymbol.Enter
        Try

            ValidateSymbol()

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Every symbol edit re-runs ValidateSymbol, which enables the following fields and shows or
    ''' hides the market boxes.
    ''' </summary>
    Private Sub cmbSymbol_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSymbol.TextChanged

        Try
            strcmb = Me.cmbSymbol.Text.ToUpper
            ValidateSymbol()

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Typing an alert type and picking one from the list both re-run ValidateAlert.
    ''' </summary>
    Private Sub cmbAlert_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAlert.TextChanged, cmbAlert.SelectedIndexChanged
        Try

            ValidateAlert()

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Choosing any operator opens the value box.
    ''' </summary>
    Private Sub cmbCondition_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbOperator.TextChanged, cmbOperator.SelectedIndexChanged
        Try
            If Me.cmbOperator.Text.Length > 0 Then
                Me.txtValue.Enabled = True
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lets through digits, ".", "-", Backspace and Enter, and blocks a second "." or "-" when the
    ''' text already has one. Every other key is marked handled and never reaches the box.
    ''' </summary>
    Private Sub txtValue_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtValue.KeyPress
        Dim allowedChars As Char()
        Try
            allowedChars = New Char() {"0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c, "-"c, ChrW(Keys.Back), ChrW(Keys.Enter)}
            ' Allowed characters leave through Exit Sub unless they repeat a "." or "-" already
            ' present. The empty branches let such repeats fall through to e.Handled.
            If Array.IndexOf(allowedChars, e.KeyChar) <> -1 Then
                If CStr(e.KeyChar) = "." AndAlso InStr(CType(sender, TextBox).Text, ".") > 0 Then
                ElseIf CStr(e.KeyChar) = "-" AndAlso InStr(CType(sender, TextBox).Text, "-") > 0 Then
                Else
                    Exit Sub
                End If
            End If
            e.Handled = True
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Once a value is typed, memo, frequency and Save become available. Clearing the text does not
    ''' disable them again.
    ''' </summary>
    Private Sub txtValue_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtValue.TextChanged
        Try
            If Me.txtValue.Text.Length > 0 Then
                Me.cmbMemo.Enabled = True
                Me.cmbFrequancy.Enabled = True

                Me.btnSave.Enabled = True
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Sub cmbSymbolAdvance_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Sub txtExpr_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Entering the normal tab switches to Normal mode and re-enables list editing.
    ''' </summary>
    Private Sub tabNormal_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabNormal.Enter
        Try
            Me.Mode = Condition.ConditionModes.Normal
            Me.btnNew.Enabled = True
            Me.chkSelectAll.Enabled = True
            Me.lvConditions.Enabled = True

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Sub tabAdvance_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Me.Mode = Condition.ConditionModes.Advance
            Me.btnRemove.Enabled = False
            Me.btnSave.Enabled = False
            Me.btnNew.Enabled = False
            Me.chkSelectAll.Enabled = False
            Me.lvConditions.Enabled = False
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps btnRemove enabled only while at least one row is checked, and syncs chkSelectAll. It
    ''' is skipped before load and while bulk code has lowered bCheckAll.
    ''' </summary>
    Private Sub lvConditions_ItemChecked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvConditions.ItemChecked
        Try
            If bLoaded = False OrElse bCheckAll = False Then Return

            If Not lvConditions Is Nothing AndAlso lvConditions.CheckedItems.Count > 0 Then
                btnRemove.Enabled = True
            Else
                btnRemove.Enabled = False
            End If

            CheckSelectAll()



        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Hovering over the list re-enables loading selected rows into the editor.
    ''' </summary>
    Private Sub lvConditions_MouseHover(sender As Object, e As EventArgs) Handles lvConditions.MouseHover
        bCanSelectListView = True
    End Sub

    ''' <summary>
    ''' Loads the selected condition into the editor and puts Save into update mode. The condition
    ''' is found by reference against the row's Tag, and the loop stops after the first selected row
    ''' once Save is enabled.
    ''' </summary>
    Private Sub lvConditions_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvConditions.SelectedIndexChanged
        '  Find out which Condition is selected

        Dim ViewItem As ListViewItem
        Dim cond As Condition
        Try
            If Not bCanSelectListView Then Exit Sub

            ' Every selection change, including one that empties the selection, sets FlagAction to
            ' UPDATE.
            FlagAction = "UPDATE"

            For Each ViewItem In lvConditions.SelectedItems

                For Each cond In _ConditionList.Conditions
                    If cond Is ViewItem.Tag Then

                        Me.ResetDisabled()

                        ' The tab is chosen by using the condition's Mode value as a tab index.
                        Me.tabRuleSetting.SelectTab(cond.Mode)


                        If cond.Mode = Condition.ConditionModes.Normal Then
                            If cond.Symbol.Length > 0 Then
                                Me.cmbSymbol.Text = cond.Symbol
                            Else
                                ' An empty symbol is shown as "ALL SYMBOL". Through
                                ' cmbSymbol_TextChanged, that makes ValidateSymbol show and tick
                                ' the market boxes before they are set below.
                                Me.cmbSymbol.Text = "ALL SYMBOL"
                            End If

                            If cond.MsgType = "LE" Then
                                chkSet.Checked = True
                                chkTfex.Checked = False
                            ElseIf cond.MsgType = "3S" Then
                                chkTfex.Checked = True
                                chkSet.Checked = False
                            ElseIf cond.MsgType = "" AndAlso cmbSymbol.Text.ToUpper = "ALL SYMBOL" Then
                                chkSet.Checked = True
                                chkTfex.Checked = True
                            Else
                                chkSet.Checked = False
                                chkTfex.Checked = False
                            End If
                            If cond.AlertType = Condition.AlertTypes.HotNews Then
                                Me.cmbOperator.SelectedIndex = -1
                                Me.cmbOperator.Enabled = False
                                chkSet.Enabled = False
                                chkTfex.Enabled = False
                                Me.txtValue.Text = ""
                                Me.txtValue.Enabled = False
                            ElseIf cond.AlertType = Condition.AlertTypes.News Then
                                Me.cmbSymbol.Enabled = True
                                Me.cmbOperator.SelectedIndex = -1
                                Me.cmbOperator.Enabled = False
                                Me.txtValue.Text = ""
                                Me.txtValue.Enabled = False
                            ElseIf cond.AlertType = Condition.AlertTypes.Value Then
                                Me.cmbSymbol.Enabled = True
                                Me.cmbOperator.Text = cond.UserOperator
                                Me.cmbOperator.Enabled = True
                                If IsNumeric(cond.UserValue) Then
                                    ' Stored thresholds are shown back in thousands, so 2500
                                    ' becomes 2.5.
                                    Me.txtValue.Text = CDbl(cond.UserValue) / 1000
                                End If
                                Me.txtValue.Enabled = True
                            ElseIf cond.AlertType = Condition.AlertTypes.BigLot Then
                                '' Add show memo / alert frequency
                                Me.cmbOperator.Text = ""
                                Me.cmbOperator.Enabled = False
                                Me.txtValue.Text = ""
                                Me.txtValue.Enabled = False
                                Me.cmbMemo.Enabled = True
                                Me.cmbFrequancy.Enabled = True
                            Else
                                Me.cmbSymbol.Enabled = True
                                Me.cmbOperator.Text = cond.UserOperator
                                Me.cmbOperator.Enabled = True
                                Me.txtValue.Text = cond.UserValue
                                Me.txtValue.Enabled = True
                            End If
                            ' Setting the index fires ValidateAlert, which adjusts the fields for
                            ' the alert type after the values above are in place.
                            Me.cmbAlert.SelectedIndex = cond.AlertType
                            Me.cmbAlert.Enabled = True
                            Me.cmbMemo.Text = cond.Memo
                            Me.cmbMemo.Enabled = True

                            Me.cmbFrequancy.Enabled = True
                            Me.cmbFrequancy.SelectedItem = cond.Frequency.ToString
                            Me.lblDescription.Text = "Edit alert setting condition..."

                        End If
                        Me.btnSave.Enabled = True

                        Exit For
                    End If

                Next

                If Me.btnSave.Enabled = True Then
                    Exit For
                End If
            Next

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Feeds a fixed sample message for the chosen index straight into DataIn. The samples include
    ''' LE, NH, PD and 3S messages as well as other types.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged

        Try

            If ComboBox1.SelectedIndex = 0 Then
                DataIn("FOREX,BAHT/AUS;0.04042;0.04042;0.04042;0.04042;0.04042;0;0;9:40:47 AM;2006-05-23 9:40:47 AM")
            ElseIf ComboBox1.SelectedIndex = 1 Then
                DataIn("FRIDX,BSESN;0.04042;0.04042;0.04042;0.04042;0.04042;0;0;9:40:47 AM;2006-05-23 9:40:47 AM")
            ElseIf ComboBox1.SelectedIndex = 2 Then
                DataIn("IS,A;2005-12-13 10:02:38; ;90; ;495.63;3.27;.66;2417;37117000;538024;0;0;0;0;0;0;")
            ElseIf ComboBox1.SelectedIndex = 3 Then
                DataIn("IU,716.41;-6.82;-.94;11624385;83593;1568558000;618557000;638346000;274063000;84;223;87;506.29;A;   ;2005-10-03 16:28:49;1101.08")
            ElseIf ComboBox1.SelectedIndex = 4 Then
                DataIn("LE,BBL;4;10000;110;99;10;12:00:00;50000;101;90;1;2.5;10;1;0.99;99;99;999;B;500;1000;100;50")
            ElseIf ComboBox1.SelectedIndex = 5 Then
                DataIn("LE,PTT;4;10000;110;99;10;12:00:00;50000;101;90;1;2.5;10;1;0.99;99;99;999;B;500;1000;100;50")
            ElseIf ComboBox1.SelectedIndex = 6 Then
                DataIn("MIU,173.39;-.83;-.48;40354;1134;13543000;11037000;1255000;1250000;5;13;8;0.00;S;   ;2005-10-03 16:28:49")
            ElseIf ComboBox1.SelectedIndex = 7 Then
                DataIn("NH,DJAI#ดัชนี ดาวน์โจนส์  เวลา 15:24:42 น.  อยู่ที่ระดับ 11069.06 จุด ลดลง 46.26 จุด#22/02/92 15:24#881993#0200#4700;4708;0;0;0##T#F#0#0#Y")
            ElseIf ComboBox1.SelectedIndex = 8 Then
                DataIn("PD,1;1;1000000;5.00;B;2005-09-17 09:38:34")
            ElseIf ComboBox1.SelectedIndex = 9 Then
                DataIn("3S,S50U07;10:39:52;572.50;572.60;572.40;572.50;50;28625000;7603;28625000;-35.2")
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Sub btnPlus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the popup flag, asks the host to hide any open popup when the flag is turned off, and
    ''' enables or disables the style radio buttons through SetPopUpStyle. The box turns bold when
    ''' ticked.
    ''' </summary>
    Private Sub chkPopup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPopup.CheckedChanged
        If Not _ConditionList Is Nothing Then
            _ConditionList.AlertPopup = chkPopup.Checked
            If _ConditionList.AlertPopup = False Then
                RaiseEvent HidePopup()
            End If
            Me.SetPopUpStyle()
            _ConditionList.Save()
            Try
                If CType(sender, CheckBox).Checked = True Then
                    CType(sender, CheckBox).Font = New Font(CType(sender, CheckBox).Font.Name, CType(sender, CheckBox).Font.Size, FontStyle.Bold)
                Else
                    CType(sender, CheckBox).Font = New Font(CType(sender, CheckBox).Font.Name, CType(sender, CheckBox).Font.Size, FontStyle.Regular)
                End If
            Catch ex As Exception
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Saves the sound flag at once and shows the box in bold when ticked.
    ''' </summary>
    Private Sub chkSound_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSound.CheckedChanged
        If Not _ConditionList Is Nothing Then
            _ConditionList.AlertSound = chkSound.Checked
            _ConditionList.Save()
        End If
        Try
            If CType(sender, CheckBox).Checked = True Then
                CType(sender, CheckBox).Font = New Font(CType(sender, CheckBox).Font.Name, CType(sender, CheckBox).Font.Size, FontStyle.Bold)
            Else
                CType(sender, CheckBox).Font = New Font(CType(sender, CheckBox).Font.Name, CType(sender, CheckBox).Font.Size, FontStyle.Regular)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Saves the popup-notifier flag at once and shows the box in bold when ticked.
    ''' </summary>
    Private Sub chkPopupNotifier_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPopupNotifier.CheckedChanged
        If Not _ConditionList Is Nothing Then
            _ConditionList.AlertPopupNotifier = chkPopupNotifier.Checked
            _ConditionList.Save()
        End If
        Try
            If CType(sender, CheckBox).Checked = True Then
                CType(sender, CheckBox).Font = New Font(CType(sender, CheckBox).Font.Name, CType(sender, CheckBox).Font.Size, FontStyle.Bold)
            Else
                CType(sender, CheckBox).Font = New Font(CType(sender, CheckBox).Font.Name, CType(sender, CheckBox).Font.Size, FontStyle.Regular)
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Raised from btnSetting and ButtonApply so the host can open or apply its e-mail alert
    ''' settings.
    ''' </summary>
    Public Event ApplyEmailAlert()
    Public Event OpenEmailAlert()

    ''' <summary>
    ''' Raised with the new style after the user picks a popup style.
    ''' </summary>
    Public Event SendSetPopUpStyle(ByVal oPopUpStyle As PopupStyle)

    Private Sub btnAlertPopup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAlertPopup.Click
        RaiseEvent ShowPopup()
    End Sub

    ''' <summary>
    ''' Unticking both market boxes hides them and, for ALL SYMBOL, resets the symbol selection.
    ''' </summary>
    Private Sub chkSet_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSet.CheckedChanged
        If chkSet.Checked = False AndAlso chkTfex.Checked = False Then
            Me.chkSet.Hide()
            Me.chkTfex.Hide()
            If cmbSymbol.Text.ToUpper = "ALL SYMBOL" Then
                Me.cmbSymbol.SelectedIndex = -1
            End If

        End If
    End Sub
    Private Sub chkTfex_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTfex.CheckedChanged
        If chkSet.Checked = False AndAlso chkTfex.Checked = False Then
            Me.chkSet.Hide()
            Me.chkTfex.Hide()
            If cmbSymbol.Text.ToUpper = "ALL SYMBOL" Then
                Me.cmbSymbol.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts a new condition from the button: it resets the editor, clears the list selection and
    ''' shows the add caption.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Me.ClickButtonNew()

        If Not Me.lvConditions.SelectedItems Is Nothing Then
            Me.lvConditions.SelectedItems.Clear()
        End If
        lblDescription.Text = "Add new alert setting condition..."
        FlagAction = "INSERT"

    End Sub
    ''' <summary>
    ''' Resets the editor and unticks chkSelectAll; if the box was ticked, chkAll_CheckedChanged
    ''' then unchecks every row. Finally the symbol box gets focus.
    ''' </summary>
    Public Sub ClickButtonNew()
        Try

            ClearData()

            FlagAction = "INSERT"

            Me.cmbSymbol.Enabled = True
            Me.chkSelectAll.Checked = False

            Dim oFrequancy As clsFrequency = New clsFrequency
            oFrequancy.oFrequency = enumFrequency.Continues
            cmbFrequancy.SelectedItem = oFrequancy.oFrequency.ToString

            Me.cmbSymbol.Focus()

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets every row's check to match chkSelectAll unless CheckSelectAll is the one setting the
    ''' box (bCheckItem False). bCheckAll is lowered meanwhile so each row's ItemChecked does not
    ''' re-sync the box in the middle of the loop.
    ''' </summary>
    Private Sub chkAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        Dim item As ListViewItem
        ' SelectAll is not set same as chkAll
        Try
            If Not lvConditions Is Nothing Then
                If bCheckItem Then
                    bCheckAll = False
                    For Each item In lvConditions.Items
                        item.Checked = chkSelectAll.Checked
                    Next
                    bCheckAll = True
                End If

                If Not lvConditions Is Nothing AndAlso lvConditions.CheckedItems.Count > 0 Then
                    btnRemove.Enabled = True
                Else
                    btnRemove.Enabled = False
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Re-entrancy guards between row check events and chkSelectAll. bCheckAll False mutes
    ''' lvConditions_ItemChecked and CheckSelectAll, and bCheckItem False keeps
    ''' chkAll_CheckedChanged from pushing its state to the rows.
    ''' </summary>
    Private bCheckAll As Boolean = True
    Private bCheckItem As Boolean = True
    ''' <summary>
    ''' Ticks chkSelectAll only when every row is checked: 3 of 3 ticks it, while 2 of 3 unticks it.
    ''' bCheckItem is lowered so that setting the box does not recheck the rows.
    ''' </summary>
    Private Sub CheckSelectAll()
        Try
            If bCheckAll Then

                Dim bIsAll As Boolean = True

                bCheckItem = False
                If lvConditions.CheckedItems Is Nothing OrElse lvConditions.CheckedItems.Count <> lvConditions.Items.Count Then
                    bIsAll = False
                End If
                chkSelectAll.Checked = bIsAll
                bCheckItem = True
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Receives the memo suggestions requested on load as one ";"-separated string and replaces
    ''' cmbMemo's items with its parts. An empty reply, or one containing "WS_ERROR", leaves the
    ''' current items in place.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(sender As Object, e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Dim strRet As String
        Dim sw() As String

        Try
            sw = Nothing
            strRet = ""

            strRet = e.Result

            If strRet = "" OrElse InStr(strRet, "WS_ERROR", CompareMethod.Text) > 0 Then
                Exit Sub
            End If

            sw = strRet.Split(";")

            If sw.Length > 0 Then
                cmbMemo.Items.Clear()
                cmbMemo.Items.AddRange(sw)
            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Asks the host to open its e-mail alert settings.
    ''' </summary>
    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles btnSetting.Click

        RaiseEvent OpenEmailAlert()


    End Sub
    Private Sub ButtonApply_Click(sender As Object, e As EventArgs) Handles ButtonApply.Click

        RaiseEvent ApplyEmailAlert()

    End Sub

    ''' <summary>
    ''' The second alert box can be used only while the e-mail box is ticked.
    ''' </summary>
    Private Sub CheckBoxEmail_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxEmail.CheckedChanged
        CheckBoxAlert1.Enabled = CheckBoxEmail.Checked



    End Sub

    Dim bActionProcess As Boolean = True
    ''' <summary>
    ''' Mirrors the saved popup settings on the radio buttons. They are enabled only while popups
    ''' are on, and the checked one follows PopUpStyle.
    ''' </summary>
    Private Sub SetPopUpStyle()
        Try
            If bActionProcess = False Then Exit Sub

            bActionProcess = True
            If _ConditionList.AlertPopup = True Then
                rdbOutside.Enabled = True
                rdbInside.Enabled = True
            Else
                rdbOutside.Enabled = False
                rdbInside.Enabled = False
            End If
            If PopUpStyle = PopupStyle.PopUpInside Then
                rdbOutside.Checked = False
                rdbInside.Checked = True
            Else
                rdbOutside.Checked = True
                rdbInside.Checked = False
            End If


        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        Finally
            bActionProcess = True

        End Try

    End Sub
    ''' <summary>
    ''' After load, the newly checked radio button's Tag becomes the popup style, which is raised to
    ''' the host and saved. Then the bold font marks the active style. Before load only the fonts
    ''' change.
    ''' </summary>
    Private Sub rdbInside_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbOutside.CheckedChanged, rdbInside.CheckedChanged
        If bLoaded AndAlso CType(sender, RadioButton).Checked = True Then
            PopUpStyle = CType(sender, RadioButton).Tag
            RaiseEvent SendSetPopUpStyle(PopUpStyle)
            _ConditionList.AlertPopUpStyle = PopUpStyle
            _ConditionList.Save()
        End If

        Try
            If PopUpStyle = PopupStyle.PopUpInside Then
                rdbOutside.Font = New Font(rdbInside.Font.Name, rdbInside.Font.Size, FontStyle.Regular)
                rdbInside.Font = New Font(rdbInside.Font.Name, rdbInside.Font.Size, FontStyle.Bold)
            Else
                rdbOutside.Font = New Font(rdbInside.Font.Name, rdbInside.Font.Size, FontStyle.Bold)
                rdbInside.Font = New Font(rdbInside.Font.Name, rdbInside.Font.Size, FontStyle.Regular)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Stretches the memo combo to the panel's right edge minus a 30-pixel margin; for example, a
    ''' panel width of 400 with the combo at x 120 gives 250.
    ''' </summary>
    Private Sub CalComboBoxMemoWidth()
        cmbMemo.Width = Panel3.Width - cmbMemo.Location.X - 30
    End Sub
    ''' <summary>
    ''' Recomputes the memo combo's width on every resize.
    ''' </summary>
    Private Sub AlertSettingsControl_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        CalComboBoxMemoWidth()

    End Sub

#End Region
End Class
