Imports SmartPortal
Imports Xunit

''' <summary>A module window opened from a menu is the active one.</summary>
<Collection("SmartWS")>
Public Class OpenedWindowActiveTests

    Private ReadOnly oWindows As TypedSymbolWindowTests

    Public Sub New(ByVal oServer As ServerFixture)
        oWindows = New TypedSymbolWindowTests(oServer)
    End Sub

    ''' <summary>Price > Normal twice: the second window opens in the active colour, the first turns inactive.</summary>
    <Fact>
    Public Sub AWindowOpenedFromAMenuIsDrawnActive()
        Dim frm As mdiPortal = Nothing
        oWindows.Start("active-window", frm, "PricesSET", "PriceNormal")
        Try
            frm.NormalToolStripMenuItem1.PerformClick()
            Dim oFirst As frmMainModule = TemplateList.ActiveTemplate.Windows.Last().Form
            frm.NormalToolStripMenuItem1.PerformClick()
            Dim oSecond As ModuleController = TemplateList.ActiveTemplate.Windows.Last()
            Assert.NotSame(oFirst, oSecond.Form)
            Assert.Same(oSecond, TemplateList.ActiveTemplate.CurrentForm)
            Assert.Equal(MainColor.ActiveFormColor, oSecond.Form.FormColor)
            Assert.Equal(MainColor.DeActiveFormColor, oFirst.FormColor)
            Assert.NotEqual(MainColor.ActiveFormColor, MainColor.DeActiveFormColor)
        Finally
            oWindows.oStart.Close(frm)
        End Try
    End Sub

End Class
