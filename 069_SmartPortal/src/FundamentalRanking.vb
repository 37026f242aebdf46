' Hosts a fundamental-ranking user control inside a module form and keeps the control's settings
' in step with the module's saved parameters. NewControl builds the control and gives it
' connection settings. Assigning Controller on an authorized form then runs LoadTemplate, which
' reads the saved selector indexes and the permission parameters and finally calls LoadControl.
' RefreshProperties and UpdateColor push fonts, colors and link icons onto the control, and the
' event handlers at the bottom forward the control's events to the base form. ItemChange writes
' the control's selections back under the same keys that LoadTemplate reads. NewControl must run
' before Controller is set, because LoadTemplate uses the control without checking it for Nothing.
Imports TorneRel.Libraries.Serialization
Public Class FundamentalRanking
    Inherits frmMainModule

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below bind to this instance; NewControl replaces
    ''' it with a fresh control each time.
    ''' </summary>
    Private WithEvents ucFundamatalRanking As FundamantalRanking.ucFundamantalRanking
    ''' <summary>
    ''' Holds the decoded parameter-group text after ParamSet has expanded its placeholders; only
    ''' initialParameter sets it.
    ''' </summary>
    Dim strParamGroup As String = ""

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Copies every connection setting onto the control before AddControl hosts it, then sets
    ''' RefControl and builds the context menu. Any exception is logged and stops the remaining
    ''' steps.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            Me.ucFundamatalRanking = New FundamantalRanking.ucFundamantalRanking
            Me.ucFundamatalRanking.Name = "ucFundamantalRanking"
            Me.ucFundamatalRanking.KeyAuth = MainConfig.UserID
            Me.ucFundamatalRanking.SetIProxy() = MainConfig.Myproxy
            Me.ucFundamatalRanking.SetMyHttpVersion() = MainConfig.ProtocalVersion
            Me.ucFundamatalRanking.SetMyKeepAlive() = MainConfig.KeepAlive
            Me.ucFundamatalRanking.SetMySoapVersion() = MainConfig.SoapVersion
            Me.ucFundamatalRanking.SetMyTimeOut() = MainConfig.TimeoutWS
            Me.ucFundamatalRanking.Url = MainConfig.WebService
            Me.ucFundamatalRanking.Dock = DockStyle.Fill

            'Share on facebook
            If dictPermission.ContainsKey(FeatureType.SHARE_FACEBOOK) Then
                Me.ucFundamatalRanking.showFacebookBt = True
            Else
                Me.ucFundamatalRanking.showFacebookBt = False
            End If
            Me.AddControl(Me.ucFundamatalRanking)
            Me.AllowDrop = False
            RefControl = ucFundamatalRanking
            AddContextMenu()
            '---------- Set group Refresh Timer Config -------------
            UseQueue(1, False)
            '-------------------------------------------------------
            AddSetColorControls()
        Catch ex As Exception
            ' Log entries take the form "declaring type, method signature : message, error line".
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' The combo-box list is rebuilt only when authorized; otherwise ControlToolStripComboBoxs
    ''' keeps whatever it held before.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Me.Authorize Then
                ControlToolStripComboBoxs = New List(Of ToolStripComboBox)
                ControlToolStripComboBoxs.Add(ucFundamatalRanking.ComboBoxRankingType)
                ControlToolStripComboBoxs.Add(ucFundamatalRanking.ComboBoxPriodType)
                ControlToolStripComboBoxs.Add(ucFundamatalRanking.ComboBoxSelectGroup)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Both row colors and the background come from the same Controller.BgColor string, so table
    ''' rows do not alternate. A FontSize that CInt cannot convert throws here, and the catch then
    ''' skips the font name, the up/down/date colors and the link icons.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If ucFundamatalRanking Is Nothing Then Exit Sub
            UpdateFlash()
            ucFundamatalRanking.TableRowAColor = ColorTranslator.FromHtml(Controller.BgColor)
            ucFundamatalRanking.TableRowBColor = ColorTranslator.FromHtml(Controller.BgColor)
            ucFundamatalRanking.BgColor = ColorTranslator.FromHtml(Controller.BgColor)
            ucFundamatalRanking.GridColor = ColorTranslator.FromHtml(Controller.GridColor)
            ucFundamatalRanking.FontSize = CInt(Controller.FontSize)
            ucFundamatalRanking.FontName = Controller.FontName
            ucFundamatalRanking.UpColor = MainColor.Up
            ucFundamatalRanking.DownColor = MainColor.Down
            ucFundamatalRanking.DateColor = MainColor.DateTime
            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4

            ' ------------------------------------ LinkToolStripMenuItem -------------------------------------
            For Each item As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case item.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink Then
                            item.Image = ImageList1.Images.Item(3)
                        Else
                            item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 Then
                            item.Image = ImageList1.Images.Item(3)
                        Else
                            item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 Then
                            item.Image = ImageList1.Images.Item(3)
                        Else
                            item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 Then
                            item.Image = ImageList1.Images.Item(3)
                        Else
                            item.Image = Nothing
                        End If
                End Select
            Next

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Starts from defaults (command 0, period 0, group 1, picture height 0, on/off "False") and
    ''' replaces each one only with a saved value that is non-empty and numeric. For example "2"
    ''' gives index_cmd 2, "abc" leaves it at 0, and "2.6" passes IsNumeric and CInt rounds it to 3.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            initialParameter()
            Dim param As String                 ' parameter for return
            Dim index_cmd As Integer = 0      ' position of cmbINDEXCMD
            Dim index_priod As Integer = 0    ' position of cmbINDEXPRIOD
            Dim index_listrang As Integer = 1 ' position of listrangINDEX
            Dim Height_pic As Double = 0
            param = "False" ' parameter for return
            Dim savedValue As String = ""
            '------------------------- Pic Box Ranking Height -----------------------------------
            savedValue = Controller.GetParameter("FundamentalRankingHeightPictureBoxRanking")
            If savedValue <> "" Then
                If IsNumeric(savedValue) Then
                    Height_pic = Convert.ToDouble(savedValue)
                End If
            End If
            '------------------------- Index Command -----------------------------------
            savedValue = Controller.GetParameter("FundamentalRankingIndexCmd")
            If savedValue <> "" Then
                If IsNumeric(savedValue) Then
                    index_cmd = CInt(savedValue)
                End If
            End If
            '------------------------- Index Period -----------------------------------
            savedValue = Controller.GetParameter("FundamentalRankingIndexPeriod")
            If savedValue <> "" Then
                If IsNumeric(savedValue) Then
                    index_priod = CInt(savedValue)
                End If
            End If
            '------------------------- Index Select Group -----------------------------------
            savedValue = Controller.GetParameter("FundamentalRankingIndexSelectGroup")
            If savedValue <> "" Then
                If IsNumeric(savedValue) Then
                    index_listrang = CInt(savedValue)
                End If
            End If
            '------------------------- Select OnOff Symbol -----------------------------------
            savedValue = Controller.GetParameter("FundamentalRankingSelectOnOff")
            If savedValue <> "" Then
                If savedValue = "False" Then
                    param = "True"
                Else
                    param = "False"
                End If
            End If
            ' All selector values and the symbol map are assigned before LoadControl, which runs
            ' last so the control loads with the restored state.
            ucFundamatalRanking.IndexCmd = index_cmd
            ucFundamatalRanking.IndexPriod = index_priod
            ucFundamatalRanking.IndexSelectGroup = index_listrang
            ucFundamatalRanking.OnOffSymbol = param
            ucFundamatalRanking.HeightPictureBoxRanking = Height_pic
            ' Builds a name-to-title map from dicSET. The Item lookup by Name expects dicSET to be
            ' keyed by each symbol's Name. A duplicate name makes Add throw, which skips
            ' LoadControl.
            Dim dicSymbols As New Dictionary(Of String, String)
            For Each clsSmbls As clsSymbol In dicSET.Values
                dicSymbols.Add(clsSmbls.Name, dicSET.Item(clsSmbls.Name).Title)
            Next
            ucFundamatalRanking.dicSymbols = dicSymbols
            ucFundamatalRanking.LoadControl()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Does nothing when no permission entry exists for the controller's feature type. Parameters
    ''' that are Nothing or unnamed are skipped, and if a name repeats, the last value assigned
    ''' wins.
    ''' </summary>
    Private Sub initialParameter()
        Try
            If dictPermission.ContainsKey(Controller.FeatureTypeId) Then
                Dim permissionObj As clsPermission = dictPermission(Controller.FeatureTypeId)
                For Each Para As clsParameters In permissionObj.ParamList
                    If Not Para Is Nothing AndAlso Para.Name <> "" Then
                        If Para.Name = "TEXT_FUNDAMANTAL_RANKING_PERMISSION" Then
                            ucFundamatalRanking.ParaPermission = Decode(Para.Value)
                        ElseIf Para.Name = "TEXT_FUNDAMANTAL_RANKING_PARAMGROUP" Then
                            ' Order matters here: the value is decoded first, ParamSet then
                            ' expands the placeholders in the field, and only the expanded text is
                            ' handed to the control.
                            strParamGroup = Decode(Para.Value)
                            ParamSet()
                            ucFundamatalRanking.ParamGroup = strParamGroup
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Expands each placeholder into "symbol,symbol" pairs joined by semicolons, with the trailing
    ''' semicolon trimmed. For example, sector list {"A","B"} gives "A,A;B,B;" and then "A,A;B,B".
    ''' An empty list replaces the placeholder with an empty string.
    ''' </summary>
    Private Sub ParamSet()
        ' Detection uses InStr with CompareMethod.Text, which ignores case, while String.Replace
        ' below matches "[SECTOR]" exactly.
        If InStr(strParamGroup, "[SECTOR]", CompareMethod.Text) > 0 Then
            Dim strSelectSymbol As String = ""
            For Each str As String In arrSymbolListSector
                strSelectSymbol = strSelectSymbol & str & "," & str & ";"
            Next
            If strSelectSymbol <> "" Then
                strSelectSymbol = strSelectSymbol.Substring(0, strSelectSymbol.Length - 1)
            End If
            strParamGroup = strParamGroup.Replace("[SECTOR]", strSelectSymbol)
        End If
        ' Same expansion as the sector block, using the industry symbol list and the "[INDUSTRY]"
        ' placeholder.
        If InStr(strParamGroup, "[INDUSTRY]", CompareMethod.Text) > 0 Then
            Dim strSelectSymbol As String = ""
            For Each str As String In arrSymbolListIndustry
                strSelectSymbol = strSelectSymbol & str & "," & str & ";"
            Next
            If strSelectSymbol <> "" Then
                strSelectSymbol = strSelectSymbol.Substring(0, strSelectSymbol.Length - 1)
            End If
            strParamGroup = strParamGroup.Replace("[INDUSTRY]", strSelectSymbol)
        End If
    End Sub
    ''' <summary>
    ''' Every assignment on an authorized form reloads the template, so setting Controller again
    ''' re-applies the saved parameters and the permissions.
    ''' </summary>
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller() = value
            If Me.Authorize Then LoadTemplate()
        End Set
    End Property
    ''' <summary>
    ''' The early Exit Sub leaves the whole method, so MyBase.UpdateColor runs only when the control
    ''' exists. An exception inside the With block is logged and the base update still runs.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If ucFundamatalRanking Is Nothing Then Exit Sub
            With ucFundamatalRanking
                .NormalColor = MainColor.Normal
                .BgColor = MainColor.Bg
                .HeaderBgColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .GridColor = MainColor.Grid
                .BackColor = MainColor.Bg
                .TableRowAColor = MainColor.Bg
                .TableRowBColor = MainColor.Bg
                .BgTimeLineSymbColor = MainColor.Bg
                .UpColor = MainColor.Up
                .DownColor = MainColor.Down
                .DateColor = MainColor.DateTime
                .BgColumnPerChgColor = MainColor.SortHeaderBg
            End With

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        MyBase.UpdateColor()
    End Sub
    ''' <summary>
    ''' Raising Activated on the control activates the hosting module through the base form.
    ''' </summary>
    Private Sub ucFundamentalRanking_Activated() Handles ucFundamatalRanking.Activated
        MyBase.Active()
    End Sub
    ''' <summary>
    ''' The loading indicator is hidden or shown through the base form when the control asks for it;
    ''' these calls are skipped when no control exists.
    ''' </summary>
    Private Sub ucFundamentalRanking_Disableloading() Handles ucFundamatalRanking.Disableloading
        If ucFundamatalRanking Is Nothing Then Exit Sub
        SetHideLoading()
    End Sub
    ''' <summary>
    ''' Drag events are passed straight to the main application form together with the symbol and
    ''' its color.
    ''' </summary>
    Private Sub ucFundamentalRanking_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles ucFundamatalRanking.Drag
        mdlMain.frmMainAppRef.Drag(Symbol, Color)
    End Sub
    Private Sub ucFundamentalRanking_EnableLoading() Handles ucFundamatalRanking.EnableLoading
        If ucFundamatalRanking Is Nothing Then Exit Sub
        SetShowLoading()
    End Sub
    ''' <summary>
    ''' Saves the five current selections under the same keys LoadTemplate reads. OnOffSymbol is
    ''' stored as the control's current text, and LoadTemplate inverts that text when it reads it
    ''' back.
    ''' </summary>
    Private Sub ucFundamentalRanking_ItemChange() Handles ucFundamatalRanking.ItemChange
        Try
            Controller.SetParameter("FundamentalRankingHeightPictureBoxRanking", CStr(ucFundamatalRanking.HeightPictureBoxRanking))
            Controller.SetParameter("FundamentalRankingIndexCmd", CStr(ucFundamatalRanking.IndexCmd))
            Controller.SetParameter("FundamentalRankingIndexPeriod", CStr(ucFundamatalRanking.IndexPriod))
            Controller.SetParameter("FundamentalRankingIndexSelectGroup", CStr(ucFundamatalRanking.IndexSelectGroup))
            Controller.SetParameter("FundamentalRankingSelectOnOff", CStr(ucFundamatalRanking.OnOffSymbol))

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Passes the chosen symbol to the base form's open-with handling; any failure is logged.
    ''' </summary>
    Private Sub ucFundamentalRanking_OpenWith(ByVal Symbol As String) Handles ucFundamatalRanking.OpenWith
        Try
            SetValue_OpenWith(Symbol)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Errors reported by the control are passed on to the base form's SendErrorMsg unchanged.
    ''' </summary>
    Private Sub ucFundamentalRanking_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles ucFundamatalRanking.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub
    Private Sub ucComparativeRelativeStrength_ShareFB(ByVal str As String, ByVal imgStr As String) Handles ucFundamatalRanking.ShareFB
    End Sub

End Class
