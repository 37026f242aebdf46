Imports SmartPortal
Imports Xunit

''' <summary>The IR panel of a symbol chosen after it has traded.</summary>
<Collection("SmartWS")>
Public Class IRPanelLastTradeTests

    Public Sub New(ByVal fixture As ServerFixture)
        Dim oSetUp As New ModuleWindowTests(fixture)
    End Sub

    ''' <summary>A symbol typed after its trade shows that trade's last price and change, not the start's.</summary>
    <Fact>
    Public Sub TheIRPanelShowsTheLastOfTheMoment()
        Dim frmMain As mdiPortal = SmartPortal.My.MyProject.Forms.mdiPortal
        ModuleWindowTests.Open(FeatureType.PriceNormal, "")
        dictPermission(FeatureType.IRLink) = New clsPermission With {.FeaturesType = FeatureType.IRLink}
        dicListedIR("PTT") = New clsSymbol With {.Name = "PTT"}
        dicListedIR("KBANK") = New clsSymbol With {.Name = "KBANK"}
        dicSET("KBANK") = New clsSymbol With {.Name = "KBANK", .Last = 148}
        MainGeneral.DisplayIRInfo = "Y"
        frmMain.SetLinkIR("PTT")
        ' A KBANK trade on the feed (data/trades.txt: 149.00 on 148.00) while the panel shows PTT.
        frmMain.DataInLoopDict("KBANK", "LE,KBANK;149.00;130;149.00;148.00;50;10:06:05;1937;148.00;148.00;1.00;0.68")
        frmMain.SetLinkIR("KBANK")
        Assert.Equal("149.00", frmMain.lbIRLast.Text)
        Assert.Equal("1.00", frmMain.lbIRChg.Text)
    End Sub

End Class
