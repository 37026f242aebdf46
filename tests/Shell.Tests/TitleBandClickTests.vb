Imports SmartPortal
Imports Xunit

''' <summary>
''' A click on the title band of a window that is not the active one activates it
''' and brings it to the front, as a click on its control does.
''' </summary>
<Collection("SmartWS")>
Public Class TitleBandClickTests

    Public Sub New(ByVal fixture As ServerFixture)
        Dim oSetUp As New ModuleWindowTests(fixture)
    End Sub

    ''' <summary>Fundamental behind an active Best Bid Offer: a left click on Fundamental's title band.</summary>
    <Fact>
    Public Sub AClickOnTheTitleBandActivatesTheWindowAndBringsItToTheFront()
        Dim oBehind As frmMainModule = ModuleWindowTests.Open(FeatureType.Fundamental, "").Form
        Dim oFront As frmMainModule = ModuleWindowTests.Open(FeatureType.ThreeBestBidOffer, "").Form
        oFront.Active()
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, oBehind.Width \ 3, oBehind.TitleHeight \ 2 + 1, 0)
        For Each strEvent As String In {"OnMouseDown", "OnMouseUp"}
            GetType(Control).GetMethod(strEvent, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oBehind, {e})
        Next
        Assert.Same(oBehind.Controller, TemplateList.ActiveTemplate.ActiveWindow)
        Assert.Equal(MainColor.ActiveFormColor, oBehind.FormColor)
        Assert.Equal(0, oBehind.Parent.Controls.GetChildIndex(oBehind))
    End Sub

End Class
