Imports SmartPortal
Imports Xunit

''' <summary>
''' The quick bar's New hides the windows of the template before, as a tab switch does.
''' </summary>
<Collection("SmartWS")>
Public Class NewTemplateHidesWindowsTests

    Public Sub New(ByVal fixture As ServerFixture)
        Dim oSetUp As New ModuleWindowTests(fixture)
    End Sub

    ''' <summary>Market Info open in a new template, then New: the new template is active and Market Info is hidden.</summary>
    <Fact>
    Public Sub NewHidesThePreviousTemplatesWindows()
        Dim oMain As mdiPortal = SmartPortal.My.MyProject.Forms.mdiPortal
        oMain.QuickButtonNewTemplate.PerformClick()
        Dim oBefore As Template = TemplateList.ActiveTemplate
        Dim oForm As frmMainModule = ModuleWindowTests.Open(FeatureType.MarketInfo, "").Form
        Assert.True(oForm.Visible)

        oMain.QuickButtonNewTemplate.PerformClick()
        Assert.NotSame(oBefore, TemplateList.ActiveTemplate)
        Assert.False(oForm.Visible)
    End Sub

End Class
