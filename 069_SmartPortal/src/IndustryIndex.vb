''' <summary>
''' Hosts an industry index grid control inside a portal module window and ties it to the shared
''' configuration, permissions, colours and the main portal form. NewControl creates and configures
''' the control first. Assigning Controller then runs LoadTemplate when Authorize is true, which
''' fills the control's industry dictionary and reads the volume-display parameter.
''' RefreshProperties and UpdateColor copy the controller and global colour settings onto the
''' control, and RefreshProperties ends by calling its LoadControl. Events from the control are
''' forwarded to the base module, frmMainAppRef or mdiPortal, and double-clicks are routed by column
''' to sector, graph or symbol-link actions.
''' </summary>
Public Class IndustryIndex
    Inherits frmMainModule

#Region "Member"


    ''' <summary>
    ''' The hosted grid; WithEvents enables the Handles clauses below. RefreshProperties,
    ''' UpdateColor, UpdateFlash and the mouse handlers return early while it is Nothing, but
    ''' LoadTemplate and its helpers use it unchecked, so NewControl must have run before Controller
    ''' is assigned.
    ''' </summary>
    Friend WithEvents wcIndustryIndex1 As prjIndustryIndex.wcIndustryIndex

    ''' <summary>
    ''' Member names are compared through ToString against upper-cased parameter names, so each
    ''' member's spelling is the exact key matched in InitialParameter.
    ''' </summary>
    Enum ParameterString
        TEXT_DISPLAY_VOLUME
    End Enum

#End Region

#Region "Sub"

    ''' <summary>
    ''' Copies every connection setting from MainConfig onto the new control before adding it,
    ''' stores it in RefControl, and calls the base AddContextMenu after ContextMenuStrip1 is
    ''' attached. Any failure is logged rather than thrown.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me
                .wcIndustryIndex1 = New prjIndustryIndex.wcIndustryIndex
                .wcIndustryIndex1.Name = "wcIndustryIndex1"
                .wcIndustryIndex1.KeyAuth = MainConfig.UserID
                .wcIndustryIndex1.SetIProxy = MainConfig.Myproxy
                .wcIndustryIndex1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcIndustryIndex1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcIndustryIndex1.SetMySoapVersion = MainConfig.SoapVersion
                .wcIndustryIndex1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcIndustryIndex1.URL = MainConfig.WebService
                .wcIndustryIndex1.ContextMenuStrip = ContextMenuStrip1
                .AddControl(.wcIndustryIndex1)
                RefControl = .wcIndustryIndex1
                .wcIndustryIndex1.Dock = DockStyle.Fill
                MyBase.AddContextMenu()
                .AllowDrop = False
            End With
        Catch ex As Exception
            ' The log entry joins the declaring type, the method signature, the message and the
            ' line number from GetErrorLineNumber; every catch below uses the same pattern.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' XmlIgnore keeps the controller out of XML serialization. Assigning it triggers LoadTemplate
    ''' only when Authorize is true, so an unauthorized module keeps the control's defaults.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()>
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            If Authorize Then
                LoadTemplate()
            End If
        End Set
    End Property

    Private Sub InitialIndustry()
        Try
            If dicIndustry IsNot Nothing AndAlso dicIndustry.Count > 0 Then
                For Each v As clsIndustry In dicIndustry.Values
                    ' Names act as keys, so for duplicates only the first industry met in
                    ' dicIndustry.Values is kept. Its numeric Id is stored as text, for example Id
                    ' 5 becomes "5".
                    If wcIndustryIndex1.dictIndustrySET.ContainsKey(v.Name) = False Then
                        wcIndustryIndex1.dictIndustrySET.Add(v.Name, CStr(v.Id))
                    End If
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub LoadTemplate()
        Try
            ' Reset to False first, so an empty or missing dicIndustryMAI hides that display. The
            ' empty catch swallows any error here, so the two init calls below still run.
            wcIndustryIndex1.DisplayIndustryMAI = False
            If dicIndustryMAI IsNot Nothing AndAlso dicIndustryMAI.Count > 0 Then
                wcIndustryIndex1.DisplayIndustryMAI = True
            End If
        Catch ex As Exception
        End Try

        InitialIndustry()
        InitialParameter()

    End Sub

    Private Sub InitialParameter()
        Try

            ' Parameters come from the permission entry for this controller's FeatureTypeId. With
            ' no entry, DisplayVolume keeps whatever value it already had.
            If dictPermission.ContainsKey(Controller.FeatureTypeId) Then
                Dim p As clsPermission = dictPermission(Controller.FeatureTypeId)
                If p IsNot Nothing Then
                    For Each param As clsParameters In p.ParamList
                        If param IsNot Nothing AndAlso param.Name <> "" Then
                            ' Upper-casing makes the name match case-insensitive, so
                            ' "text_display_volume" still matches the enum member.
                            Dim paramString As String = param.Name.ToUpper
                            If paramString = ParameterString.TEXT_DISPLAY_VOLUME.ToString Then
                                ' Only an exact "Y" turns volume on; "y", "N" or an empty value
                                ' turn it off. If the parameter appears more than once, the last
                                ' one wins.
                                If param.Value = "Y" Then
                                    wcIndustryIndex1.DisplayVolume = True
                                Else
                                    wcIndustryIndex1.DisplayVolume = False
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub RefreshProperties()
        Try
            If wcIndustryIndex1 Is Nothing Then Exit Sub
            ' Colours are parsed from HTML-style strings such as "#FFFFFF". A FontSize that CInt
            ' cannot convert throws and is logged, which also skips the link icons and
            ' LoadControl.
            wcIndustryIndex1.BgColor = ColorTranslator.FromHtml(Controller.BgColor)
            wcIndustryIndex1.GridColor = ColorTranslator.FromHtml(Controller.GridColor)
            wcIndustryIndex1.FontSize = CInt(Controller.FontSize)
            wcIndustryIndex1.FontName = Controller.FontName

            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4
            ' Menu items are matched by their displayed text against the resource strings. Each
            ' link whose flag is set gets the same ImageList1 image as a marker, and the image is
            ' cleared otherwise. Items with other text are left alone.
            For Each M As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case M.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink Then
                            M.Image = ImageList1.Images(3)
                        Else
                            M.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 Then
                            M.Image = ImageList1.Images(3)
                        Else
                            M.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 Then
                            M.Image = ImageList1.Images(3)
                        Else
                            M.Image = Nothing
                        End If

                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 Then
                            M.Image = ImageList1.Images(3)
                        Else
                            M.Image = Nothing
                        End If
                End Select
            Next
            ' Runs last so the control loads with the font, colours and links already applied.
            wcIndustryIndex1.LoadControl()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Also overwrites BgColor and GridColor, which RefreshProperties sets from the controller, so
    ''' whichever of the two runs later decides those colours.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcIndustryIndex1 Is Nothing Then Exit Sub
            With wcIndustryIndex1
                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .DownColor = MainColor.Down
                .DateTimeColor = MainColor.DateTime
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .HeaderBgColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .FlashColor = MainColor.Flash
                .VolumeColor = MainColor.Volume
                .ValueColor = MainColor.Value
                .SortHeaderColor = MainColor.SortHeaderBg
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    Private Sub wcIndustryIndex1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcIndustryIndex1.MouseLeaveColumn
        If wcIndustryIndex1 IsNot Nothing Then
            My.Forms.mdiPortal.MouseLeaveColumn(bTooltimActive)
        End If
    End Sub

    ''' <summary>
    ''' The two menu items are disabled before the base class processes the symbol.
    ''' </summary>
    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcIndustryIndex1.OpenWith
        FundamentalToolStripMenuItem.Enabled = False
        VolumeAnalysisToolStripMenuItem.Enabled = False
        MyBase.SetValue_OpenWith(Symbol)
    End Sub

    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub

    Public Overrides Sub UpdateAutoComplete()

    End Sub

    Public Overrides Sub UpdateFlash()
        If wcIndustryIndex1 IsNot Nothing Then
            wcIndustryIndex1.Flash = ConvertFlagOption(MainGeneral.Flash)
        End If
    End Sub
#End Region

#Region "Event"

    Private Sub wcIndustryIndex1_Activated() Handles wcIndustryIndex1.Activated
        Active()
    End Sub

    Private Sub wcIndustryIndex1_DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer) Handles wcIndustryIndex1.DoubleClickColumn
        ' Column 1 on tab 0 needs Symbol to be a key of dicIndustry, whose sectors are passed to
        ' OpenSectorIndex. Tab 1 only shows a message. Column 2 opens a graph, and column 3 sends
        ' the symbol to a linked module.
        If Symbol <> "" AndAlso Col = 1 Then
            If wcIndustryIndex1.TabSelectIdx = 0 Then ' sector index
                My.Forms.mdiPortal.OpenSectorIndex(dicIndustry(Symbol).GetAllSector)
            ElseIf wcIndustryIndex1.TabSelectIdx = 1 Then

                MsgBox("Industry Index of Mai no have a Sector Index !", MsgBoxStyle.Information, "Information")

            End If
        ElseIf Symbol <> "" AndAlso Col = 2 Then
            My.Forms.mdiPortal.OpenGraph(Symbol)
        ElseIf Symbol <> "" AndAlso Col = 3 Then
            ' The first active link in order 1 to 4 wins. For example, with FormLink2 and
            ' FormLink4 both set, LinkModuleNumber becomes 2, and -1 means none is active.
            If FormLink Then
                LinkModuleNumber = 1
            ElseIf FormLink2 Then
                LinkModuleNumber = 2
            ElseIf FormLink3 Then
                LinkModuleNumber = 3
            ElseIf FormLink4 Then
                LinkModuleNumber = 4
            Else
                LinkModuleNumber = -1
            End If
            ' A click while the worker is busy is dropped. The payload has the trimmed symbol, so
            ' " ABC " is sent as "SET;ABC".
            If LinkModuleNumber <> -1 AndAlso My.Forms.mdiPortal.bgWorkerSendSymbolLink.IsBusy = False Then
                My.Forms.mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET;" & Symbol.Trim)
            End If
        End If
    End Sub

    ''' <summary>
    ''' This handler and the ones below pass the control's events straight through with their
    ''' arguments unchanged.
    ''' </summary>
    Private Sub wcIndustryIndex1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcIndustryIndex1.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub

    Private Sub wcIndustryIndex1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcIndustryIndex1.LoadComplete
        LoadComplete(Symbol, TypeSymbol)
    End Sub
    Private Sub wcIndustryIndex1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcIndustryIndex1.StartGetWs
        StartGetWs(Symbol, TypeSymbol)
    End Sub

    Private Sub wcIndustryIndex1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcIndustryIndex1.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    Private Sub wcIndustryIndex1_MouseOverColumn(ByVal strColumn As String) Handles wcIndustryIndex1.MouseOverColumn
        If wcIndustryIndex1 IsNot Nothing Then
            My.Forms.mdiPortal.MouseOverColumn(wcIndustryIndex1.PictureBox, strColumn)
        End If
    End Sub
#End Region


End Class
