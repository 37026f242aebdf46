Imports SmartPortal
Imports Xunit

''' <summary>
''' The Advance board's tools sit on its tool strip, drawn by it, not in an
''' overflow whose drop-down draws them blank.
''' </summary>
<Collection("SmartWS")>
Public Class PriceSetAdvanceToolStripTests

    Public Sub New(ByVal fixture As ServerFixture)
        ' The program's settings and lists pointed at the stand-in, as for ModuleWindowTests' windows.
        Dim oSetUp As New ModuleWindowTests(fixture)
    End Sub

    ''' <summary>Price SET Advance: Select Group, Add, Remove, Clear and Customize Column on the strip.</summary>
    <Fact>
    Public Sub PriceSetAdvanceShowsItsToolsOnItsStrip()
        Dim oWindow As PriceSETAdvance = CType(ModuleWindowTests.Open(FeatureType.PriceSETAdvance, "").Form, PriceSETAdvance)
        PumpUntil(Function() oWindow.Visible)
        For Each oItem As ToolStripItem In {oWindow.ToolStripComboBox, oWindow.AddButton, oWindow.RemoveButton, oWindow.ClearButton, oWindow.ToolStripCustomize}
            ' An item draws through its owner's renderer; with none it draws nothing.
            Assert.True(oItem.Owner Is oWindow.ToolStrip2, oItem.Text & ": no owner")
            Assert.Equal(ToolStripItemPlacement.Main, oItem.Placement)
        Next
    End Sub

End Class
