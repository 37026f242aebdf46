' Hosts a comparative relative strength user control inside a module form and keeps it in step
' with the form's controller, colour scheme and permissions. NewControl builds the control and
' copies connection settings and index-naming values from global configuration onto it. Setting
' Controller then calls LoadTemplate when Authorize holds; LoadTemplate first applies permission
' parameters through initialParameter, then restores saved selections, the info toggle and the
' splitter height, and finally calls LoadControl. Events raised by the control flow back the other
' way: ItemChange and splitMove write the user's choices into the same controller parameters that
' LoadTemplate reads, so the parameter names in both places must match. The main methods catch
' exceptions and log them with the declaring type, method and line instead of rethrowing.
Imports System.ComponentModel
Imports TorneRel.Libraries.Serialization
Imports ComparativeRelativeStrength
Imports System.Xml.Serialization

Partial Public Class frmComparativeRelativeStrength
    Inherits frmMainModule
    ''' <summary>
    ''' Builds the hosted control and fills in all its connection, naming and permission values
    ''' before it is added to the form. After that it sets up the context menu and queueing, and
    ''' registers the combo boxes for colouring.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try

            With Me
                .ucComparativeRelativeStrength = New ComparativeRelativeStrength.ucComparativeRelativeStrength
                .ucComparativeRelativeStrength.Name = "ucComparativeRelativeStrength"
                .ucComparativeRelativeStrength.KeyAuth = MainConfig.UserID
                .ucComparativeRelativeStrength.SetIProxy = MainConfig.Myproxy
                .ucComparativeRelativeStrength.SetMyHttpVersion = MainConfig.ProtocalVersion
                .ucComparativeRelativeStrength.SetMyKeepAlive = MainConfig.KeepAlive
                .ucComparativeRelativeStrength.SetMySoapVersion = MainConfig.SoapVersion
                .ucComparativeRelativeStrength.SetMyTimeOut = MainConfig.TimeoutWS
                .ucComparativeRelativeStrength.URL = MainConfig.WebService
                .ucComparativeRelativeStrength.bIsSupportSETTHSIChangeName = mdlMain.bIsSupportSETTHSIChangeName
                .ucComparativeRelativeStrength.bIsSupportSET50FF = mdlMain.bIsSupportSET50FF
                .ucComparativeRelativeStrength.bIsSupportSET100FF = mdlMain.bIsSupportSET100FF
                .ucComparativeRelativeStrength.strSETTHSIUseName = mdlMain.strSETTHSIUseName
                .ucComparativeRelativeStrength.strSET50FFUseName = mdlMain.strSET50FFUseName
                .ucComparativeRelativeStrength.strSET100FFUseName = mdlMain.strSET100FFUseName
                ' The share button is shown only when the permission dictionary contains the share
                ' feature key. The value stored under that key is not read.
                If (mdlMain.dictPermission.ContainsKey(FeatureType.SHARE_FACEBOOK)) Then
                    .ucComparativeRelativeStrength.showFacebookBt = True
                Else
                    .ucComparativeRelativeStrength.showFacebookBt = False
                End If
                ' AddControl has its own Try so that a failure there does not stop the steps
                ' below. RefControl is assigned again after this block, so it points at the
                ' control even if AddControl threw before the assignment inside the Try.
                Try
                    AddControl(.ucComparativeRelativeStrength)
                    RefControl = ucComparativeRelativeStrength
                Catch ex As Exception
                End Try

                .ucComparativeRelativeStrength.RowRanking = 5
                RefControl = ucComparativeRelativeStrength
                AddContextMenu()
                UseQueue(1, False)
                AddSetColorControls()

                .ucComparativeRelativeStrength.Dock = DockStyle.Fill

            End With

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Collects the control's market, period and sort combo boxes into the base form's lists. Both
    ''' lists are replaced with new ones, and ControlToolStrips stays empty because the control
    ''' contributes no tool strips. When Authorize is false nothing is touched, and any earlier
    ''' lists stay as they were.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If (Authorize) Then
                ControlToolStrips = New List(Of ToolStrip)()
                ControlToolStripComboBoxs = New List(Of ToolStripComboBox)()
                ControlToolStripComboBoxs.Add(ucComparativeRelativeStrength.comboBoxMarketReturn)
                ControlToolStripComboBoxs.Add(ucComparativeRelativeStrength.comboBoxPeriodReturn)
                ControlToolStripComboBoxs.Add(ucComparativeRelativeStrength.comboBoxSortReturn)

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Pushes the controller's font, background and grid settings onto the control, copies the four
    ''' link flags into the form, and then updates the Link menu. Colours are stored as HTML colour
    ''' strings and converted with ColorTranslator.FromHtml; for example, "#000000" becomes black.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If (ucComparativeRelativeStrength Is Nothing) Then Return
            UpdateFlash()
            ucComparativeRelativeStrength.FontSize = Controller.FontSize
            ucComparativeRelativeStrength.FontName = Controller.FontName
            ucComparativeRelativeStrength.BgColor = ColorTranslator.FromHtml(Controller.BgColor)
            ucComparativeRelativeStrength.GridColor = ColorTranslator.FromHtml(Controller.GridColor)
            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4
            ' Menu items are matched by their localized resource text, so an item whose text
            ' equals none of the four link strings is left alone. A matching item shows the image
            ' at index 3 of ImageList1 when its link flag is set and shows no image otherwise.
            For Each menu As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case menu.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink Then
                            menu.Image = ImageList1.Images(3)
                        Else
                            menu.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 Then
                            menu.Image = ImageList1.Images(3)
                        Else
                            menu.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 Then
                            menu.Image = ImageList1.Images(3)
                        Else
                            menu.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 Then
                            menu.Image = ImageList1.Images(3)
                        Else
                            menu.Image = Nothing
                        End If
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Copies each colour of the shared MainColor scheme onto the control. The base UpdateColor
    ''' sits outside the Try, so it still runs after a logged exception. The early Return when the
    ''' control is Nothing exits the method, so in that case the base call is skipped.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If (ucComparativeRelativeStrength Is Nothing) Then Return
            With ucComparativeRelativeStrength
                .BgColor = MainColor.Bg
                .HeaderBgColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .GridColor = MainColor.Grid
                .ValueColor = MainColor.Value
                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .DownColor = MainColor.Down
                .CeilingColor = MainColor.Ceiling
                .FloorColor = MainColor.Floor
                .VolumeColor = MainColor.Volume
                .FlashColor = MainColor.Flash
                .DateColor = MainColor.DateTime
                .SortHeaderBg = MainColor.SortHeaderBg
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
        MyBase.UpdateColor()
    End Sub

    ''' <summary>
    ''' Restores the user's saved state. initialParameter runs first so that period, market and
    ''' realtime settings are on the control before the selections are applied and LoadControl runs.
    ''' Each numeric parameter defaults to 0 when it is missing or not numeric; for example, a
    ''' stored "abc" for the market selects index 0.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            initialParameter()
            Dim param As String = ""
            Dim mMarketReturn As Integer = 0
            Dim mPeriodReturn As Integer = 0
            Dim mSortReturn As Integer = 0
            Dim Onoff As Boolean = True
            Dim HeightSL As Integer = 0
            param = Controller.GetParameter("ComparativeRelativeStrengthMarket", Nothing)
            If (param <> "") Then
                If (IsNumeric(param)) Then
                    mMarketReturn = CInt(param)
                End If
            End If
            param = Controller.GetParameter("ComparativeRelativeStrengthPeriod", Nothing)
            If (param <> "") Then
                If (IsNumeric(param)) Then
                    mPeriodReturn = CInt(param)
                End If
            End If
            param = Controller.GetParameter("ComparativeRelativeStrengthSort", Nothing)
            If (param <> "") Then
                If (IsNumeric(param)) Then
                    mSortReturn = CInt(param)
                End If
            End If
            ' The info toggle stays True when no value is stored. Any stored value other than
            ' exactly "True" turns it off.
            param = Controller.GetParameter("ComparativeRelativeStrengthInfo", Nothing)
            If (param <> "") Then
                If (param = "True") Then
                    Onoff = True
                Else
                    Onoff = False
                End If
            End If

            ' Here the value goes straight to CInt without an IsNumeric check. A non-numeric value
            ' raises an exception, which the Catch logs, and the steps after it, including
            ' LoadControl, do not run.
            param = Controller.GetParameter("ComparativeRelativeStrengthSplitSize", Nothing)
            If (param <> "") Then
                HeightSL = CInt(param)
            Else
                HeightSL = 0
            End If

            ' Each stored index must lie between -1 and the combo box's item count minus one. A
            ' value outside that range throws ArgumentOutOfRangeException, which is logged, and
            ' LoadControl is then skipped.
            ucComparativeRelativeStrength.comboBoxMarketReturn.SelectedIndex = mMarketReturn
            ucComparativeRelativeStrength.comboBoxSortReturn.SelectedIndex = mSortReturn
            ucComparativeRelativeStrength.comboBoxPeriodReturn.SelectedIndex = mPeriodReturn
            ucComparativeRelativeStrength.OnOffBoo = Onoff
            ' A height of 0, whether stored or used because nothing was stored, leaves the
            ' control's current ranking height unchanged.
            If (HeightSL <> 0) Then
                ucComparativeRelativeStrength.HeightPlRanking = HeightSL
            End If
            ucComparativeRelativeStrength.LoadControl()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Applies this feature's permission parameters to the control. If the permission dictionary
    ''' has no entry for the controller's feature id, nothing is set. Entries that are Nothing or
    ''' have an empty name are skipped, names not listed here are ignored, and every used value
    ''' passes through mdlFunctions.Decode first.
    ''' </summary>
    Private Sub initialParameter()
        Try

            If (mdlMain.dictPermission.ContainsKey(Controller.FeatureTypeId)) Then
                Dim objPermission As clsPermission = mdlMain.dictPermission(Controller.FeatureTypeId)
                For Each param As clsParameters In objPermission.ParamList
                    If (param IsNot Nothing AndAlso param.Name <> "") Then
                        If param.Name = "TEXT_COMPARATIVERELATIVESTRENGTH_PERIOD" Then
                            ucComparativeRelativeStrength.PeriodTime = mdlFunctions.Decode(param.Value)

                        End If

                        If param.Name = "TEXT_COMPARATIVERELATIVESTRENGTH_TYPE" Then
                            Dim M_Market As String = mdlFunctions.Decode(param.Value)
                            Dim IsSupport50 As Boolean = False


                            ' Each placeholder test runs on the decoded original value, so both
                            ' placeholders are found even after the first has been replaced.
                            ' [SECTOR] and [INDUSTRY] are replaced by the global symbol lists
                            ' joined with semicolons, with the trailing separator trimmed, and the
                            ' same lists are handed to the control. For example, sectors A and B
                            ' give "A;B", and an empty list replaces the placeholder with an empty
                            ' string.
                            If (InStr(mdlFunctions.Decode(param.Value), "[SECTOR]") > 0) Then
                                Dim M_Sector As String = ""
                                ucComparativeRelativeStrength.setSIList = mdlMain.arrSymbolListSector
                                For Each Sec As String In mdlMain.arrSymbolListSector
                                    M_Sector &= Sec & ";"
                                Next
                                If (M_Sector <> "") Then
                                    M_Sector = M_Sector.Substring(0, M_Sector.Length - 1)
                                End If
                                M_Market = M_Market.Replace("[SECTOR]", M_Sector)
                            End If
                            If (InStr(mdlFunctions.Decode(param.Value), "[INDUSTRY]") > 0) Then
                                Dim M_Industry As String = ""
                                ucComparativeRelativeStrength.setIVList = mdlMain.arrSymbolListIndustry
                                For Each Ind As String In mdlMain.arrSymbolListIndustry
                                    M_Industry &= Ind & ";"
                                Next
                                If (M_Industry <> "") Then
                                    M_Industry = M_Industry.Substring(0, M_Industry.Length - 1)
                                End If
                                M_Market = M_Market.Replace("[INDUSTRY]", M_Industry)
                            End If

                            ' Text without placeholders reaches MarketType unchanged, apart from
                            ' decoding.
                            ucComparativeRelativeStrength.MarketType = M_Market


                        End If

                        If (param.Name = "TEXT_COMPARATIVERELATIVESTRENGTH_PERMISSION_REALTIME") Then
                            ucComparativeRelativeStrength.PermissionRealtime = mdlFunctions.Decode(param.Value)
                        End If


                    End If
                Next
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Assigning the controller is what restores the user's saved state, because the setter calls
    ''' LoadTemplate whenever Authorize is true. XmlIgnore keeps this property out of XML
    ''' serialization of the form.
    ''' </summary>
    <XmlIgnore()> _
    Public Overrides Property Controller As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(value As ModuleController)
            MyBase.Controller = value
            If (Authorize) Then
                LoadTemplate()
            End If
        End Set
    End Property

#Region "Event"


    ''' <summary>
    ''' Activating the hosted control makes this module form the active one.
    ''' </summary>
    Private Sub ucComparativeRelativeStrength_Activated() Handles ucComparativeRelativeStrength.Activated
        Active()
    End Sub


    ''' <summary>
    ''' The control's loading events switch the form's loading indicator. They are ignored once the
    ''' control reference is Nothing.
    ''' </summary>
    Private Sub ucComparativeRelativeStrength_Disableloading() Handles ucComparativeRelativeStrength.Disableloading
        If (ucComparativeRelativeStrength Is Nothing) Then Return
        SetHideLoading()
    End Sub

    ''' <summary>
    ''' Passes a dragged symbol and its colour on to the main application window.
    ''' </summary>
    Private Sub ucComparativeRelativeStrength_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles ucComparativeRelativeStrength.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    Private Sub ucComparativeRelativeStrength_EnableLoading() Handles ucComparativeRelativeStrength.EnableLoading
        If (ucComparativeRelativeStrength Is Nothing) Then Return
        SetShowLoading()
    End Sub

    ''' <summary>
    ''' Stores the current combo indexes and the info toggle under the same names LoadTemplate
    ''' reads, so the next template load restores them. A failure here is logged, and later
    ''' parameters in the sequence are not written.
    ''' </summary>
    Private Sub ucComparativeRelativeStrength_ItemChange() Handles ucComparativeRelativeStrength.ItemChange
        Try
            Controller.SetParameter("ComparativeRelativeStrengthMarket", ucComparativeRelativeStrength.comboBoxMarketReturn.SelectedIndex)
            Controller.SetParameter("ComparativeRelativeStrengthSort", ucComparativeRelativeStrength.comboBoxSortReturn.SelectedIndex)
            Controller.SetParameter("ComparativeRelativeStrengthPeriod", ucComparativeRelativeStrength.comboBoxPeriodReturn.SelectedIndex)
            Controller.SetParameter("ComparativeRelativeStrengthInfo", ucComparativeRelativeStrength.OnOffBoo)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Hands the chosen symbol to the base form's open-with handling.
    ''' </summary>
    Private Sub ucComparativeRelativeStrength_OpenWith(ByVal Symbol As String) Handles ucComparativeRelativeStrength.OpenWith
        SetValue_OpenWith(Symbol)
    End Sub


    ''' <summary>
    ''' Errors reported by the control go through the form's own SendErrorMsg with the sub name and
    ''' message unchanged.
    ''' </summary>
    Private Sub ucComparativeRelativeStrength_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles ucComparativeRelativeStrength.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub

    Private Sub ucComparativeRelativeStrength_ShareFB(str As String, imgStr As String) Handles ucComparativeRelativeStrength.ShareFB
    End Sub

    ''' <summary>
    ''' Stores the splitter height under the name LoadTemplate reads. A height of 0 saved here is
    ''' later treated as no saved height, and the control keeps its default.
    ''' </summary>
    Private Sub ucComparativeRelativeStrength_splitMove() Handles ucComparativeRelativeStrength.splitMove
        Controller.SetParameter("ComparativeRelativeStrengthSplitSize", ucComparativeRelativeStrength.HeightPlRanking)
    End Sub

#End Region

End Class
