' Decides what the ranking window shows and allows, based on the permission entries in
' dictPermission keyed by feature type. Setting Controller first redirects built-in most-active
' windows to a permitted or consolidated feature. When the window is authorized, it then reads
' parameters and loads the template. NewControlRanking builds the wcRanking1 grid that the other
' methods configure, and permission parameters are looked up by name in each clsPermission's
' ParamList. Most methods need both wcRanking1 and Controller to be set, and each Sub and Function
' catches and logs its own exceptions instead of raising them.
Partial Public Class Ranking
    Inherits frmMainModule


#Region "Variables"

#End Region


#Region "Method"
    ''' <summary>
    ''' The ExcludeW toolbar button depends on three inputs: whether the current feature has any
    ''' permission entry, whether IsPermissionOfExcludeW allows it, and the grid's current ExcludeW
    ''' flag. With no permission entry the button is hidden and nothing else changes. With no button
    ''' the method does nothing.
    ''' </summary>
    Private Sub CheckExcludeWPermission()
        Try

            If Not ToolButtonExcludeW Is Nothing Then
                If dictPermission.ContainsKey(Controller.FeatureTypeId) Then
                    If IsPermissionOfExcludeW(Controller.FeatureTypeId) Then

                        ' Red marks the filter as off. Green is used when ExcludeW is on, and also
                        ' when wcRanking1 does not exist yet, because the Nothing check shares
                        ' this condition.
                        If Not wcRanking1 Is Nothing AndAlso wcRanking1.ExcludeW = False Then
                            ToolButtonExcludeW.myIconImage = My.Resources.check_red_14x14
                        Else

                            ToolButtonExcludeW.myIconImage = My.Resources.check_green_14x14
                        End If
                    Else
                        ' The gray-red icon marks a feature for which the filter cannot be toggled
                        ' at all.
                        ToolButtonExcludeW.myIconImage = My.Resources.check_red_gray_14x14
                    End If

                    ' Visibility is decided separately from the icon. Derivative, DR, foreign and
                    ' ETF board rankings hide the button even though their icon was already set
                    ' above. None of these is in IsPermissionOfExcludeW's list, so they could only
                    ' show the disabled state.
                    Select Case Controller.FeatureTypeId
                        Case FeatureType.MostActiveDerivativeBoardVolume, FeatureType.MostActiveDerivativeBoardLoser, FeatureType.MostActiveDerivativeBoardValue, FeatureType.MostActiveDerivativeBoardGainer,
                             FeatureType.MostActiveDRBoardVolume, FeatureType.MostActiveDRBoardLoser, FeatureType.MostActiveDRBoardValue, FeatureType.MostActiveDRBoardGainer,
                             FeatureType.MostActiveForeignVolume, FeatureType.MostActiveForeignLoser, FeatureType.MostActiveForeignValue, FeatureType.MostActiveForeignGainer,
                            FeatureType.MostActiveETFBoardGainer, FeatureType.MostActiveETFBoardLoser, FeatureType.MostActiveETFBoardValue, FeatureType.MostActiveETFBoardVolume
                            ToolButtonExcludeW.Visible = False
                        Case Else
                            ToolButtonExcludeW.Visible = True
                    End Select

                    ' Enabled state and back color follow the same test as the icon. For example,
                    ' a visible button for MostSwingMainboard appears gray and cannot be clicked.
                    If IsPermissionOfExcludeW(Controller.FeatureTypeId) Then
                        ToolButtonExcludeW.Enable = True
                        ToolButtonExcludeW.BackColor = Color.MidnightBlue
                    Else
                        ToolButtonExcludeW.Enable = False
                        ToolButtonExcludeW.BackColor = Color.Gray
                    End If
                Else
                    ToolButtonExcludeW.Visible = False
                End If
            End If

        Catch ex As Exception
            ' Errors are logged with the declaring type, method signature, message and line
            ' number, and are not rethrown. A failure therefore leaves the button in whatever
            ' state it had reached.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Turns historical data on for the grid only when the feature's permission carries a
    ''' TEXT_SUPPORT_HISTORICAL parameter whose value is exactly "Y".
    ''' </summary>
    Private Sub SetGetHistoricalPermission(RankingFeatureType As FeatureType)
        Try
            If wcRanking1 Is Nothing Then
                Exit Sub
            End If
            ' The flag is reset first, so each of these leaves historical retrieval off: a missing
            ' permission entry, a Nothing permission, an absent parameter, or any value other than
            ' "Y" (for example "y" or "N").
            Me.wcRanking1.AllowGetHistorical = False
            If dictPermission.ContainsKey(RankingFeatureType) Then
                Dim objPer As clsPermission = dictPermission(RankingFeatureType)
                If Not objPer Is Nothing Then
                    For Each param In objPer.ParamList
                        If param.Name = "TEXT_SUPPORT_HISTORICAL" Then
                            If param.Value = "Y" Then
                                Me.wcRanking1.AllowGetHistorical = True
                            End If
                            ' Only the first TEXT_SUPPORT_HISTORICAL parameter counts; later
                            ' duplicates are ignored even if they say "Y".
                            Exit For
                        End If
                    Next
                End If
            End If


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Replaces wcRanking1 with a fresh grid of the given ranking type, connects it to the user,
    ''' proxy and web service from MainConfig, and registers it as the form's content.
    ''' RankingFeatureType selects both the authentication flag and the receive-message filter built
    ''' at the end.
    ''' </summary>
    Private Sub NewControlRanking(ByVal RankingType As prjRanking.wcRanking.enumRankingType, RankingFeatureType As FeatureType)
        Try
            With Me

                Me.wcRanking1 = New prjRanking.wcRanking
                Me.wcRanking1.Type = RankingType
                Me.wcRanking1.Name = "wcRanking"
                Me.wcRanking1.KeyAuth = MainConfig.UserID
                Me.wcRanking1.SetIProxy = MainConfig.Myproxy
                Me.wcRanking1.URL = MainConfig.WebService
                Me.wcRanking1.ContextMenuStrip = ContextMenuStrip1
                ' bPermissionAuthen records only whether a permission entry exists for the
                ' feature, not what its parameters say.
                If dictPermission.ContainsKey(RankingFeatureType) Then
                    wcRanking1.bPermissionAuthen = True
                Else
                    wcRanking1.bPermissionAuthen = False
                End If
                ' Called before the option symbol list is assigned to the grid, so anything it
                ' prepares is in place when the grid receives arrListTfexOptionSymbol.
                SetSymbolTfexSingleStock()
                wcRanking1.SymbolTfexOptionList = arrListTfexOptionSymbol

                ' The grid and pnlAuthorize are both added before ShowNotAuthorize is called. The
                ' Controller setter hides pnlAuthorize again when it redirects to a permitted
                ' main-board feature.
                .AddControl(Me.wcRanking1)
                .AddControl(pnlAuthorize)
                Me.ShowNotAuthorize()
                Me.wcRanking1.Dock = DockStyle.Fill
                Me.RefControl = Me.wcRanking1
                .AddContextMenu()

                .UpdateColor()
                .UpdateFont()

                ' ReceiveMsg must be assigned before InitialDictionaryReceiveMsg, which rebuilds
                ' dictReceiveMsg from it. RefreshProperties comes last because it reads the new
                ' grid and Controller values.
                ReceiveMsg = GetWindowReceiveMsg(RankingFeatureType)
                InitialDictionaryReceiveMsg()
                Me.RefreshProperties()
            End With
        Catch ex As Exception
            ' A failure here is only logged, and wcRanking1 may already have been replaced and
            ' partly configured.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds dictReceiveMsg as a set of quoted tokens from the comma-separated ReceiveMsg.
    ''' Previous content is cleared first, so an empty ReceiveMsg leaves the set empty.
    ''' </summary>
    Private Sub InitialDictionaryReceiveMsg()
        Try
            dictReceiveMsg.Clear()

            If ReceiveMsg <> "" Then
                Dim sKey As String
                ' Quotes are stripped before splitting and put back on each token. So
                ' "'A','B','A'" becomes "A,B,A" and yields keys 'A' and 'B', with the repeated 'A'
                ' skipped. Spaces are kept: "'A', 'B'" gives keys 'A' and ' B', with the space
                ' inside the quotes.
                Dim aRcvSymbol() As String = ReceiveMsg.Replace("'", "").Split(","c)

                If Not aRcvSymbol Is Nothing Then
                    For i As Integer = 0 To UBound(aRcvSymbol)

                        sKey = "'" & aRcvSymbol(i) & "'"

                        If dictReceiveMsg.ContainsKey(sKey) = False Then
                            ' Key and value are the same quoted token, so the dictionary acts as a
                            ' lookup set.
                            dictReceiveMsg.Add(sKey, sKey)
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' XmlIgnore keeps the controller out of XML serialization of this form.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal Value As ModuleController)
            Try
                ' The base value is stored first because every check below reads Controller back,
                ' and the redirects write FeatureTypeId and Caption onto that same object.
                MyBase.Controller = Value
                ' Built-in most-active windows for foreign, MAI, derivative, DR and ETF boards are
                ' folded into the matching main-board feature, but only when the user holds
                ' main-board permission. Otherwise the not-authorized panel is shown and the
                ' feature id stays as it was. Main-board ids match no branch and pass through
                ' unchanged. Example: MostActiveDRBoardGainer with a MostActiveMainBoardGainer
                ' entry becomes MostActiveMainBoardGainer with the main-board gainer caption.
                If Controller.ParentTemplate = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE AndAlso Controller.Builtin Then
                    If Controller.FeatureTypeId = FeatureType.MostActiveForeignValue OrElse Controller.FeatureTypeId = FeatureType.MostActiveMAIValue OrElse Controller.FeatureTypeId = FeatureType.MostActiveDerivativeBoardValue OrElse Controller.FeatureTypeId = FeatureType.MostActiveDRBoardValue OrElse Controller.FeatureTypeId = FeatureType.MostActiveETFBoardValue Then
                        If dictPermission.ContainsKey(FeatureType.MostActiveMainBoardValue) Then
                            Controller.FeatureTypeId = FeatureType.MostActiveMainBoardValue
                            Controller.Caption = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_MAINBOARD_VALUE
                            pnlAuthorize.Visible = False
                        Else
                            ShowNotAuthorize()
                        End If
                    ElseIf Controller.FeatureTypeId = FeatureType.MostActiveForeignVolume OrElse Controller.FeatureTypeId = FeatureType.MostActiveMAIVolume OrElse Controller.FeatureTypeId = FeatureType.MostActiveDerivativeBoardVolume OrElse Controller.FeatureTypeId = FeatureType.MostActiveDRBoardVolume OrElse Controller.FeatureTypeId = FeatureType.MostActiveETFBoardVolume Then
                        If dictPermission.ContainsKey(FeatureType.MostActiveMainBoardVolume) Then
                            Controller.FeatureTypeId = FeatureType.MostActiveMainBoardVolume
                            Controller.Caption = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_MAINBOARD_VOLUME
                            pnlAuthorize.Visible = False
                        Else
                            ShowNotAuthorize()
                        End If
                    ElseIf Controller.FeatureTypeId = FeatureType.MostActiveForeignGainer OrElse Controller.FeatureTypeId = FeatureType.MostActiveMAIGainer OrElse Controller.FeatureTypeId = FeatureType.MostActiveDerivativeBoardGainer OrElse Controller.FeatureTypeId = FeatureType.MostActiveDRBoardGainer OrElse Controller.FeatureTypeId = FeatureType.MostActiveETFBoardGainer Then
                        If dictPermission.ContainsKey(FeatureType.MostActiveMainBoardGainer) Then
                            Controller.FeatureTypeId = FeatureType.MostActiveMainBoardGainer
                            Controller.Caption = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_MAINBOARD_GAINER
                            pnlAuthorize.Visible = False
                        Else
                            ShowNotAuthorize()
                        End If
                    ElseIf Controller.FeatureTypeId = FeatureType.MostActiveForeignLoser OrElse Controller.FeatureTypeId = FeatureType.MostActiveMAILoser OrElse Controller.FeatureTypeId = FeatureType.MostActiveDerivativeBoardLoser OrElse Controller.FeatureTypeId = FeatureType.MostActiveDRBoardLoser OrElse Controller.FeatureTypeId = FeatureType.MostActiveETFBoardLoser Then
                        If dictPermission.ContainsKey(FeatureType.MostActiveMainBoardLoser) Then
                            Controller.FeatureTypeId = FeatureType.MostActiveMainBoardLoser
                            Controller.Caption = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_MAINBOARD_LOSER
                            pnlAuthorize.Visible = False
                        Else
                            ShowNotAuthorize()
                        End If
                    End If

                ElseIf Controller.ParentTemplate = My.Resources.resStandardTemplate.TFEXMOSTACTIVE_TEMPLATE AndAlso Controller.Builtin Then
                    If Controller.FeatureTypeId = FeatureType.MostActiveValueTFEXOption OrElse Controller.FeatureTypeId = FeatureType.MostActiveValueTfexSingleStk Then
                        Controller.FeatureTypeId = FeatureType.MostActiveValueTFEX
                        Controller.Caption = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_VALUE_TFEX
                    ElseIf Controller.FeatureTypeId = FeatureType.MostActiveVolumeTFEXOption OrElse Controller.FeatureTypeId = FeatureType.MostActiveVolumeTfexSingleStk Then
                        Controller.FeatureTypeId = FeatureType.MostActiveVolumeTFEX
                        Controller.Caption = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_VOLUME_TFEX
                    ElseIf Controller.FeatureTypeId = FeatureType.MostActiveOpenIntTFEXOption OrElse Controller.FeatureTypeId = FeatureType.MostActiveOpenIntTfexSingleStk Then
                        Controller.FeatureTypeId = FeatureType.MostActiveOpenIntTFEX
                        Controller.Caption = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_OPENINTEREST_TFEX
                    ElseIf Controller.FeatureTypeId = FeatureType.MostActiveGainerTFEXOption OrElse Controller.FeatureTypeId = FeatureType.MostActiveGainerTfexSingleStk Then
                        Controller.FeatureTypeId = FeatureType.MostActiveGainerTFEX
                        Controller.Caption = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_GAINER_TFEX
                    ElseIf Controller.FeatureTypeId = FeatureType.MostActiveLoserTFEXOption OrElse Controller.FeatureTypeId = FeatureType.MostActiveLoserTfexSingleStk Then
                        Controller.FeatureTypeId = FeatureType.MostActiveLoserTFEX
                        Controller.Caption = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_LOSER_TFEX
                    End If
                End If

                ' Parameters, template, trading hours and display settings load only after the
                ' feature id is settled above, so they work on the redirected feature.
                If Me.Authorize Then
                    GetParameter()
                    LoadTemplate()

                    SetGetTradingHours()
                    SetGetDisplayPO()
                End If
            Catch ex As Exception
                ' The base Controller was already assigned, so an exception during redirection or
                ' loading leaves the new controller in place with whatever changes had been made.
                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Sets the grid's average-value filter mode from the feature's FILTER_AVGVAL5_MODE parameter,
    ''' but only for the listed main-board, MAI, foreign, swing, derivative, DR and ETF rankings.
    ''' Other features, such as the TFEX ones, keep whatever mode the grid already has.
    ''' </summary>
    Private Sub GetParameter()
        Dim objPer As clsPermission = Nothing
        Try
            If Me.Authorize Then
                If Controller.FeatureTypeId = FeatureType.MostActiveMainBoardGainer OrElse Controller.FeatureTypeId = FeatureType.MostActiveMainBoardLoser OrElse Controller.FeatureTypeId = FeatureType.MostActiveForeignGainer OrElse Controller.FeatureTypeId = FeatureType.MostActiveForeignLoser OrElse Controller.FeatureTypeId = FeatureType.MostActiveMAIGainer OrElse Controller.FeatureTypeId = FeatureType.MostActiveMAILoser OrElse
                    Controller.FeatureTypeId = FeatureType.MostSwingMainboard OrElse Controller.FeatureTypeId = FeatureType.MostSwingForeign OrElse Controller.FeatureTypeId = FeatureType.MostSwingMAI OrElse
                    Controller.FeatureTypeId = FeatureType.MostActiveDerivativeBoardGainer OrElse Controller.FeatureTypeId = FeatureType.MostActiveDerivativeBoardLoser OrElse
                    Controller.FeatureTypeId = FeatureType.MostActiveDerivativeBoardValue OrElse Controller.FeatureTypeId = FeatureType.MostActiveDerivativeBoardVolume OrElse
                    Controller.FeatureTypeId = FeatureType.MostActiveForeignValue OrElse Controller.FeatureTypeId = FeatureType.MostActiveForeignVolume OrElse
                    Controller.FeatureTypeId = FeatureType.MostActiveMAIValue OrElse Controller.FeatureTypeId = FeatureType.MostActiveMAIVolume OrElse
                    Controller.FeatureTypeId = FeatureType.MostActiveMainBoardValue OrElse Controller.FeatureTypeId = FeatureType.MostActiveMainBoardVolume OrElse
                    Controller.FeatureTypeId = FeatureType.MostActiveDRBoardGainer OrElse Controller.FeatureTypeId = FeatureType.MostActiveDRBoardLoser OrElse
                    Controller.FeatureTypeId = FeatureType.MostActiveDRBoardValue OrElse Controller.FeatureTypeId = FeatureType.MostActiveDRBoardVolume OrElse
                    Controller.FeatureTypeId = FeatureType.MostActiveETFBoardGainer OrElse Controller.FeatureTypeId = FeatureType.MostActiveETFBoardLoser OrElse
                    Controller.FeatureTypeId = FeatureType.MostActiveETFBoardVolume OrElse Controller.FeatureTypeId = FeatureType.MostActiveETFBoardValue Then
                    ' The mode is reset to None before searching, so a missing entry, an empty
                    ' ParamList or a missing parameter all end in None.
                    Me.wcRanking1.PermisionMode = prjRanking.wcRanking.enumPermissionMode.None
                    If dictPermission.ContainsKey(Controller.FeatureTypeId) Then
                        objPer = dictPermission(Controller.FeatureTypeId)

                        If Not objPer Is Nothing Then
                            If objPer.ParamList.Count > 0 Then
                                For Each param In objPer.ParamList
                                    If Not param Is Nothing Then
                                        If param.Name <> "" Then
                                            Select Case param.Name
                                                Case "FILTER_AVGVAL5_MODE"
                                                    ' CInt converts the value, so "2" gives mode 2. A
                                                    ' non-numeric value throws, is logged by the Catch
                                                    ' below, and leaves the mode at None from the reset.
                                                    ' Only the first matching parameter is used.
                                                    Me.wcRanking1.PermisionMode = CInt(param.Value)
                                                    Exit For
                                            End Select
                                        End If
                                    End If
                                Next
                            End If
                        Else
                            'set default mode
                            Me.wcRanking1.PermisionMode = prjRanking.wcRanking.enumPermissionMode.None
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Copies the controller's appearance and link settings onto the grid and form, then updates
    ''' the check images on the link submenu. It does nothing until wcRanking1 exists.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If Not Me.wcRanking1 Is Nothing Then
                Me.UpdateDisplayVolume()
                ' Controller colors are HTML color strings parsed by ColorTranslator.FromHtml,
                ' which accepts forms such as "#000080" or named colors.
                wcRanking1.BgColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
                wcRanking1.GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)
                wcRanking1.FontSize = CInt(Controller.FontSize)
                wcRanking1.FontName = Controller.FontName

                Me.FormLink = Controller.Link1
                Me.FormLink2 = Controller.Link2
                Me.FormLink3 = Controller.Link3
                Me.FormLink4 = Controller.Link4

                ' Link menu items are matched by their displayed text against the resource
                ' strings, so an item whose text differs from all four is left untouched. An
                ' active link shows image index 3 from ImageList1; an inactive one has its image
                ' cleared.
                For Each itm As System.Windows.Forms.ToolStripItem In LinkToolStripMenuItem.DropDownItems
                    Select Case itm.Text
                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                            If Me.FormLink Then
                                itm.Image = ImageList1.Images(3)
                            Else
                                itm.Image = Nothing
                            End If
                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                            If Me.FormLink2 Then
                                itm.Image = ImageList1.Images(3)
                            Else
                                itm.Image = Nothing
                            End If
                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                            If Me.FormLink3 Then
                                itm.Image = ImageList1.Images(3)
                            Else
                                itm.Image = Nothing
                            End If
                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                            If Me.FormLink4 Then
                                itm.Image = ImageList1.Images(3)
                            Else
                                itm.Image = Nothing
                            End If
                    End Select

                Next
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Lists the features that qualify for the DW exclusion: the main board, project-open gainer
    ''' and loser, MAI, and the three swing rankings. On an exception the function ends without a
    ''' Return and yields the Boolean default False.
    ''' </summary>
    Private Function IsPermissionOfExcludeDW(ByVal FeatureTypeId As FeatureType) As Boolean
        Try
            Select Case FeatureTypeId
                Case FeatureType.MostActiveMainBoardVolume, FeatureType.MostActiveMainBoardValue, FeatureType.MostActiveMainBoardGainer, FeatureType.MostActiveMainBoardLoser,
                    FeatureType.ProjectOpenGainer, FeatureType.ProjectOpenLoser
                    Return True
                Case FeatureType.MostActiveMAIVolume, FeatureType.MostActiveMAIValue, FeatureType.MostActiveMAIGainer, FeatureType.MostActiveMAILoser,
                    FeatureType.MostSwingMainboard, FeatureType.MostSwingMAI, FeatureType.MostSwingForeign
                    Return True
                Case Else
                    Return False
            End Select

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Function

    ''' <summary>
    ''' This is a narrower list than IsPermissionOfExcludeDW: only the four main-board and four MAI
    ''' most-active rankings allow the W exclusion. CheckExcludeWPermission uses the result for the
    ''' button's icon and enabled state.
    ''' </summary>
    Private Function IsPermissionOfExcludeW(ByVal FeatureTypeId As FeatureType) As Boolean
        Try
            Select Case FeatureTypeId
                Case FeatureType.MostActiveMainBoardValue, FeatureType.MostActiveMainBoardVolume, FeatureType.MostActiveMainBoardGainer, FeatureType.MostActiveMainBoardLoser,
                    FeatureType.MostActiveMAIGainer, FeatureType.MostActiveMAILoser, FeatureType.MostActiveMAIValue, FeatureType.MostActiveMAIVolume
                    Return True
                Case Else
                    Return False
            End Select
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Function
End Class
