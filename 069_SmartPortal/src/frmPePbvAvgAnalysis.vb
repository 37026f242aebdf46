' Hosts a PE/PBV average analysis user control inside a module form, restores its state from the
' module's controller and saves user changes back. NewControl creates the control, gives it the
' web-service settings from MainConfig and attaches the shared context menu; until then the
' control field is Nothing, which several methods check for. Assigning Controller while Authorize
' is true runs LoadTemplate, which applies permissions and saved parameters and then calls
' LoadControl. The control's ItemChange event writes the same parameter keys back, so the next
' LoadTemplate restores that state. Other control events are forwarded to base-form or main-app
' methods, and every caught exception goes to AddErrorToLog instead of propagating.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Reflection
Imports OAConverter
Imports nsoftware.IPWorksSSL
Imports TorneRel.Libraries.WebServiceTemplate
Imports System.Collections.Generic

Public Class frmPePbvAvgAnalysis
#Region "Designer"

    ''' <summary>
    ''' Every method in the Handles region is bound to this field through WithEvents, so replacing
    ''' the instance also moves the event wiring to the new instance.
    ''' </summary>
    Private WithEvents wcPePbvAvgAnalysis As TorneRel.Windows.Forms.PePbvAvgAnalysis.ucPePbvAvgAnalysis
    ''' <summary>
    ''' Collecting the combo boxes in AddSetColorControls comes after the control is created and
    ''' added, because that method reads the combo box properties of this instance.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me
                .wcPePbvAvgAnalysis = New TorneRel.Windows.Forms.PePbvAvgAnalysis.ucPePbvAvgAnalysis
                .wcPePbvAvgAnalysis.Name = "wcPePbvAvgAnalysis"
                ' The control receives the user ID as its auth key together with the proxy, HTTP,
                ' keep-alive, SOAP, timeout and URL settings used for its web-service calls.
                .wcPePbvAvgAnalysis.KeyAuth = MainConfig.UserID
                .wcPePbvAvgAnalysis.SetIProxy = MainConfig.Myproxy
                .wcPePbvAvgAnalysis.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcPePbvAvgAnalysis.SetMyKeepAlive = MainConfig.KeepAlive
                .wcPePbvAvgAnalysis.SetMySoapVersion = MainConfig.SoapVersion
                .wcPePbvAvgAnalysis.SetMyTimeOut = MainConfig.TimeoutWS
                .wcPePbvAvgAnalysis.URL = MainConfig.WebService
                .wcPePbvAvgAnalysis.Dock = DockStyle.Fill
                .wcPePbvAvgAnalysis.ContextMenuStrip = Me.ContextMenuStrip1
                .AddControl(.wcPePbvAvgAnalysis)
                Me.RefControl = wcPePbvAvgAnalysis
                MyBase.AddContextMenu()
                UseQueue(1, False)
                AddSetColorControls()
            End With
        Catch ex As Exception
            ' The log entry joins the declaring type, the method signature, the message and the
            ' error line number. Every catch block in this class uses the same pattern and does
            ' not rethrow.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Runs only when Authorize is true. Each call replaces ControlComboBoxs with a new list of the
    ''' control's six combo boxes, so repeated calls do not add duplicates.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Authorize Then
                ControlComboBoxs = New List(Of ComboBox)
                ControlComboBoxs.Add(wcPePbvAvgAnalysis.ComboBoxAutoComplete)
                ControlComboBoxs.Add(wcPePbvAvgAnalysis.ComboBoxArtStyle)
                ControlComboBoxs.Add(wcPePbvAvgAnalysis.ComboBoxFeature)
                ControlComboBoxs.Add(wcPePbvAvgAnalysis.ComboBox_90Day)
                ControlComboBoxs.Add(wcPePbvAvgAnalysis.ComboBox_120Day)
                ControlComboBoxs.Add(wcPePbvAvgAnalysis.ComboBox_180Day)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Controller colors are HTML strings such as "#FFFFFF" or a named color. A value that
    ''' ColorTranslator cannot parse throws, the exception is logged, and the font and link updates
    ''' after it are skipped.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If wcPePbvAvgAnalysis Is Nothing Then
                Exit Sub
            End If
            With wcPePbvAvgAnalysis
                .BgColor = ColorTranslator.FromHtml((Controller.BgColor))
                .GridColor = ColorTranslator.FromHtml((Controller.GridColor))
                .FontSize = Controller.FontSize
                .FontName = Controller.FontName
                Dim btn As ToolStripItem
                Me.FormLink = Controller.Link1
                Me.FormLink2 = Controller.Link2
                Me.FormLink3 = Controller.Link3
                Me.FormLink4 = Controller.Link4
                ' Menu items are matched by their localized text. A link that is on gets image 3
                ' from ImageList1, a link that is off loses its image, and items matching none of
                ' the four texts keep their current image.
                For Each btn In LinkToolStripMenuItem.DropDownItems
                    Select Case btn.Text
                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                            If Me.FormLink Then
                                btn.Image = ImageList1.Images(3)
                            Else
                                btn.Image = Nothing
                            End If
                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                            If Me.FormLink2 Then
                                btn.Image = ImageList1.Images(3)
                            Else
                                btn.Image = Nothing
                            End If
                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                            If Me.FormLink3 Then
                                btn.Image = ImageList1.Images(3)
                            Else
                                btn.Image = Nothing
                            End If
                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                            If Me.FormLink4 Then
                                btn.Image = ImageList1.Images(3)
                            Else
                                btn.Image = Nothing
                            End If
                    End Select
                Next
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' When dictPermission has no entry for the feature type, PermissionDay and PermissionYear keep
    ''' their previous values.
    ''' </summary>
    Private Sub initialParameter()

        Dim _ClsPermission As clsPermission
        Dim _ClsParameters As clsParameters
        Try
            If dictPermission.ContainsKey(Controller.FeatureTypeId) Then
                _ClsPermission = dictPermission(Controller.FeatureTypeId)
                For Each _ClsParameters In _ClsPermission.ParamList
                    ' Entries that are Nothing or have an empty name are skipped. If a name
                    ' repeats, the last matching entry wins.
                    If _ClsParameters Is Nothing OrElse _ClsParameters.Name = "" Then
                        Continue For
                    End If
                    If _ClsParameters.Name = "TEXT_PERIODS" Then
                        wcPePbvAvgAnalysis.PermissionDay = Decode(_ClsParameters.Value)
                    ElseIf _ClsParameters.Name = "TEXT_PERIODS_YEAR" Then
                        ' Every "Y" is stripped from the decoded value, so a decoded "5Y" becomes
                        ' "5".
                        wcPePbvAvgAnalysis.PermissionYear = Decode(_ClsParameters.Value).Replace("Y", "")
                    End If
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' initialParameter runs first, so the permission limits are already on the control before
    ''' LoadControl uses the restored settings.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            initialParameter()
            Dim SymbolList As String
            Dim _Type As String
            Dim _Cmb90Day As String
            Dim _Cmb120Day As String
            Dim _Cmb180Day As String
            Dim _DisplayMode As String
            SymbolList = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Nothing)
            _Type = Controller.GetParameter("Type", Nothing)
            _DisplayMode = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_MODE_DISPLAY, Nothing)
            _Cmb90Day = Controller.GetParameter("StrCmb90Day", Nothing)
            _Cmb120Day = Controller.GetParameter("StrCmb120Day", Nothing)
            _Cmb180Day = Controller.GetParameter("StrCmb180Day", Nothing)
            ' In VB a Nothing string compares equal to "", so a missing parameter also falls back
            ' to "PE" here, and to "True" for display mode below.
            If _Type = "" Then
                _Type = "PE"
            End If
            If _DisplayMode = "" Then
                ' CStr(True) gives "True", which the CBool call below parses. A stored value that
                ' is not a boolean string makes CBool throw, and LoadControl is then never
                ' reached.
                _DisplayMode = CStr(True)
            End If
            ' An initial value is decoded and takes priority over the saved symbol list. If both
            ' are empty, the control's SymbolList is left unchanged.
            If Controller.InitialValue <> "" Then
                wcPePbvAvgAnalysis.SymbolList = oEncryptDecrypt.Decode(Controller.InitialValue)
            ElseIf SymbolList IsNot Nothing AndAlso SymbolList.Trim <> "" Then
                wcPePbvAvgAnalysis.SymbolList = SymbolList
            End If
            wcPePbvAvgAnalysis.Feature = _Type
            wcPePbvAvgAnalysis.DisplayMode = CBool(_DisplayMode)
            ' The three period strings are passed as stored, and they can be Nothing when they
            ' were never saved.
            wcPePbvAvgAnalysis.StrCmb90Day = _Cmb90Day
            wcPePbvAvgAnalysis.StrCmb120Day = _Cmb120Day
            wcPePbvAvgAnalysis.StrCmb180Day = _Cmb180Day
            ' LoadControl comes last, after every property it may use has been assigned.
            wcPePbvAvgAnalysis.LoadControl()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The items are cleared before the refill, so repeated calls do not duplicate symbols.
    ''' ExcludeDW equal to "N" loads the full symbol list, and any other value loads the list that
    ''' excludes DW symbols.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        Try
            If wcPePbvAvgAnalysis IsNot Nothing Then
                wcPePbvAvgAnalysis.ComboBoxAutoComplete.Items.Clear()
                wcPePbvAvgAnalysis.ComboBoxAutoComplete.AutoCompleteCustomSource = AutoCPCustomSourceSet
                If MainGeneral.ExcludeDW = "N" Then
                    wcPePbvAvgAnalysis.ComboBoxAutoComplete.Items.AddRange(arrSymbolListSet.ToArray)
                Else
                    wcPePbvAvgAnalysis.ComboBoxAutoComplete.Items.AddRange(arrSymbolListSetMaiExcludeDW.ToArray)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Unlike most methods here, this one has no Try block, so an exception from ConvertFlagOption
    ''' reaches the caller.
    ''' </summary>
    Public Overrides Sub UpdateAutoComplete()
        If wcPePbvAvgAnalysis IsNot Nothing Then
            wcPePbvAvgAnalysis.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
        End If
    End Sub

    ''' <summary>
    ''' When the control is Nothing, Exit Sub leaves the whole method and MyBase.UpdateColor does
    ''' not run. After a logged exception, however, the base call still runs.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcPePbvAvgAnalysis Is Nothing Then
                Exit Sub
            End If
            With wcPePbvAvgAnalysis
                .FontNormalColor = MainColor.Normal
                .ValueColor = MainColor.Value
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .HeadBgColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .SubHeaderBgColor = MainColor.SubHeaderBg
                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .DownColor = MainColor.Down
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        MyBase.UpdateColor()
    End Sub

    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal Value As ModuleController)
            MyBase.Controller = Value
            ' Assigning a controller therefore restores the saved state, but only when the form is
            ' authorized.
            If Authorize Then
                LoadTemplate()
            End If
        End Set
    End Property
#Region "Handles Event"

    Private Sub wcPePbvAvgAnalysis_Activated() Handles wcPePbvAvgAnalysis.Activated
        MyBase.Active()
    End Sub

    Private Sub wcPePbvAvgAnalysis_Disableloading() Handles wcPePbvAvgAnalysis.Disableloading
        If wcPePbvAvgAnalysis IsNot Nothing Then
            SetHideLoading()
        End If
    End Sub

    Private Sub wcPePbvAvgAnalysis_Drag(ByVal Symbol As String, ByVal Color As Color) Handles wcPePbvAvgAnalysis.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    Private Sub wcPePbvAvgAnalysis_EnableLoading() Handles wcPePbvAvgAnalysis.EnableLoading
        If wcPePbvAvgAnalysis IsNot Nothing Then
            SetShowLoading()
        End If
    End Sub
    ''' <summary>
    ''' Stores values under the same keys LoadTemplate reads. DisplayMode is saved as "True" or
    ''' "False" so that CBool can read it back later.
    ''' </summary>
    Private Sub wcPePbvAvgAnalysis_ItemChange(ByVal Symbol As String, ByVal TypeFeature As String, ByVal DisplayMode As Boolean, ByVal Cmb90Day As String, ByVal Cmb120Day As String, ByVal Cmb180Day As String) Handles wcPePbvAvgAnalysis.ItemChange
        Try
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Symbol)
            Controller.SetParameter("Type", TypeFeature)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MODE_DISPLAY, CStr(DisplayMode))
            Controller.SetParameter("StrCmb90Day", Cmb90Day)
            Controller.SetParameter("StrCmb120Day", Cmb120Day)
            Controller.SetParameter("StrCmb180Day", Cmb180Day)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcPePbvAvgAnalysis_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcPePbvAvgAnalysis.LoadComplete
        LoadComplete(Symbol, TypeSymbol)
    End Sub

    Private Sub wcPePbvAvgAnalysis_OpenWith(ByVal Symbol As String) Handles wcPePbvAvgAnalysis.OpenWith
        MyBase.SetValue_OpenWith(Symbol)
    End Sub

    Private Sub wcPePbvAvgAnalysis_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcPePbvAvgAnalysis.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub

    ''' <summary>
    ''' The base StartGetWs runs before the name lookup. An empty symbol, or one not found in
    ''' dicSET, leaves the previous full name on the control.
    ''' </summary>
    Private Sub wcPePbvAvgAnalysis_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcPePbvAvgAnalysis.StartGetWs
        StartGetWs(Symbol, TypeSymbol)
        If wcPePbvAvgAnalysis IsNot Nothing AndAlso Symbol <> "" Then
            If dicSET.ContainsKey(Symbol) Then
                wcPePbvAvgAnalysis.SymbollistFullName = dicSET(Symbol).Title
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Control creation and state restore happen in NewControl and the Controller setter, so no
    ''' work is done on Load.
    ''' </summary>
    Private Sub frmPePbvAvgAnalysis_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
