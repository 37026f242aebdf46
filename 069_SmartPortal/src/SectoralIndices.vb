' Hosts a prjSectoralIndices.wcSectoralIndices grid in a frmMainModule window, configures it from
' MainConfig, and relays its events to the base class, frmMainAppRef and mdiPortal. NewControl
' creates and docks the grid. Setting Controller loads its template when Authorize is true.
' RefreshProperties and UpdateColor then push the controller's settings and the MainColor palette
' onto it, and both do nothing while the grid is still Nothing. Double-clicks on the grid open a
' price window or a graph, or send the symbol to a linked module, depending on the row type and
' column.
#Region "Imports"

Imports prjCompareAVGVol
Imports System.Xml.Serialization
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Libraries.WebServiceTemplate
Imports prjBidOfferVol
Imports prjForeign
Imports IPWORKSSSLLib

#End Region

Public Class SectoralIndices
    Inherits frmMainModule

    ''' <summary>
    ''' Stays Nothing until NewControl runs, which is why several handlers below test it before use.
    ''' WithEvents lets the Handles clauses bind to its events.
    ''' </summary>
    Friend WithEvents wcSectoralIndices1 As prjSectoralIndices.wcSectoralIndices
    ''' <summary>
    ''' Copies every connection setting (user key, proxy, HTTP and SOAP versions, keep-alive,
    ''' timeout, URL) from MainConfig so the grid's web-service calls use the application's shared
    ''' settings. Any exception is logged with class, method and line rather than rethrown, so a
    ''' failure part way through can leave the grid partly configured.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me
                .wcSectoralIndices1 = New prjSectoralIndices.wcSectoralIndices
                .wcSectoralIndices1.Name = "wcSectoralIndices1"
                .wcSectoralIndices1.KeyAuth = MainConfig.UserID
                .wcSectoralIndices1.SetIProxy = MainConfig.Myproxy
                .wcSectoralIndices1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcSectoralIndices1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcSectoralIndices1.SetMySoapVersion = MainConfig.SoapVersion
                .wcSectoralIndices1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcSectoralIndices1.URL = MainConfig.WebService
                .wcSectoralIndices1.ContextMenuStrip = ContextMenuStrip1
                .wcSectoralIndices1.Dock = System.Windows.Forms.DockStyle.Fill
                .AddControl(.wcSectoralIndices1)
                RefControl = .wcSectoralIndices1
                ' Calls the base version directly. The override in this class only forwards to it
                ' anyway.
                MyBase.AddContextMenu()
                ' Drops on this window are turned off. Drags started in the grid are passed to the
                ' main application through the Drag handler.
                .AllowDrop = False
            End With
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))

        End Try
    End Sub
    ''' <summary>
    ''' Assigning Controller has a side effect: when Authorize is true it immediately runs
    ''' LoadTemplate. LoadTemplate has no null check, so NewControl must already have created the
    ''' grid by then.
    ''' </summary>
    <XmlIgnore()> Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            If Authorize Then LoadTemplate()


        End Set
    End Property

    Public Overrides Sub LoadTemplate()
        wcSectoralIndices1.LoadControl()
    End Sub

    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub
    Public Overrides Sub UpdateAutoComplete()
    End Sub
    Public Overrides Sub UpdateFlash()

    End Sub
    ''' <summary>
    ''' Controller colors are HTML color strings converted with ColorTranslator.FromHtml, for
    ''' example "#FFFFFF" gives white. FontSize goes through CInt, so a non-numeric value throws.
    ''' The exception is logged, and the link flags and menu images after it are then left
    ''' unchanged.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If wcSectoralIndices1 Is Nothing Then Exit Sub

            wcSectoralIndices1.BgColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
            wcSectoralIndices1.GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)
            wcSectoralIndices1.FontSize = CInt(Controller.FontSize)
            wcSectoralIndices1.FontName = Controller.FontName
            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4

            ' Menu items are matched by their displayed text against the resource strings, so the
            ' two must stay identical. An enabled link gets image 3 from ImageList1 as its marker
            ' and a disabled one gets no image. Items whose text matches none of the four are left
            ' untouched.
            For Each oToolStrip As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case oToolStrip.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink Then
                            oToolStrip.Image = ImageList1.Images(3)
                        Else
                            oToolStrip.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 Then
                            oToolStrip.Image = ImageList1.Images(3)
                        Else
                            oToolStrip.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 Then
                            oToolStrip.Image = ImageList1.Images(3)
                        Else
                            oToolStrip.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 Then
                            oToolStrip.Image = ImageList1.Images(3)
                        Else
                            oToolStrip.Image = Nothing
                        End If
                End Select
            Next
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))

        End Try
    End Sub

    ''' <summary>
    ''' Copies the application-wide MainColor palette onto the grid, overriding any BgColor or
    ''' GridColor set earlier by RefreshProperties.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcSectoralIndices1 Is Nothing Then Exit Sub
            With wcSectoralIndices1
                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .DownColor = MainColor.Down
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .ValueColor = MainColor.Value
                .VolumeColor = MainColor.Volume
                .FontHeaderColor = MainColor.FontHeader
                .SortHeaderBgColor = MainColor.SortHeaderBg
                .TitleBgColor = MainColor.TitleBg
                .HeaderBgColor = MainColor.HeaderBg
                .PrevColor = MainColor.Prev
            End With
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))

        End Try
    End Sub


    Private Sub wcSectoralIndices1_Active() Handles wcSectoralIndices1.Active
        MyBase.Active()
    End Sub
    ''' <summary>
    ''' A blank Symbol does nothing. Type picks the row kind, and each kind maps columns to actions
    ''' differently; any other Type or column is ignored. For example, Type "s", Col 2 and Symbol "
    ''' AGRI " trims the symbol to "AGRI" and calls OpenGraph("AGRI").
    ''' </summary>
    Private Sub wcSectoralIndices1_DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer, ByVal Type As String) Handles wcSectoralIndices1.DoubleClickColumn
        If Symbol <> "" Then
            Symbol = Trim(Symbol)

            If Type = "n" Then
                If Col = 1 Then
                    ' The price window is opened with the name returned by
                    ' m_SET.GetIndexIndustryFormNameOfSector, not with the raw symbol.
                    mdiPortal.OpenPrice(m_SET.GetIndexIndustryFormNameOfSector(Symbol))
                ElseIf Col = 3 Then
                    mdiPortal.OpenGraph(Symbol)
                ElseIf Col = 4 Then
                    ' The first enabled link wins, checked from 1 to 4. If none is enabled,
                    ' LinkModuleNumber is -1 and nothing is sent.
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

                    If LinkModuleNumber <> -1 Then
                        ' RunWorkerAsync throws if the worker is already running, so a click made
                        ' while a send is still in progress is dropped, not queued. The message is
                        ' "SET;" plus the symbol, for example "SET;AGRI".
                        If Not mdiPortal.bgWorkerSendSymbolLink.IsBusy Then
                            mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET;" & Symbol.Trim)
                        End If
                    End If
                End If
            ElseIf Type = "s" Then
                ' Sector rows use the same three actions as type "n", shifted one column left:
                ' price at 1, graph at 2, link at 3.
                If Col = 1 Then
                    mdiPortal.OpenPrice(m_SET.GetIndexIndustryFormNameOfSector(Symbol))
                ElseIf Col = 2 Then
                    mdiPortal.OpenGraph(Symbol)
                ElseIf Col = 3 Then
                    ' Same link choice as the "n" branch: the first enabled link from 1 to 4 wins,
                    ' otherwise -1 and nothing is sent.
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

                    If LinkModuleNumber <> -1 Then
                        If Not mdiPortal.bgWorkerSendSymbolLink.IsBusy Then
                            mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET;" & Symbol.Trim)
                        End If
                    End If
                End If
            ElseIf Type = "i" Then
                ' Columns 1 and 7 behave alike, as do 2 and 8. These rows never open a price
                ' window.
                If Col = 1 OrElse Col = 7 Then
                    mdiPortal.OpenGraph(Symbol)
                ElseIf Col = 2 OrElse Col = 8 Then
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
                    If LinkModuleNumber <> -1 Then
                        If Not mdiPortal.bgWorkerSendSymbolLink.IsBusy Then
                            mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET;" & Symbol.Trim)
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' The name refers to another control, but the Handles clause binds it to wcSectoralIndices1's
    ''' Disableloading event. It hides the base class's loading indicator.
    ''' </summary>
    Private Sub wcVolumeAtPrice1_Disableloading() Handles wcSectoralIndices1.Disableloading
        If Not wcSectoralIndices1 Is Nothing Then
            SetHideLoading()
        End If
    End Sub
    Private Sub wcVolumeAtPrice1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color)
        frmMainAppRef.Drag(Symbol, Color)
    End Sub
    ''' <summary>
    ''' Shows the base class's loading indicator when the grid reports that it has started loading.
    ''' </summary>
    Private Sub wcVolumeAtPrice1_EnableLoading() Handles wcSectoralIndices1.EnableLoading
        If Not wcSectoralIndices1 Is Nothing Then
            SetShowLoading()
        End If
    End Sub
    ''' <summary>
    ''' Hands the dragged symbol and its color to the main application, since drops on this window
    ''' itself are turned off in NewControl.
    ''' </summary>
    Private Sub wcSectoralIndices1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcSectoralIndices1.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub
    ''' <summary>
    ''' Passes the loaded symbol and its type to the base class's LoadComplete.
    ''' </summary>
    Private Sub wcSectoralIndices1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcSectoralIndices1.LoadComplete
        LoadComplete(Symbol, TypeSymbol)

    End Sub
    ''' <summary>
    ''' Forwards whether a tooltip was active so mdiPortal can react when the pointer leaves a
    ''' column.
    ''' </summary>
    Private Sub wcSectoralIndices1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcSectoralIndices1.MouseLeaveColumn
        If Not wcSectoralIndices1 Is Nothing Then
            mdiPortal.MouseLeaveColumn(bTooltimActive)
        End If
    End Sub
    ''' <summary>
    ''' Passes the grid's PictureBox together with the column name, so mdiPortal gets the control
    ''' under the pointer along with the column.
    ''' </summary>
    Private Sub wcSectoralIndices1_MouseOverColumn(ByVal strColumn As String) Handles wcSectoralIndices1.MouseOverColumn
        If Not wcSectoralIndices1 Is Nothing Then
            mdiPortal.MouseOverColumn(wcSectoralIndices1.PictureBox, strColumn)
        End If
    End Sub

    ''' <summary>
    ''' Fundamental and Volume Analysis are turned off before the base class fills in the Open With
    ''' menu, so these two entries are never enabled for symbols from this grid.
    ''' </summary>
    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcSectoralIndices1.OpenWith
        FundamentalToolStripMenuItem.Enabled = False
        VolumeAnalysisToolStripMenuItem.Enabled = False
        MyBase.SetValue_OpenWith(Symbol)
    End Sub

    ''' <summary>
    ''' Routes the grid's error reports through the base class's SendErrorMsg.
    ''' </summary>
    Private Sub wcSectoralIndices1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcSectoralIndices1.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub
    ''' <summary>
    ''' Forwards the start of a web-service request, with the symbol and its type, to the base
    ''' class's StartGetWs.
    ''' </summary>
    Private Sub wcSectoralIndices1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcSectoralIndices1.StartGetWS
        StartGetWs(Symbol, TypeSymbol)

    End Sub
    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()

    End Sub
End Class
