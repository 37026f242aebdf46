''' <summary>
''' Hosts a wcTopRanking grid in the portal frame and ties its ranking and sort order to this
''' module's FeatureTypeID and saved parameters. NewControl builds and configures the control from
''' MainConfig. Assigning Controller, when Authorize is True, runs LoadTemplate, which picks
''' RankingType from FeatureTypeID, takes SortType from the saved sort option or a per-feature
''' default, and then loads the control. Sort changes made inside the control come back through
''' ItemChange and are written to the same parameter, so the next LoadTemplate restores them.
''' RefreshProperties and UpdateColor push module settings and the shared palette; other events are
''' passed on to the host, the main form or mdiPortal.
''' </summary>
Public Class TopRanking
    Public Overrides Sub NewControl()
        Try
            With Me
                ' Connection settings are taken from MainConfig before the control is added, and
                ' the Handles clauses below bind to whatever instance this field holds.
                .wcTopRanking1 = New TorneRel.Windows.Forms.TopRanking.wcTopRanking()
                .wcTopRanking1.Name = "wcTopRanking1"
                .wcTopRanking1.SetIProxy = MainConfig.Myproxy
                .wcTopRanking1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcTopRanking1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcTopRanking1.SetMySoapVersion = MainConfig.SoapVersion
                .wcTopRanking1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcTopRanking1.URL = MainConfig.WebService
                .wcTopRanking1.KeyAuth = MainConfig.UserID
                .wcTopRanking1.ContextMenuStrip = ContextMenuStrip1
                .wcTopRanking1.Dock = DockStyle.Fill
                .AddControl(.wcTopRanking1)
                Me.RefControl = .wcTopRanking1
                MyBase.AddContextMenu()
            End With
        Catch ex As Exception
            ' Errors are logged with type, method signature, message and line, and are not
            ' rethrown.
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString + _
                          " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            ' The base Controller is stored first because LoadTemplate reads its parameters;
            ' without Authorize nothing is loaded.
            If Me.Authorize Then
                LoadTemplate()
            End If
        End Set
    End Property

    Public Overrides Sub LoadTemplate()
        Try
            ' A non-empty saved sort option restores the earlier choice; only the ranking type is
            ' still derived from FeatureTypeID.
            If Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SORT_OPTION, Nothing) <> "" Then
                ' A FeatureTypeID outside these four leaves RankingType as it was.
                Select Case Me.FeatureTypeID
                    Case FeatureType.Top30DividendYield
                        Me.wcTopRanking1.RankingType = TorneRel.Windows.Forms.TopRanking.enumRankingType.Dividend
                    Case FeatureType.Top30PE
                        Me.wcTopRanking1.RankingType = TorneRel.Windows.Forms.TopRanking.enumRankingType.PE
                    Case FeatureType.TopEarningPerShare
                        Me.wcTopRanking1.RankingType = TorneRel.Windows.Forms.TopRanking.enumRankingType.EPS
                    Case FeatureType.TopPBV
                        Me.wcTopRanking1.RankingType = TorneRel.Windows.Forms.TopRanking.enumRankingType.PBV
                End Select
                ' The saved option is integer text such as "1" and CInt converts it; non-numeric
                ' text throws, the catch logs it, and LoadControl below is skipped.
                Me.wcTopRanking1.SortType = CInt(Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SORT_OPTION, Nothing))
            Else
                ' With no saved option, dividend yield defaults to descending order and the PE,
                ' EPS and PBV rankings default to ascending.
                Select Case Me.FeatureTypeID
                    Case FeatureType.Top30DividendYield
                        Me.wcTopRanking1.RankingType = TorneRel.Windows.Forms.TopRanking.enumRankingType.Dividend
                        Me.wcTopRanking1.SortType = TorneRel.Windows.Forms.TopRanking.enumSortType.Desc
                    Case FeatureType.Top30PE
                        Me.wcTopRanking1.RankingType = TorneRel.Windows.Forms.TopRanking.enumRankingType.PE
                        Me.wcTopRanking1.SortType = TorneRel.Windows.Forms.TopRanking.enumSortType.Asc
                    Case FeatureType.TopEarningPerShare
                        Me.wcTopRanking1.RankingType = TorneRel.Windows.Forms.TopRanking.enumRankingType.EPS
                        Me.wcTopRanking1.SortType = TorneRel.Windows.Forms.TopRanking.enumSortType.Asc
                    Case FeatureType.TopPBV
                        Me.wcTopRanking1.RankingType = TorneRel.Windows.Forms.TopRanking.enumRankingType.PBV
                        Me.wcTopRanking1.SortType = TorneRel.Windows.Forms.TopRanking.enumSortType.Asc
                End Select
                ' The chosen default is saved as the enum's integer text, so the next LoadTemplate
                ' takes the branch above; for an unlisted FeatureTypeID, the current SortType is
                ' saved unchanged.
                Me.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SORT_OPTION, CStr(CInt(Me.wcTopRanking1.SortType)))
            End If
            ' Runs only after RankingType and SortType are both set, so loading starts with the
            ' final values.
            Me.wcTopRanking1.LoadControl()

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString + _
                          " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub UpdateColor()
        Try
            If Me.wcTopRanking1 Is Nothing Then Exit Sub
            With Me.wcTopRanking1
                .ValueColor = MainColor.Value
                .NormalColor = MainColor.Normal
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .HeaderBgColor = MainColor.HeaderBg
                ' Besides the grid colors, this control also takes the sort header and tool strip
                ' colors from MainColor.
                .SortHeaderBgColor = MainColor.SortHeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .ToolStripBgColor = MainColor.BgColorToolStrip
                .ToolStripForeColor = MainColor.FontColorToolStrip
            End With
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString + _
                          " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub UpdateFlash()

    End Sub

    Public Overrides Sub UpdateAutoComplete()

    End Sub

    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub

    Private Sub wcTopRanking1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcTopRanking1.MouseLeaveColumn
        If Not wcTopRanking1 Is Nothing Then
            mdiPortal.MouseLeaveColumn(bTooltimActive)
        End If
    End Sub

    Private Sub wcTopRanking1_MouseOverColumn(ByVal strColumn As String) Handles wcTopRanking1.MouseOverColumn
        If Not wcTopRanking1 Is Nothing Then
            ' The control's PictureBox is passed with the column text, so mdiPortal receives the
            ' surface under the pointer.
            mdiPortal.MouseOverColumn(wcTopRanking1.PictureBox, strColumn)
        End If
    End Sub
    ''' <summary>
    ''' This override itself handles the control's OpenWith event and passes the symbol to the base
    ''' implementation.
    ''' </summary>
    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcTopRanking1.OpenWith
        MyBase.SetValue_OpenWith(Symbol)
    End Sub

    Public Overrides Sub UpdateDisplayVolume()

    End Sub

    ''' <summary>
    ''' Refresh the control's property after changing
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub RefreshProperties()
        Try
            If Me.wcTopRanking1 Is Nothing Then Exit Sub
            ' Calls this class's own UpdateDisplayVolume override, whose body here is empty.
            Me.UpdateDisplayVolume()
            With Me.wcTopRanking1
                ' FromHtml converts text such as "#FF0000" into a Color; an unparsable string
                ' throws, the catch logs it, and the link flags below are not refreshed.
                .BgColor = System.Drawing.ColorTranslator.FromHtml(Me.Controller.BgColor)
                .GridColor = System.Drawing.ColorTranslator.FromHtml(Me.Controller.GridColor)
                .FontSize = Me.Controller.FontSize
                .FontName = Me.Controller.FontName
            End With
            ' When change the properties
            Me.FormLink = Me.Controller.Link1
            Me.FormLink2 = Me.Controller.Link2
            Me.FormLink3 = Me.Controller.Link3
            Me.FormLink4 = Me.Controller.Link4

            For Each Item As ToolStripItem In Me.LinkToolStripMenuItem.DropDownItems
                ' Items are matched by displayed text, so one whose text matches none of the four
                ' resource strings keeps its image; image index 3 marks each enabled link.
                Select Case Item.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If Me.FormLink Then
                            Item.Image = Me.ImageList1.Images(3)
                        Else
                            Item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If Me.FormLink2 Then
                            Item.Image = Me.ImageList1.Images(3)
                        Else
                            Item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If Me.FormLink3 Then
                            Item.Image = Me.ImageList1.Images(3)
                        Else
                            Item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If Me.FormLink4 Then
                            Item.Image = Me.ImageList1.Images(3)
                        Else
                            Item.Image = Nothing
                        End If
                End Select
            Next

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString + _
                          " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Add specific item to context menu strips
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub

    Private Sub wcTopRanking1_Activated() Handles wcTopRanking1.Activated
        Me.Active()
    End Sub

    Private Sub wcTopRanking1_DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer) Handles wcTopRanking1.DoubleClickColumn
        ' A double-click that carries no symbol is ignored; otherwise mdiPortal opens a graph for
        ' that symbol.
        If Symbol <> "" Then
            mdiPortal.OpenGraph(Symbol)
        End If
    End Sub
    Private Sub wcTopRanking1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcTopRanking1.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    Private Sub wcTopRanking1_ItemChange(ByVal SortType As String) Handles wcTopRanking1.ItemChange
        ' Empty values are skipped so the saved option is not wiped; the text is stored as given,
        ' and LoadTemplate later reads it with CInt, so it has to be integer text.
        If SortType <> "" Then
            Me.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SORT_OPTION, SortType)
        End If
    End Sub

    Private Sub wcTopRanking1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcTopRanking1.LoadComplete
        ' Completion is reported to the host with the symbol and its type.
        Me.LoadComplete(Symbol, TypeSymbol)
    End Sub

    Private Sub wcTopRanking1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcTopRanking1.SendErrorMsg
        Me.SendErrorMsg(SubName, ErrorMsg)
    End Sub

    Private Sub wcTopRanking1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcTopRanking1.StartGetWs
        ' The start of a web service request is reported to the host with the symbol and its type.
        Me.StartGetWs(Symbol, TypeSymbol)
    End Sub

End Class
