Imports SmartPortal
Imports Xunit

' The Graph window of a user without the feature, and Beta View by Symbol's symbol box (windows opened as ModuleWindowTests opens them).
Partial Public Class ModuleWindowTests

    ''' <summary>A Graph window opened by a user who lacks the Graph shows without its chart and logs no error.</summary>
    <Fact>
    Public Sub GraphWithoutTheFeatureShowsWithoutAnError()
        dictPermission.Remove(FeatureType.Graph)
        frmLoggingWindow = New frmLogging
        Dim oWindow As ModuleController = CreateClientForm(TemplateList.ActiveTemplate, FeatureType.Graph, 5, 5, 60, 60, False, "", False)
        Assert.False(oWindow.Form.Authorize)
        PumpUntil(Function() False, 1000)
        Assert.DoesNotContain("StockChart_Shown", Logs())
    End Sub

    ''' <summary>Beta View by Symbol's symbol box takes the theme's combo-box colours (white, black text by default), not the window's black.</summary>
    <Fact>
    Public Sub BetaViewSymbolBoxTakesTheComboBoxColours()
        Dim oBeta As TorneRel.Windows.Forms.BetaView.wcBetaView = CType(Open(FeatureType.BetaViewBySymbol, "").Form, BetaView).wcBetaView1
        Assert.Equal(MainColor.BgColorComboBox.ToArgb(), oBeta.ComboBox.BackColor.ToArgb())
        Assert.Equal(MainColor.FontColorComboBox.ToArgb(), oBeta.ComboBox.ForeColor.ToArgb())
    End Sub

End Class
