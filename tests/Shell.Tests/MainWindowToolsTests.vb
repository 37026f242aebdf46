Imports System.Threading
Imports SmartPortal
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.Serialization
Imports Xunit

''' <summary>
''' The main window's own jobs (second half): settings, hot keys, alerts, news, through
''' the program's main window (its default instance, as the dialogs reach it) and its dialogs.
''' </summary>
<Collection("SmartWS")>
Public Class MainWindowToolsTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
        MainWindow()
        MainConfig.WebService = fixture.ServiceUrl
        MainConfig.TimeoutWS = 10000
        MainConfig.UserID = "main-window-tools"
    End Sub

    ''' <summary>The main window as the program's forms reach it (mdiPortal's default instance).</summary>
    Private Shared Function MainWindow() As mdiPortal
        Dim oMain As mdiPortal = SmartPortal.My.MyProject.Forms.mdiPortal
        oMain.CreateControl()
        Return oMain
    End Function

    ''' <summary>An LE line: the 38 SET_LE fields, then IPO, industry, board lot, type, ceiling, floor, sector.</summary>
    Private Shared Function LeLine(ByVal strSymbol As String, ByVal strLast As String) As String
        Dim arr(44) As String
        For i = 0 To 44 : arr(i) = "0" : Next
        arr(Message.SET_LE.Share) = strSymbol
        arr(Message.SET_LE.ExcPrice) = strLast
        arr(Message.SET_LE.ExcVolume) = "10"
        arr(Message.SET_LE.Timestamp) = "10:15:00"
        arr(Message.SET_LE.Change) = "1.00"
        arr(Message.SET_LE.PChange) = "2.92"
        arr(40) = "100"
        Return "LE," & String.Join(";", arr)
    End Function

    <Fact>
    Public Sub ASettingChangedInTheOptionsDialogIsSavedAndReadBack()
        Dim strDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "MainWindowToolsSettings")
        IO.Directory.CreateDirectory(strDir)
        MainConfig.LocalConfigGeneralFile = IO.Path.Combine(strDir, "General.xml")
        MainConfig.LocalConfigFontFile = IO.Path.Combine(strDir, "Font.xml")
        MainConfig.LocalConfigColorFile = IO.Path.Combine(strDir, "Color.xml")
        MainConfig.LocalConfigConnectionFile = IO.Path.Combine(strDir, "Connection.xml")
        MainGeneral = New clsGeneralSetting
        MainFont = New clsFontSetting
        MainColor = New clsColorSetting
        MainConnection = New clsConnectionSetting
        MainWindow()

        Using oDialog As New frmDialogSetting
            oDialog.Show()
            Application.DoEvents()
            oDialog.CheckBox_AutoComplete.Checked = False
            oDialog.RadioButton_UsingFirewall.Checked = True
            oDialog.TextBox_ProxyAddress.Text = "127.0.0.1"
            oDialog.Button2.PerformClick()
        End Using

        Dim oGeneral = CType(SerializeProvider.Load(MainConfig.LocalConfigGeneralFile, GetType(clsGeneralSetting)), clsGeneralSetting)
        Assert.Equal("N", oGeneral.AutoComplete)
        Assert.Equal("Y", oGeneral.Tooltip)
        Dim oConnection = CType(SerializeProvider.Load(MainConfig.LocalConfigConnectionFile, GetType(clsConnectionSetting)), clsConnectionSetting)
        Assert.Equal("Y", oConnection.Firewall)
        Assert.Equal("127.0.0.1", oConnection.ProxyAddress)
    End Sub

    <Fact>
    Public Sub AHotKeyPressedInThePortalOpensItsTemplate()
        Dim oMain As mdiPortal = MainWindow()
        Dim oPrevious As Template = TemplateList.ActiveTemplate
        Dim oTemplate As New Template With {.Name = "F7 layout"}
        TemplateList.Templates.Add(oTemplate)
        dictTemplateInfoDetail = New SortedDictionary(Of String, TemplateInfoDetailItem) From {
            {oTemplate.Name, New TemplateInfoDetailItem With {.template_name = oTemplate.Name, .type = enumTemplateTypeId.customize_template, .hotkey_code = "7"}}}
        TemplateList.UpdateHotkey(oTemplate.Name, 7, 0, False)
        RegisterHotKeyCodes(oMain.Handle)

        ' F7 reaches the portal as a key (Mono has no RegisterHotKey, so no WM_HOTKEY comes).
        Dim oReminder = frmMainAppRef.wsReCheckRemindUserExpired
        Dim oKey As System.Windows.Forms.Message = System.Windows.Forms.Message.Create(oMain.Handle, &H100, New IntPtr(Keys.F7), IntPtr.Zero)
        Assert.True(oMain.PreProcessMessage(oKey))
        Assert.Same(oTemplate, TemplateList.ActiveTemplate)
        ' A template loaded asks for the expiry reminder (Cmd 0128, once a day); its reply comes on
        ' the window's message loop, which the test runs until it is in.
        If frmMainAppRef.wsReCheckRemindUserExpired IsNot oReminder Then
            Dim bReplied As Boolean = False
            AddHandler frmMainAppRef.wsReCheckRemindUserExpired.ReturnValueCompleted, Sub(s, e) bReplied = True
            Assert.True(PumpUntil(Function() bReplied, 15000))
        End If

        ' A key that no template holds is left to the window.
        Dim oOther As System.Windows.Forms.Message = System.Windows.Forms.Message.Create(oMain.Handle, &H100, New IntPtr(Keys.F8), IntPtr.Zero)
        Assert.False(oMain.PreProcessMessage(oOther))
        Assert.Same(oTemplate, TemplateList.ActiveTemplate)
        TemplateList.Templates.Remove(oTemplate)
        TemplateList.ActiveTemplate = oPrevious
    End Sub

    <Fact>
    Public Sub AnAlertRuleRaisesItsPopupOnAMatchingRealTimeLineOnly()
        MainWindow()
        MainConfig.LocalConfigAlertFile = IO.Path.Combine(IO.Path.GetTempPath(), "MainWindowToolsAlert.xml")
        MainFont = New clsFontSetting
        MainColor = New clsColorSetting
        frmAlertPopupWindow = New frmAlertPopup
        Using oAlert As New frmAlertSetting
            oAlert.Show()
            Application.DoEvents()
            oAlert.wcAlertSetting.AddCondition("PTT", TorneRel.Windows.Forms.AlertSettings.Condition.ConditionModes.Normal, TorneRel.Windows.Forms.AlertSettings.Condition.AlertTypes.Price, ">=", "35", "Take profit")
            ' A rule on a symbol that never trades is harmless: it never fires.
            oAlert.wcAlertSetting.AddCondition("NOSUCH", TorneRel.Windows.Forms.AlertSettings.Condition.ConditionModes.Normal, TorneRel.Windows.Forms.AlertSettings.Condition.AlertTypes.Price, ">=", "1", "")
            ' The symbol column of a row of the Alert Popup list ("" before the list is built).
            Dim Row As Func(Of Integer, String) = Function(i)
                                                      Try
                                                          Return frmAlertPopupWindow.wcPopup.oGridList.TextMatrix(i, 1).Trim
                                                      Catch ex As Exception
                                                          Return ""
                                                      End Try
                                                  End Function

            oAlert.DataIn(LeLine("PTT", "34.75"), "LE")
            oAlert.DataIn(LeLine("AOT", "61.50"), "LE")
            PumpUntil(Function() False, 500)
            Assert.Equal("", Row(2))

            oAlert.DataIn(LeLine("PTT", "35.25"), "LE")
            Assert.True(PumpUntil(Function() Row(2) = "PTT", 15000))
            Assert.Equal("", Row(3))
        End Using
    End Sub

    <Fact>
    Public Sub ANewsItemOpensItsDetailAndIsLoggedOnTheServer()
        Dim oMain As mdiPortal = MainWindow()
        dictPermission(FeatureType.News) = New clsPermission With {.FeaturesType = FeatureType.News}
        dictPermission(FeatureType.News).ParamList.Add(New clsParameters With {.Name = "TEXT_KEEP_LOG", .Value = Encode("Y")})

        ' As the news window hands on a headline of the stand-in's data/news.txt.
        oMain.OpenNewsDetail("N1002", "0200")

        Assert.NotNull(oMain.frmReadNewsBCS)
        Assert.True(oMain.frmReadNewsBCS.Visible)
        Assert.Equal("N1002", oMain.frmReadNewsBCS._strNewsId)
        ' The server counts the stories opened (Cmd 0119): the portal's read is the first.
        Dim oService = oFixture.NewService()
        PumpUntil(Function() False, 2000)
        Assert.Equal("2", oService.ReturnValue("main-window-tools", "0119", "N1002|main-window-tools|0200|1"))
        oMain.frmReadNewsBCS.Dispose()
    End Sub

End Class
