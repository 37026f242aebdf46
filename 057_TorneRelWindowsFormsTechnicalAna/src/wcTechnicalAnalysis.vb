''' <summary>
''' Technical scan: the symbols of a group (market, index or sector) with their indicator columns,
''' RSI(14), SSTOK(9), SSTOD(9) (035 computes them from the daily closes of Cmd 0185) and the previous
''' day's value in thousand baht, listing only the symbols that meet every condition of the chosen
''' criteria. A condition reads "column op value", the value being a number or another column
''' (op: &lt; &gt; &lt;= &gt;= =); ConditionList holds them separated by ";". Default criteria (named with
''' "@") come with the control (dictDefaultCriteria); the user's own are profiles the host saves.
''' </summary>
Public Class wcTechnicalAnalysis
    Inherits UserControl

    ''' <summary>
    ''' Raised from gridScan_Enter each time the grid takes focus.
    ''' </summary>
    Public Shadows Event Activated()
    Public Event Active()
    Public Event Disableloading()
    Public Event EnableLoading()
    Public Event OpenWith(ByVal Symbol As String)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event Drag(ByVal Symbol As String, ByVal Color As Color)
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event AddProfile(ByVal ofrmCondition As frmCondition)
    Public Event RemoveProfile(ByVal strProfileName As String)
    Public Event SelectProfileChange(ByVal strProfile As String)
    Public Event ItemChange(ByVal oConditions As clsConditionCollection)
    Public Event LoadProfile(ByVal strProfileName As String)

    ''' <summary>The indicator columns: display name, 035 code and the line of its result.</summary>
    Public Shared ReadOnly Indicators As New clsConfigCollection With {.ConfigList = New List(Of clsConfig) From {
        New clsConfig With {.Name = "RSI", .TextDisplay = "RSI(14)", .TextSql = "RSI"},
        New clsConfig With {.Name = "SSTO%K", .TextDisplay = "SSTOK(9)", .TextSql = "SSTO"},
        New clsConfig With {.Name = "SSTO%D", .TextDisplay = "SSTOD(9)", .TextSql = "SSTO"},
        New clsConfig With {.Name = "VAL", .TextDisplay = "Prev AccVal(K฿)", .IndicatorType = clsConfig.enumIndicatorType.Value}}}
    ''' <summary>
    ''' The grid's header texts, in cell order. ShowRows fills cells in this order, SymbolAt reads
    ''' the symbol from cell 1, and cell 2 (Last) gets PrevColor. The indicator headers also match
    ''' the TextDisplay keys of Indicators, which ColumnValues writes and ShowRows reads.
    ''' </summary>
    Public Const Columns As String = "No;Symbol;Last;%Chg;RSI(14);SSTOK(9);SSTOD(9);Prev AccVal(K฿)"

    ''' <summary>The criteria that come with the control, by name.</summary>
    Public dictDefaultCriteria As New Dictionary(Of String, clsConditionCollection) From {
        {"@Short Term Speculate", Criteria("SSTOK(9) > SSTOD(9)", "RSI(14) < 70")},
        {"@Oversold", Criteria("RSI(14) < 30")},
        {"@Overbought", Criteria("RSI(14) > 70")}}
    ''' <summary>
    ''' Created once in the constructor and reused: frmCondition hides itself on a user close, and
    ''' this control disposes it.
    ''' </summary>
    Public ReadOnly ofrmCondition As frmCondition
    Public Loaded As Boolean
    ''' <summary>
    ''' These flags and the names below decide which extra groups GroupNames lists and what
    ''' GroupName returns for those groups.
    ''' </summary>
    Public IsSupportSET100FF, IsSupportSET50FF, IsSupportSETTHSIChangeName, IsSupportDRGroup As Boolean
    Public SETTHSIUseName As String = "", SET50FFUseName As String = "", SET100FFUseName As String = ""
    ''' <summary>The period of the bars the indicators use: D (daily).</summary>
    Public Period As String = "D"
    Public PrevColor As Color = Color.Yellow
    Public ValueColor As Color = Color.White

    Public ReadOnly ToolStripMainMenu As New ToolStrip With {.Dock = DockStyle.Top, .GripStyle = ToolStripGripStyle.Hidden}
    Public ReadOnly ComboBoxProfile As New ToolStripComboBox With {.Width = 160}
    Private ReadOnly ComboBoxGroup As New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 100}
    Private WithEvents btnCondition As New ToolStripButton("Condition")
    Private WithEvents gridScan As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .RowHeadersVisible = False, .AllowUserToAddRows = False,
        .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, .EnableHeadersVisualStyles = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
    Private ReadOnly oPicture As New PictureBox With {.Visible = False}
    Private WithEvents WebServices As New Service()
    Private m_KeyAuth As String = ""
    Private m_SymbolGroup As enumSymbolGroupType = enumSymbolGroupType.SET
    Private m_SectorName As String = ""
    Private m_ConditionID As String = ""
    Private m_ConditionList As String = ""
    Private m_FontName As String = "Tahoma"
    Private m_FontSize As Integer = 9
    ''' <summary>
    ''' bLoadControl holds off the group box handler while LoadControl refills it. bDragging is set
    ''' on a left press over a row and is cleared by the first drag move.
    ''' </summary>
    Private bLoadControl, bDragging As Boolean
    Private ReadOnly dictParameter As New Dictionary(Of String, String)
    Private lstSectors As New List(Of String)
    ''' <summary>Each symbol of the last reply with its column values (Last, %Chg, the indicators).</summary>
    Private lstRows As New List(Of KeyValuePair(Of String, Dictionary(Of String, Double)))

    Public Sub New()
        ' RefTechnical is set in the initializer because frmCondition's Criteria setter and its
        ' handlers read dictDefaultCriteria and ConditionID through it.
        ofrmCondition = New frmCondition With {.RefTechnical = Me}
        For Each strName As String In Columns.Split(";"c)
            gridScan.Columns.Add(strName, strName)
        Next
        ToolStripMainMenu.Items.AddRange({ComboBoxGroup, ComboBoxProfile, btnCondition})
        Controls.Add(gridScan)
        Controls.Add(ToolStripMainMenu)
        Controls.Add(oPicture)
        AddHandler ComboBoxGroup.SelectedIndexChanged, AddressOf ComboBoxGroup_SelectedIndexChanged
        AddHandler ComboBoxProfile.SelectedIndexChanged, AddressOf ComboBoxProfile_SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Builds a collection with one active daily condition per text. Both the default criteria and
    ''' Conditions() use it, so a collection rebuilt from ConditionList matches one built as a
    ''' default.
    ''' </summary>
    Private Shared Function Criteria(ParamArray arrConditions As String()) As clsConditionCollection
        Dim oCriteria As New clsConditionCollection
        For Each strCondition As String In arrConditions
            oCriteria.CustomCondition.Add(New clsCondition With {.Condition = strCondition, .Period = "D", .Active = True})
        Next
        Return oCriteria
    End Function

#Region "Connection"
    Public Property KeyAuth() As String
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal value As String)
            m_KeyAuth = value
        End Set
    End Property

    Public Property URL() As String
        Get
            Return WebServices.Url
        End Get
        Set(ByVal value As String)
            WebServices.Url = value
        End Set
    End Property

    Public WriteOnly Property SetIProxy() As Net.WebProxy
        Set(ByVal value As Net.WebProxy)
            WebServices.Proxy = value
        End Set
    End Property

    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            WebServices.Timeout = value
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            WebServices.MyKeepAlive = value
        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            WebServices.SoapVersion = value
        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion() As Version
        Set(ByVal value As Version)
            WebServices.MyHttpVersion = value
        End Set
    End Property
#End Region

#Region "Look"
    Public ReadOnly Property PictureBox() As PictureBox
        Get
            Return oPicture
        End Get
    End Property

    Public Property BgColor() As Color
        Get
            Return gridScan.BackgroundColor
        End Get
        Set(ByVal value As Color)
            gridScan.BackgroundColor = value
            ' The grid background and the default cell back colour are set together, so empty
            ' space and rows share one colour.
            gridScan.DefaultCellStyle.BackColor = value
        End Set
    End Property

    Public Property GridColor() As Color
        Get
            Return gridScan.GridColor
        End Get
        Set(ByVal value As Color)
            gridScan.GridColor = value
        End Set
    End Property

    Public WriteOnly Property HeaderBgColor() As Color
        Set(ByVal value As Color)
            gridScan.ColumnHeadersDefaultCellStyle.BackColor = value
        End Set
    End Property

    Public WriteOnly Property FontHeaderColor() As Color
        Set(ByVal value As Color)
            gridScan.ColumnHeadersDefaultCellStyle.ForeColor = value
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            m_FontName = value
            ' The font is rebuilt from both fields, so setting either name or size keeps the
            ' other.
            gridScan.Font = New Font(m_FontName, m_FontSize)
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            m_FontSize = value
            gridScan.Font = New Font(m_FontName, m_FontSize)
        End Set
    End Property
#End Region

#Region "Criteria"
    ''' <summary>The user's permitted parameters, "name;value$name;value".</summary>
    Public Sub SetParameter(ByVal strParam As String)
        ' Pairs are split on "$", then name and value on ";". A pair with no ";" stores an empty
        ' value. A repeated name keeps the last value given.
        For Each strPair As String In If(strParam, "").Split({"$"c}, StringSplitOptions.RemoveEmptyEntries)
            Dim arr As String() = strPair.Split(";"c)
            dictParameter(arr(0)) = If(arr.Length > 1, arr(1), "")
        Next
    End Sub

    ''' <summary>The sectors the group box offers, "name;id|name;id".</summary>
    Public WriteOnly Property SectorList() As String
        Set(ByVal value As String)
            ' Only the part before ";" of each "name;id" is kept. GroupNames lists these names,
            ' and the group box handler matches the picked text against them.
            lstSectors = value.Split({"|"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) s.Split(";"c)(0)).ToList()
        End Set
    End Property

    Public Property SymbolGroup() As enumSymbolGroupType
        Get
            Return m_SymbolGroup
        End Get
        Set(ByVal value As enumSymbolGroupType)
            m_SymbolGroup = value
        End Set
    End Property

    ''' <summary>The sector scanned when SymbolGroup is Sector.</summary>
    Public Property SectorName() As String
        Get
            Return m_SectorName
        End Get
        Set(ByVal value As String)
            ' Nothing becomes "" and blanks are trimmed, so GroupName and the sector match compare
            ' clean text.
            m_SectorName = If(value, "").Trim()
        End Set
    End Property

    ''' <summary>The criteria's name; a default one ("@...") also gives its conditions.</summary>
    Public Property ConditionID() As String
        Get
            Return m_ConditionID
        End Get
        Set(ByVal value As String)
            ' Nothing is stored as "", so the StartsWith("@") tests elsewhere never see Nothing.
            m_ConditionID = If(value, "")
            ' Picking a default name also replaces ConditionList with that criteria's conditions,
            ' joined by ";". Any other name leaves ConditionList as it was. frmCondition's scan
            ' relies on this: it sets ConditionID, then compares ConditionList with the edited
            ' text to see whether the user changed it.
            If dictDefaultCriteria.ContainsKey(m_ConditionID) Then
                m_ConditionList = String.Join(";", dictDefaultCriteria(m_ConditionID).CustomCondition.Select(Function(c) c.Condition))
            End If
        End Set
    End Property

    Public Property ConditionList() As String
        Get
            Return m_ConditionList
        End Get
        Set(ByVal value As String)
            m_ConditionList = If(value, "")
        End Set
    End Property

    ''' <summary>The criteria now in force, as the host saves it.</summary>
    Public Function Conditions() As clsConditionCollection
        ' Rebuilt from ConditionList each call, so the host gets the current text. A name starting
        ' with "@" marks it ModeDefault, anything else ModeCustom.
        Dim oCriteria As clsConditionCollection = Criteria(m_ConditionList.Split({";"c}, StringSplitOptions.RemoveEmptyEntries))
        oCriteria.Market = m_SymbolGroup
        oCriteria.Sector = m_SectorName
        oCriteria.Mode = If(m_ConditionID.StartsWith("@"), clsConditionCollection.enumConditionModes.ModeDefault, clsConditionCollection.enumConditionModes.ModeCustom)
        Return oCriteria
    End Function
#End Region

    ''' <summary>Fills the group box and scans the group.</summary>
    Public Sub LoadControl()
        ' The flag is cleared while the box is refilled and its text set, so the group handler
        ' exits and only the single Scan below runs.
        bLoadControl = False
        ComboBoxGroup.Items.Clear()
        ComboBoxGroup.Items.AddRange(GroupNames().ToArray())
        ComboBoxGroup.Text = GroupName()
        bLoadControl = True
        Scan()
    End Sub

    ''' <summary>Scans again after the host loaded a saved profile's settings.</summary>
    Public Sub LoadSelectedProfile()
        ' Setting the text fires the group handler, but the text then equals GroupName(), so that
        ' handler exits and only this Scan runs.
        ComboBoxGroup.Text = GroupName()
        Scan()
        RaiseEvent ItemChange(Conditions())
    End Sub

    Private Function GroupNames() As List(Of String)
        ' The first eleven names must stay in the same order as arrGroups in
        ' ComboBoxGroup_SelectedIndexChanged, which maps a picked name to a group by its index
        ' here.
        Dim lst As New List(Of String) From {"SET", "SET50", "SET100", "mai", "SETHD", "sSET", "SETCLMV", If(IsSupportSETTHSIChangeName AndAlso SETTHSIUseName <> "", SETTHSIUseName, "SETTHSI"), "SETWB", "ETF", "L&I ETF"}
        ' Optional groups follow the fixed eleven: SET50FF first, then SET100FF, then DR and DRX,
        ' then the sectors.
        If IsSupportSET50FF Then lst.Add(If(SET50FFUseName <> "", SET50FFUseName, "SET50FF"))
        If IsSupportSET100FF Then lst.Add(If(SET100FFUseName <> "", SET100FFUseName, "SET100FF"))
        If IsSupportDRGroup Then lst.AddRange({"DR", "DRX"})
        lst.AddRange(lstSectors)
        Return lst
    End Function

    ''' <summary>The name of the group scanned: the sector's for Sector, else the group's as listed.</summary>
    Private Function GroupName() As String
        Select Case m_SymbolGroup
            Case enumSymbolGroupType.Sector : Return m_SectorName
            Case enumSymbolGroupType.mai : Return "mai"
            Case enumSymbolGroupType.sSET : Return "sSET"
            Case enumSymbolGroupType.LnIETF : Return "L&I ETF"
            Case enumSymbolGroupType.DRx : Return "DRX"
            Case enumSymbolGroupType.SETTHSI : Return If(IsSupportSETTHSIChangeName AndAlso SETTHSIUseName <> "", SETTHSIUseName, "SETTHSI")
            Case enumSymbolGroupType.SET50FF : Return If(SET50FFUseName <> "", SET50FFUseName, "SET50FF")
            Case enumSymbolGroupType.SET100FF : Return If(SET100FFUseName <> "", SET100FFUseName, "SET100FF")
            ' Other groups use the enum member's own name with any leading underscores removed.
            Case Else : Return [Enum].GetName(GetType(enumSymbolGroupType), m_SymbolGroup).TrimStart("_"c)
        End Select
    End Function

    Private Sub ComboBoxGroup_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' This exits while LoadControl fills the box, and when the text already names the current
        ' group, so setting the text from code does not start a second scan.
        If Not bLoadControl OrElse ComboBoxGroup.Text = GroupName() Then Exit Sub
        Dim strName As String = ComboBoxGroup.Text
        ' Sector names are checked first, so a picked name is treated as a sector only if
        ' SectorList listed it.
        If lstSectors.Contains(strName) Then
            m_SymbolGroup = enumSymbolGroupType.Sector
            m_SectorName = strName
        Else
            Dim i As Integer = GroupNames().IndexOf(strName)
            Dim arrGroups As enumSymbolGroupType() = {enumSymbolGroupType.SET, enumSymbolGroupType.SET50, enumSymbolGroupType.SET100, enumSymbolGroupType.mai,
                enumSymbolGroupType.SETHD, enumSymbolGroupType.sSET, enumSymbolGroupType.SETCLMV, enumSymbolGroupType.SETTHSI, enumSymbolGroupType.SETWB,
                enumSymbolGroupType.ETF, enumSymbolGroupType.LnIETF}
            ' Indexes 0 to 10 map straight to arrGroups. For example, "SET100" is at index 2,
            ' which gives enumSymbolGroupType.SET100.
            If i < arrGroups.Length Then
                m_SymbolGroup = arrGroups(i)
            ElseIf strName = "DR" OrElse strName = "DRX" Then
                m_SymbolGroup = If(strName = "DR", enumSymbolGroupType.DR, enumSymbolGroupType.DRx)
            Else
                ' Only SET50FF or SET100FF can reach here. Index 11 is SET50FF when that group is
                ' supported. Otherwise index 11 is SET100FF, and with both supported SET100FF sits
                ' at index 12.
                m_SymbolGroup = If(i = arrGroups.Length AndAlso IsSupportSET50FF, enumSymbolGroupType.SET50FF, enumSymbolGroupType.SET100FF)
            End If
            ' Any non-sector group clears the sector, so GroupName and Conditions() do not carry a
            ' stale one.
            m_SectorName = ""
        End If
        RaiseEvent ItemChange(Conditions())
        Scan()
    End Sub

    Private Sub ComboBoxProfile_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Changes are reported only after the host sets Loaded and only when an item is picked,
        ' not while the box is being filled or its text typed.
        If Loaded AndAlso ComboBoxProfile.SelectedItem IsNot Nothing Then RaiseEvent SelectProfileChange(ComboBoxProfile.Text)
    End Sub

    ''' <summary>Asks for the group's closes; the reply is scanned when it comes.</summary>
    Public Sub Scan()
        Try
            Dim strGroup As String = GroupName()
            ' The host is told first, then the loading indicator is shown. The group name is
            ' passed as the call's user state so the reply handler can match it with the group
            ' still in force.
            RaiseEvent StartGetWs(strGroup, "G")
            RaiseEvent EnableLoading()
            WebServices.ReturnValueAsync(m_KeyAuth, "0185", strGroup, strGroup)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Scan", ex.Message)
        End Try
    End Sub

    ''' <summary>The reply "symbol;prev value;close,close,...|...": each symbol's columns computed, then the conditions applied.</summary>
    Private Sub WebServices_ReturnValueCompleted(ByVal sender As Object, ByVal e As ReturnValueCompletedEventArgs) Handles WebServices.ReturnValueCompleted
        ' Raised before any check, so the loading indicator raised by Scan is turned off even for
        ' an error or a stale reply.
        RaiseEvent Disableloading()
        Try
            ' A failed call is dropped, and so is a reply for a group that is no longer current,
            ' so an earlier request that returns late cannot overwrite the grid.
            If e.Error IsNot Nothing OrElse CStr(e.UserState) <> GroupName() Then Exit Sub
            lstRows = New List(Of KeyValuePair(Of String, Dictionary(Of String, Double)))
            ' A reply containing "ERROR" leaves the list empty, so ShowRows clears the grid.
            If Not e.Result.Contains("ERROR") Then
                For Each strRecord As String In e.Result.Split({"|"c}, StringSplitOptions.RemoveEmptyEntries)
                    Dim f As String() = strRecord.Split(";"c)
                    ' f(0) is the symbol, f(1) the previous day's value and f(2) the
                    ' comma-separated closes. Val gives 0 for text it cannot read.
                    lstRows.Add(New KeyValuePair(Of String, Dictionary(Of String, Double))(f(0), ColumnValues(f(2).Split(","c).Select(Function(s) Val(s)).ToArray(), Val(f(1)))))
                Next
            End If
            ShowRows()
            RaiseEvent LoadComplete(CStr(e.UserState), "G")
        Catch ex As Exception
            RaiseEvent SendErrorMsg("WebServices_ReturnValueCompleted", ex.Message)
        End Try
    End Sub

    ''' <summary>Last, %Chg, RSI(14), slow stochastic %K and %D (9, 3, 3) of the last day, and the value in K baht.</summary>
    Private Shared Function ColumnValues(ByVal arrCloses As Double(), ByVal dblValue As Double) As Dictionary(Of String, Double)
        Dim lstBars As New List(Of String)
        ' One record per close, dated one day apart from a fixed start. The close fills four price
        ' fields and two fields are 0, so the indicators work from closes alone.
        For i As Integer = 0 To arrCloses.Length - 1
            Dim c As String = arrCloses(i).ToString(Globalization.CultureInfo.InvariantCulture)
            lstBars.Add(New Date(2000, 1, 1).AddDays(i).ToString("yyyy-MM-dd") & ";" & c & ";" & c & ";" & c & ";" & c & ";0;0")
        Next
        Dim oDb As New Database
        oDb.OpenDatabase(String.Join("|", lstBars), ";")
        Dim n As Integer = arrCloses.Length - 1
        ' For example, closes 10 then 11 give %Chg = (11 − 10) × 100 / 10 = 10. A single close
        ' gives 0.
        Dim dict As New Dictionary(Of String, Double) From {{"Last", arrCloses(n)}, {"%Chg", If(n = 0, 0, (arrCloses(n) - arrCloses(n - 1)) * 100 / arrCloses(n - 1))}}
        For Each oConfig As clsConfig In Indicators.ConfigList
            If oConfig.IndicatorType = clsConfig.enumIndicatorType.Value Then
                ' The value is shown in thousands: 2,500,000 becomes 2500.
                dict(oConfig.TextDisplay) = dblValue / 1000
            Else
                ' SSTO%K and SSTO%D both use the code SSTO. Each reads its own field, named by
                ' Name, at the last bar n.
                Dim oTechnical As Technical = GlobalTechnical.GetTechnical(oConfig.TextSql)
                oTechnical.Db = oDb
                oTechnical.Calculate()
                dict(oConfig.TextDisplay) = oTechnical.Result.GetField(oConfig.Name).GetValue(n)
            End If
        Next
        Return dict
    End Function

    ''' <summary>Lists the symbols that meet every condition of ConditionList.</summary>
    Private Sub ShowRows()
        gridScan.Rows.Clear()
        ' An empty list makes All true for every row, so every symbol of the reply is listed.
        Dim arrConditions As String() = m_ConditionList.Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
        For Each oRow As KeyValuePair(Of String, Dictionary(Of String, Double)) In lstRows
            If Not arrConditions.All(Function(c) Meets(c, oRow.Value)) Then Continue For
            Dim v As Dictionary(Of String, Double) = oRow.Value
            ' The No column counts only the rows shown, starting at 1. Prices and indicators are
            ' shown with two decimals, the value with thousands separators and no decimals.
            Dim i As Integer = gridScan.Rows.Add(gridScan.Rows.Count + 1, oRow.Key, v("Last").ToString("0.00"), v("%Chg").ToString("0.00"),
                v("RSI(14)").ToString("0.00"), v("SSTOK(9)").ToString("0.00"), v("SSTOD(9)").ToString("0.00"), v("Prev AccVal(K฿)").ToString("#,##0"))
            gridScan.Rows(i).DefaultCellStyle.ForeColor = ValueColor
            ' Cell 2 is Last. Its colour overrides the row's ValueColor.
            gridScan.Rows(i).Cells(2).Style.ForeColor = PrevColor
        Next
    End Sub

    ''' <summary>"column op value": an unknown column or a text it can't read is not met.</summary>
    Public Shared Function Meets(ByVal strCondition As String, ByVal dictValues As Dictionary(Of String, Double)) As Boolean
        ' Two-character operators are tried first. For "RSI(14) <= 30", "<" would be found at the
        ' same place and leave "= 30" as the right operand, which cannot be read, so the condition
        ' would fail. A text with no operator is not met.
        For Each strOp As String In {"<=", ">=", "<", ">", "="}
            Dim intAt As Integer = strCondition.IndexOf(strOp)
            If intAt < 0 Then Continue For
            Dim dblLeft, dblRight As Double
            ' For example, "RSI(14) < 30" with RSI 25 splits at "<" into "RSI(14) " and " 30".
            ' Operand turns these into 25 and 30, so the condition is met.
            If Not Operand(strCondition.Substring(0, intAt), dictValues, dblLeft) OrElse Not Operand(strCondition.Substring(intAt + strOp.Length), dictValues, dblRight) Then Return False
            Select Case strOp
                Case "<=" : Return dblLeft <= dblRight
                Case ">=" : Return dblLeft >= dblRight
                Case "<" : Return dblLeft < dblRight
                Case ">" : Return dblLeft > dblRight
                Case Else : Return dblLeft = dblRight
            End Select
        Next
        Return False
    End Function

    Private Shared Function Operand(ByVal str As String, ByVal dictValues As Dictionary(Of String, Double), ByRef dbl As Double) As Boolean
        str = str.Trim()
        ' A column name is tried before a number, so "SSTOK(9) > SSTOD(9)" compares two columns of
        ' the same row. Numbers are read in the invariant culture, so "70.5" works whatever the
        ' locale.
        If dictValues.TryGetValue(str, dbl) Then Return True
        Return Double.TryParse(str, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dbl)
    End Function

#Region "Raised for frmCondition"
    ''' <summary>
    ''' These wrappers exist because Visual Basic raises an event only inside its own class, so
    ''' frmCondition asks the control to raise them.
    ''' </summary>
    Friend Sub RaiseAddProfile(ByVal frm As frmCondition)
        RaiseEvent AddProfile(frm)
    End Sub

    Friend Sub RaiseRemoveProfile(ByVal strName As String)
        RaiseEvent RemoveProfile(strName)
    End Sub

    Friend Sub RaiseLoadProfile(ByVal strName As String)
        RaiseEvent LoadProfile(strName)
    End Sub

    ''' <summary>The conditions changed in frmCondition: saved by the host and scanned.</summary>
    Friend Sub ApplyConditions()
        ' Filters the rows already received again, without a new request to the service, then
        ' hands the new criteria to the host and tells it the control is active.
        ShowRows()
        RaiseEvent ItemChange(Conditions())
        RaiseEvent Active()
    End Sub
#End Region

    Private Sub btnCondition_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCondition.Click
        ' The dialog is filled from the current criteria before each show, because the same
        ' instance is kept between uses.
        ofrmCondition.ShowConditions()
        ofrmCondition.Show(FindForm())
    End Sub

    Private Function SymbolAt(ByVal intRow As Integer) As String
        ' Row −1 (the header) and any row beyond the grid give "", which the mouse handlers treat
        ' as no symbol.
        If intRow < 0 OrElse intRow >= gridScan.Rows.Count Then Return ""
        Return CStr(gridScan.Rows(intRow).Cells(1).Value)
    End Function

    Private Sub gridScan_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles gridScan.CellDoubleClick
        ' The host gets 1-based row and column numbers.
        If e.RowIndex >= 0 Then RaiseEvent DoubleClickColumn(SymbolAt(e.RowIndex), e.RowIndex + 1, e.ColumnIndex + 1)
    End Sub

    Private Sub gridScan_CellMouseDown(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles gridScan.CellMouseDown
        ' A drag can start only on a left press over a row or cell. A right press over a row asks
        ' the host to open that symbol.
        bDragging = e.Button = MouseButtons.Left AndAlso e.RowIndex >= 0
        If e.Button = MouseButtons.Right AndAlso SymbolAt(e.RowIndex) <> "" Then RaiseEvent OpenWith(SymbolAt(e.RowIndex))
    End Sub

    Private Sub gridScan_CellMouseMove(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles gridScan.CellMouseMove
        If bDragging AndAlso e.Button = MouseButtons.Left AndAlso SymbolAt(e.RowIndex) <> "" Then
            ' The flag is cleared before raising, so one press raises Drag at most once.
            bDragging = False
            RaiseEvent Drag(SymbolAt(e.RowIndex), ValueColor)
        End If
    End Sub

    Private Sub gridScan_CellMouseEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles gridScan.CellMouseEnter
        ' Header cells have row index −1, so only column headers raise MouseOverColumn, with their
        ' header text.
        If e.RowIndex = -1 AndAlso e.ColumnIndex >= 0 Then RaiseEvent MouseOverColumn(gridScan.Columns(e.ColumnIndex).HeaderText)
    End Sub

    Private Sub gridScan_CellMouseLeave(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles gridScan.CellMouseLeave
        If e.RowIndex = -1 Then RaiseEvent MouseLeaveColumn(False)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The dialog is owned by this control and goes with it, since its own close only hides it.
        If disposing Then ofrmCondition.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private Sub gridScan_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles gridScan.Enter
        RaiseEvent Activated()
    End Sub

End Class
