' Tests of the module lifecycle that call the shared program state directly, without starting the
' main window. The constructor fills the settings and public lists that window creation reads.
' Each test then builds a ModuleController, grants or removes its feature in dictPermission, and
' calls CreateNewForm. SaveAndLoad sends a template through a temporary file, so a test can check
' the window rebuilt from what was saved. MainVar and dictTemplateInfoDetail are changed for one
' test and put back in Finally, because later tests in the same process read them.
Imports SmartPortal
Imports Xunit

''' <summary>
''' The module lifecycle of the program: a window is a ModuleController of a
''' FeatureType; saved in a template and loaded back, it opens as its module with its control, the
''' real-time message types of its feature and its saved parameters.
''' </summary>
Public Class Part069Tests

    ''' <summary>The settings of a user with no saved settings (as LoadUserSetting makes them), the connection settings and the start's lists, empty.</summary>
    Public Sub New()
        ' Each settings object is made only while it is still Nothing, so one that another test
        ' class already set up is kept.
        If MainColor Is Nothing Then MainColor = New clsColorSetting
        ' The connection settings the config page gives.
        MainConfig.UserID = "USER"
        ' Unlike the objects around them, these connection values are assigned on every
        ' construction.
        MainConfig.WebService = "http://127.0.0.1/SmartWS/Service.asmx"
        MainConfig.TimeoutWS = 10000
        MainConfig.ProtocalVersion = Net.HttpVersion.Version11
        MainConfig.SoapVersion = Web.Services.Protocols.SoapProtocolVersion.Soap11
        If MainFont Is Nothing Then MainFont = New clsFontSetting
        If MainGeneral Is Nothing Then MainGeneral = New clsGeneralSetting
        If oEncryptDecrypt Is Nothing Then oEncryptDecrypt = New TorneRel.Libraries.EncryptCharacter.EncryptCharacter
        ' The code under test needs an active template; an existing one is reused and never
        ' replaced.
        If TemplateList.ActiveTemplate Is Nothing Then TemplateList.ActiveTemplate = New Template With {.Name = "Part 069"}
        ' Each public static field of mdlMain that is still Nothing gets a new empty instance, but
        ' only if its type is generic and has a parameterless constructor. The code under test
        ' then finds empty collections instead of Nothing. Any other field is left as it is.
        For Each oField As Reflection.FieldInfo In GetType(ModuleController).Assembly.GetType("SmartPortal.mdlMain").GetFields(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
            If oField.GetValue(Nothing) Is Nothing AndAlso oField.FieldType.IsGenericType AndAlso oField.FieldType.GetConstructor(Type.EmptyTypes) IsNot Nothing Then oField.SetValue(Nothing, Activator.CreateInstance(oField.FieldType))
        Next
    End Sub

    ''' <summary>
    ''' Saves with the template's own Save and reads back with SerializeProvider.Load, so the result
    ''' is what a saved file gives. The temporary file is deleted even when Save or Load throws.
    ''' </summary>
    Private Shared Function SaveAndLoad(ByVal oTemplate As Template) As Template
        Dim strFile As String = IO.Path.GetTempFileName()
        Try
            oTemplate.Save(strFile)
            Return CType(TorneRel.Libraries.Serialization.SerializeProvider.Load(strFile, GetType(Template)), Template)
        Finally
            IO.File.Delete(strFile)
        End Try
    End Function

    ''' <summary>
    ''' The window is rebuilt from the loaded copy, not from oModule: CreateNewForm first, then
    ''' LoadElementContent, before the form and its parameters are checked.
    ''' </summary>
    <Fact>
    Public Sub ModuleComesBackFromASavedTemplateWithItsControlMessagesAndParameters()
        ' The user holds the feature (the licence check of CreateNewForm reads dictPermission).
        dictPermission(FeatureType.LastOddLot) = New clsPermission With {.FeaturesType = FeatureType.LastOddLot}
        Dim oTemplate As New Template With {.Name = "Shell test"}
        Dim oModule As New ModuleController With {.FeatureTypeId = FeatureType.LastOddLot, .Left = 5, .Top = 5, .Width = 50, .Height = 50}
        oModule.SetParameter("TEST_ROWS", "25")
        oTemplate.Windows.Add(oModule)

        Dim oLoaded As ModuleController = SaveAndLoad(oTemplate).Windows(0)
        oLoaded.CreateNewForm()
        oLoaded.LoadElementContent()

        Assert.IsType(Of LastOddLot)(oLoaded.Form)
        Assert.IsType(Of prjLastOddLot.wcLastOddLot)(oLoaded.Form.RefControl)
        ' Ties the loaded window's message types to the feature id read back from the file.
        Assert.Equal(GetWindowReceiveMsg(FeatureType.LastOddLot), oLoaded.Form.ReceiveMsg)
        ' "25" was set before saving, so it can only come from the saved file.
        Assert.Equal("25", oLoaded.GetParameter("TEST_ROWS"))
    End Sub

    <Fact>
    Public Sub AWindowOfAFeatureNotHeldOpensWithoutItsControl()
        ' Without the permission entry the licence check fails. The form is still made as the
        ' feature's type, but Authorize is False and no control is created.
        dictPermission.Remove(FeatureType.TopActive)
        Dim oModule As New ModuleController With {.FeatureTypeId = FeatureType.TopActive, .Width = 50, .Height = 50}
        oModule.CreateNewForm()

        Assert.IsType(Of TopActive)(oModule.Form)
        Assert.False(oModule.Form.Authorize)
        Assert.Null(oModule.Form.RefControl)
    End Sub

    <Fact>
    Public Sub AWindowKeepsItsPlaceInTheMainAreaWhenItOpens()
        ' The main area lies right of the side panels and below the bars.
        Dim oMainVar As MyVariable = MainVar
        ' CreateNewForm reads these main-area bounds; MainVar is assigned back in Finally.
        MainVar.MaxWidth = 1000 : MainVar.MaxHeight = 800 : MainVar.LeftPos = 100 : MainVar.TopPos = 60
        Try
            dictPermission(FeatureType.LastOddLot) = New clsPermission With {.FeaturesType = FeatureType.LastOddLot}
            Dim oModule As New ModuleController With {.FeatureTypeId = FeatureType.LastOddLot, .Left = 20, .Top = 10, .Width = 50, .Height = 50}
            oModule.CreateNewForm()

            ' The window asked for Left 20 and Top 10 and must keep them after CreateNewForm.
            Assert.Equal(20.0F, oModule.Left)
            Assert.Equal(10.0F, oModule.Top)
        Finally
            MainVar = oMainVar
        End Try
    End Sub

    ''' <summary>News bar: a column type given without its file ("7;") still leaves the bar set up, with its menu.</summary>
    <Fact>
    Public Sub NewsBarIsSetUpWhenAColumnTypeHasNoFile()
        Dim oPermission As New clsPermission With {.FeaturesType = FeatureType.News}
        ' Two column types separated by "|". "7;" has no file, and "8;/docs/a.htm" has one. The
        ' assertion below expects type 8 stored as "docs/a.htm;;": the leading slash is dropped
        ' and ";;" is added. Type 7 must not stop the set-up.
        oPermission.ParamList.Add(New clsParameters With {.Name = "TEXT_EFIN_COLUMN_TYPE_PATH", .Value = Encode("7;|8;/docs/a.htm")})
        dictPermission(FeatureType.News) = oPermission
        Using oBar As New NewsBar
            oBar.CreateNewsControl()
            Assert.Same(oBar.wcNewBareFin, oBar.RefControl)
            Assert.Same(oBar.ContextMenuStrip1, oBar.wcNewBareFin.ContextMenuStrip)
            Assert.Equal("docs/a.htm;;", dictNewseFinColumnTypePath("8"))
        End Using
    End Sub

    <Fact>
    Public Sub ATfexTickerKeepsItsStockBoardFiltersOffThroughASavedTemplate()
        dictPermission(FeatureType.TickerTFEXExpand) = New clsPermission With {.FeaturesType = FeatureType.TickerTFEXExpand}
        Dim oTemplate As New Template With {.Name = "Shell test"}
        Dim oModule As New ModuleController With {.FeatureTypeId = FeatureType.TickerTFEXExpand, .Width = 50, .Height = 50}
        oTemplate.Windows.Add(oModule)
        ' The form is created before saving, so the template holds what a live ticker saves. The
        ' three board filters must still read No on the rebuilt ticker.
        oModule.CreateNewForm()

        Dim oLoaded As ModuleController = SaveAndLoad(oTemplate).Windows(0)
        oLoaded.CreateNewForm()

        With CType(oLoaded.Form, Ticker).wcTickerSET1
            Assert.Equal(TorneRel.Windows.Forms.Tickers.YesNo.No, .FilterDR)
            Assert.Equal(TorneRel.Windows.Forms.Tickers.YesNo.No, .FilterETF)
            Assert.Equal(TorneRel.Windows.Forms.Tickers.YesNo.No, .FilterLIETF)
        End With
    End Sub

    ''' <summary>SET shares its value with another name of the scan's enum (TypeSet), which its text may give.</summary>
    <Theory>
    <InlineData("NVDR", TorneRel.Windows.Forms.ScanTopFundamental.enumSymbolType.NVDR)>
    <InlineData("SET", TorneRel.Windows.Forms.ScanTopFundamental.enumSymbolType.SET)>
    Public Sub AFundamentalScanOpenedWithASymbolGroupScansThatGroup(ByVal strGroup As String, ByVal eExpected As TorneRel.Windows.Forms.ScanTopFundamental.enumSymbolType)
        dictPermission(FeatureType.ScanTopFundamental) = New clsPermission With {.FeaturesType = FeatureType.ScanTopFundamental}
        ' InitialValue carries the group text into CreateNewForm, and the scan's SymbolType must
        ' be the enum member that text names.
        Dim oModule As New ModuleController With {.FeatureTypeId = FeatureType.ScanTopFundamental, .Width = 50, .Height = 50, .InitialValue = strGroup}
        oModule.CreateNewForm()

        Assert.Equal(eExpected, CType(oModule.Form, ScanTopFundamental).wcScanTopFundamental1.SymbolType)
    End Sub

    <Fact>
    Public Sub ApplyInTheFontDialogSetsTheWindowsFontAndKeepsTheDialogOpen()
        dictPermission(FeatureType.LastOddLot) = New clsPermission With {.FeaturesType = FeatureType.LastOddLot}
        Dim oModule As New ModuleController With {.FeatureTypeId = FeatureType.LastOddLot, .Width = 50, .Height = 50}
        oModule.CreateNewForm()
        ' Set inside the timer's tick, because ShowDialog blocks this method until the dialog
        ' closes.
        Dim bOpenAfterApply As Boolean = False
        frmSetFontDialog = New frmFontSettingDialog
        frmSetFontDialog.Form = oModule.Form
        frmSetFontDialog.FontName = CStr(frmSetFontDialog.lbFontName.Items(0))
        frmSetFontDialog.FontSize = 14
        ' The window's Font...: Apply, then Cancel once the dialog is up.
        Using oClick As New System.Windows.Forms.Timer With {.Interval = 50}
            ' The timer stops first so it fires only once. The tick clicks Apply, pumps messages,
            ' records whether the dialog is still shown, and then clicks Cancel, which ends
            ' ShowDialog. The size 14 must stay on the window even after Cancel.
            AddHandler oClick.Tick, Sub()
                                        oClick.Stop()
                                        frmSetFontDialog.ButtonApply.PerformClick()
                                        Application.DoEvents()
                                        bOpenAfterApply = frmSetFontDialog.Visible
                                        frmSetFontDialog.Cancel_Button.PerformClick()
                                    End Sub
            oClick.Start()
            frmSetFontDialog.ShowDialog()
        End Using

        Assert.True(bOpenAfterApply)
        Assert.Equal("14", oModule.FontSize)
    End Sub

    ''' <summary>The template buttons of a list whose standard template comes first: each customized one after it still joins the customized list.</summary>
    <Fact>
    Public Sub ACustomizedTemplateAfterAStandardOneJoinsTheCustomizedList()
        Dim dictBefore As SortedDictionary(Of String, TemplateInfoDetailItem) = dictTemplateInfoDetail
        ' Standard template first, customized second; the real dictionary is put back in Finally.
        dictTemplateInfoDetail = New SortedDictionary(Of String, TemplateInfoDetailItem) From {
            {"Std", New TemplateInfoDetailItem With {.template_name = "Std", .type = enumTemplateTypeId.standard_template}},
            {"Mine", New TemplateInfoDetailItem With {.template_name = "Mine", .type = enumTemplateTypeId.customize_template}}}
        Try
            Using oMain As New mdiPortal
                ' The private InitializeTemplateButtons is called through reflection with the
                ' names, the customize panel and False. The private customize list must then hold
                ' only "Mine".
                GetType(mdiPortal).GetMethod("InitializeTemplateButtons", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oMain, New Object() {New List(Of String) From {"Std", "Mine"}, oMain.PanelCustomize, False})
                Dim lstCustomized = CType(GetType(mdiPortal).GetField("oListCustomizeTemplate", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(oMain), List(Of String))
                Assert.Equal(New String() {"Mine"}, lstCustomized.ToArray())
            End Using
        Finally
            dictTemplateInfoDetail = dictBefore
        End Try
    End Sub

    ''' <summary>Two letters typed in the template search box within one render tick: the panel holds only the buttons of the second search.</summary>
    <Fact>
    Public Sub ASecondLetterTypedBeforeTheFirstSearchIsShownLeavesOnlyItsTemplateButtons()
        Using oMain As New mdiPortal
            ' "n" matches both names and "nk" only Bank. Both texts are set without pumping in
            ' between, so the first search's buttons are still pending.
            CType(GetType(mdiPortal).GetField("oListCustomizeTemplate", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(oMain), List(Of String)).AddRange({"Bank", "Energy"})
            oMain.txtSearchTemplate.Text = "n"
            oMain.txtSearchTemplate.Text = "nk"
            PumpUntil(Function() False, 2000)
            ' After two seconds of pumping, an Energy button would show a leftover of the first
            ' search. The button text is its number, " : ", then the name.
            Assert.Equal(New String() {"1 : Bank"}, oMain.PanelCustomize.Controls.Cast(Of Control).Select(Function(c) c.Text).ToArray())
        End Using
    End Sub

End Class
