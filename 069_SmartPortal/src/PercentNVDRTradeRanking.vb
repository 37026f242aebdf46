''' <summary>
''' Hosts a ranking grid control from prjPercentNvdrTradeValueRanking inside a frmMainModule window,
''' and relays the control's events to the base module, the main portal and the main application.
''' NewControl must run first: it creates the control, copies connection settings from MainConfig
''' into it and docks it, and the other members do nothing or log an error while the field is still
''' Nothing. Assigning Controller then drives loading when Authorize is true. LoadTemplate applies
''' the permission default market type and restores the saved combo index before calling
''' LoadControl. ItemChange writes that index back under the same parameter key, so the user's
''' choice carries over to the next load. Colours, flash and font settings are pushed in separately
''' by UpdateColor, UpdateFlash and RefreshProperties.
''' </summary>
Public Class PercentNVDRTradeRanking
    Inherits frmMainModule
    Private Enum ParameterString
        TEXT_SYMBOL_TYPE
    End Enum

    Public Overrides Sub NewControl()
        Try
            ' Every other member checks or uses this field, so this assignment is what makes the
            ' window usable.
            wcPercentNVDRTradeRanking = New prjPercentNvdrTradeValueRanking.ucPercentNvdrTradeValueRanking
            With wcPercentNVDRTradeRanking
                .Name = "wcPercentNVDRTradeRanking"
                ' The web service settings are copied before the control is added, so later
                ' changes to MainConfig do not reach an existing control.
                .KeyAuth = MainConfig.UserID
                .SetIProxy = MainConfig.Myproxy
                .SetMyHttpVersion = MainConfig.ProtocalVersion
                .SetMyKeepAlive = MainConfig.KeepAlive
                .SetMySoapVersion = MainConfig.SoapVersion
                .SetMyTimeOut = MainConfig.TimeoutWS
                .URL = MainConfig.WebService

                .ContextMenuStrip = ContextMenuStrip1
                .Dock = DockStyle.Fill
                AddControl(wcPercentNVDRTradeRanking)
                ' RefControl lets the base module reach the hosted control without knowing its
                ' concrete type.
                RefControl = wcPercentNVDRTradeRanking
                MyBase.AddContextMenu()
                UseQueue(1, False)
                .AllowDrop = False
            End With
        Catch ex As Exception
            ' Exceptions are logged with the declaring type, the method signature, the message and
            ' the error line, and are not rethrown. A failure part way through therefore leaves
            ' the control partly configured.
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub RefreshProperties()
        Try
            ' Exit Sub inside the Try leaves the whole method, so none of the settings below are
            ' applied before NewControl has run.
            If wcPercentNVDRTradeRanking Is Nothing Then Exit Sub

            UpdateFlash()
            wcPercentNVDRTradeRanking.BgColor = ColorTranslator.FromHtml(Controller.BgColor)
            wcPercentNVDRTradeRanking.GridColor = ColorTranslator.FromHtml(Controller.GridColor)
            ' CInt throws when the font size text is not numeric. The catch then logs the error,
            ' and the link flags and menu images below are skipped.
            wcPercentNVDRTradeRanking.FontSize = CInt(Controller.FontSize)
            wcPercentNVDRTradeRanking.FontName = Controller.FontName

            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4

            ' Menu items are matched by their localized resource text. An item whose text matches
            ' none of the four link labels keeps its current image, and image 3 marks a link that
            ' is switched on.
            For Each oMnu As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case oMnu.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink Then
                            oMnu.Image = ImageList1.Images(3)
                        Else
                            oMnu.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 Then
                            oMnu.Image = ImageList1.Images(3)
                        Else
                            oMnu.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 Then
                            oMnu.Image = ImageList1.Images(3)
                        Else
                            oMnu.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 Then
                            oMnu.Image = ImageList1.Images(3)
                        Else
                            oMnu.Image = Nothing
                        End If
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub AddSetColorControls()
        Try
            If Authorize Then
                ControlToolStripComboBoxs = New List(Of ToolStripComboBox)
                ControlToolStripComboBoxs.AddRange(wcPercentNVDRTradeRanking.ComboBoxType)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub LoadTemplate()
        Try
            ' This runs first so that SymbolType is set from the permission parameters before the
            ' saved index and LoadControl use it.
            initialParameter()
            Dim index As Integer = 0
            Dim spiIndexCmb As String = ""
            ' The key must stay spelled exactly as in the ItemChange handler, or the saved
            ' selection is never read back.
            spiIndexCmb = Controller.GetParameter("PercentNDVRTradeIndexCmb", Nothing)
            ' Empty, missing or non-numeric text leaves index at 0. For example, "2" gives 2,
            ' "abc" gives 0, and "2.7" is rounded by CInt to 3.
            If spiIndexCmb <> "" Then
                If IsNumeric(spiIndexCmb) Then
                    index = CInt(spiIndexCmb)
                End If
            End If

            wcPercentNVDRTradeRanking.IndexSaveSymbolType = CStr(index)
            ' LoadControl is called only after SymbolType and IndexSaveSymbolType are both set.
            wcPercentNVDRTradeRanking.LoadControl()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub initialParameter()
        Try

            Dim RankingMarketDefault As String = ""
            Dim perm As clsPermission = Nothing
            ' Only the parameter list of this feature's permission entry is read. When the entry
            ' is Nothing, SymbolType stays unchanged.
            perm = dictPermission.Item(FeatureType.PercentNVDRTradeRanking)
            If perm IsNot Nothing Then
                For i As Integer = 0 To perm.ParamList.Count - 1
                    ' Names are compared in upper case, so the match ignores case. If several
                    ' entries match, the last one's decoded value wins.
                    Select Case perm.ParamList(i).Name.ToUpper()
                        Case "TEXT_NVDR_TRADE_RANKING_MARKET_TYPE"
                            ' The stored value is passed through Decode before it becomes the
                            ' control's symbol type.
                            RankingMarketDefault = Decode(perm.ParamList(i).Value)
                            wcPercentNVDRTradeRanking.SymbolType = RankingMarketDefault
                    End Select
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    Public Overrides Property Controller() As ModuleController
        Set(ByVal value As ModuleController)
            ' The base property is set before LoadTemplate, because LoadTemplate and
            ' initialParameter read Controller. Assigning a controller without Authorize stores it
            ' but loads nothing.
            MyBase.Controller = value
            If Authorize Then
                LoadTemplate()
            End If
        End Set
        Get
            Return MyBase.Controller
        End Get
    End Property

    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind to whatever instance is assigned here,
    ''' including the one created in NewControl.
    ''' </summary>
    Friend WithEvents wcPercentNVDRTradeRanking As prjPercentNvdrTradeValueRanking.ucPercentNvdrTradeValueRanking
    Public Overrides Sub UpdateColor()
        Try
            ' Because Exit Sub leaves the method, MyBase.UpdateColor below is also skipped while
            ' the control has not been created.
            If wcPercentNVDRTradeRanking Is Nothing Then Exit Sub
            With wcPercentNVDRTradeRanking
                .NoChgColor = MainColor.Normal
                .FlashColor = MainColor.Flash
                .BgColor = MainColor.Bg
                .HeaderColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .GridColor = MainColor.Grid
                ' The control's BackColor takes the same MainColor.Bg value as its grid BgColor.
                .BackColor = MainColor.Bg
                .CeilingColor = MainColor.Ceiling
                .UpColor = MainColor.Up
                .DownColor = MainColor.Down
                .HeaderSortColor = MainColor.SortHeaderBg
                .ValueColor = MainColor.Value
                .ComboBoxColor = MainColor.BgColorComboBox
            End With
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

        ' This is outside the Try, so the base colours are still updated when one of the
        ' assignments above throws.
        MyBase.UpdateColor()
    End Sub

#Region "Event"
    Private Sub wcPercentNVDRTradeRanking_Activated() Handles wcPercentNVDRTradeRanking.Activated
        ' Activating the grid activates the hosting module window.
        MyBase.Active()
    End Sub


    Private Sub wcPercentNVDRTradeRanking_Disableloading() Handles wcPercentNVDRTradeRanking.Disableloading
        If wcPercentNVDRTradeRanking Is Nothing Then Exit Sub
        ' The control raises this when it stops loading, and the module hides its loading
        ' indicator.
        SetHideLoading()
    End Sub

    Private Sub wcPercentNVDRTradeRanking_DoubleClickColumn(strSymbol As String, Row As Integer, col As Integer, strColName As String) Handles wcPercentNVDRTradeRanking.DoubleClickColumn
        Try
            ' An empty symbol and any column other than 3 or 4 are ignored. Column 3 opens a
            ' graph, and column 4 starts a web service request with the market type fixed to
            ' "SET".
            If strSymbol <> "" Then
                If col = 3 Then
                    mdiPortal.OpenGraph(strSymbol)
                ElseIf col = 4 Then
                    StartGetWs(strSymbol, "SET")
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcPercentNVDRTradeRanking_Drag(Symbol As String, Color As System.Drawing.Color) Handles wcPercentNVDRTradeRanking.Drag
        ' The drag is handed to the main application together with the colour the control
        ' supplies.
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    Private Sub wcPercentNVDRTradeRanking_EnableLoading() Handles wcPercentNVDRTradeRanking.EnableLoading
        If wcPercentNVDRTradeRanking Is Nothing Then Exit Sub
        ' The module's loading indicator is shown while the control fetches data.
        SetShowLoading()
    End Sub

    Private Sub wcPercentNVDRTradeRanking_ItemChange() Handles wcPercentNVDRTradeRanking.ItemChange
        Try
            ' The control's current index is saved under the key that LoadTemplate reads. If
            ' Controller is Nothing, the error is logged and nothing is saved.
            Controller.SetParameter("PercentNDVRTradeIndexCmb", wcPercentNVDRTradeRanking.IndexSaveSymbolType)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcPercentNVDRTradeRanking_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcPercentNVDRTradeRanking.LoadComplete
        Try
            ' The module's LoadComplete receives the symbol and type unchanged.
            LoadComplete(Symbol, TypeSymbol)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcPercentNVDRTradeRanking_MouseLeaveColumn(bTooltimActive As Boolean) Handles wcPercentNVDRTradeRanking.MouseLeaveColumn
        Try
            If wcPercentNVDRTradeRanking IsNot Nothing Then
                ' The tooltip state is passed to the portal only while the control exists.
                mdiPortal.MouseLeaveColumn(bTooltimActive)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcPercentNVDRTradeRanking_OpenWith(ByVal Symbol As String) Handles wcPercentNVDRTradeRanking.OpenWith
        Try
            ' The symbol is handed to the base module's open-with handling.
            MyBase.SetValue_OpenWith(Symbol)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    Private Sub wcPercentNVDRTradeRanking_SendErrorMsg(SubName As String, ErrorMsg As String) Handles wcPercentNVDRTradeRanking.SendErrorMsg
        ' Errors reported by the control go through the module's own SendErrorMsg.
        SendErrorMsg(SubName, ErrorMsg)
    End Sub

    Public Overrides Sub UpdateFlash()
        If wcPercentNVDRTradeRanking IsNot Nothing Then
            ' The general flash option is converted by ConvertFlagOption to the control's Flash
            ' value. Nothing happens before NewControl has run.
            wcPercentNVDRTradeRanking.Flash = ConvertFlagOption(MainGeneral.Flash)
        End If
    End Sub

#End Region

#Region "Getting Ws"

    Private Sub wcPercentNVDRTradeRanking_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcPercentNVDRTradeRanking.StartGetWs
        Try
            ' Unlike the double-click path, the type comes from the control rather than being
            ' fixed to "SET".
            StartGetWs(Symbol, TypeSymbol)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

#End Region

    Private Sub PercentNVDRTradeRanking_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub
End Class
