Imports SmartPortal
Imports Xunit

' The tool tip of %Vol's BID/OFFER band (the window opened as ModuleWindowTests opens it).
Partial Public Class ModuleWindowTests

    ''' <summary>The mouse over %Vol SET's BID label gives the label its tool tip, with no cast error logged.</summary>
    <Fact>
    Public Sub BidOfferVolBidLabelGivesItsToolTip()
        Dim oWindow As BidOfferVol = CType(Open(FeatureType.BidOfferVolume, "").Form, BidOfferVol)
        Dim lblBid As Label = CType(oWindow.wcBidOfferVol1.Controls.Find("lblBid", True).First(), Label)
        GetType(Control).GetMethod("OnMouseMove", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(lblBid, {New MouseEventArgs(MouseButtons.None, 0, 5, 5, 0)})
        Assert.DoesNotContain("Specified cast", Logs())
        Assert.Equal("BID", CType(FieldOf(SmartPortal.My.MyProject.Forms.mdiPortal, "ToolTipColumn"), ToolTip).GetToolTip(lblBid))
    End Sub

End Class
