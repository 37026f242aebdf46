' The main menu's window items that no handler joined. Each item's Tag holds the FeatureType of
' its window (mdiPortal.*.Designer.vb); a click opens that window on the active template.

Partial Public Class mdiPortal

    Private Sub MenuFeatureItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AccumulateNVDRRankingToolStripMenuItem1.Click, _
            AdvanceTFEXToolStripMenuItem.Click, _
            AdvanceToolStripMenuItem1.Click, _
            BestBidOfferToolStripMenuItem.Click, _
            BestBidOfferToolStripMenuItem1.Click, _
            ComoditiesToolStripMenuItem.Click, _
            ComparativeRelativeStrengthToolStripMenuItem.Click, _
            ExpandToolStripMenuItem.Click, _
            FScoreGScoreAnalysisToolStripMenuItem.Click, _
            FeatureAnalysisToolStripMenuItem.Click, _
            ForeignExchangeToolStripMenuItem.Click, _
            ForeignIndexToolStripMenuItem.Click, _
            Form246ToolStripMenuItem.Click, _
            FundamentalRankingToolStripMenuItem.Click, _
            FundamentalStatusToolStripMenuItem.Click, _
            GainerToolStripMenuItem4.Click, _
            GainerToolStripMenuItem5.Click, _
            GainerToolStripMenuItem6.Click, _
            GainerToolStripMenuItem7.Click, _
            GainerToolStripMenuItem9.Click, _
            HighLowToolStripMenuItem.Click, _
            LoserToolStripMenuItem4.Click, _
            LoserToolStripMenuItem5.Click, _
            LoserToolStripMenuItem6.Click, _
            LoserToolStripMenuItem7.Click, _
            LoserToolStripMenuItem9.Click, _
            NVDRCostAverageToolStripMenuItem1.Click, _
            NetProfitMarginAnalysisToolStripMenuItem.Click, _
            NormalToolStripMenuItem.Click, _
            NormalToolStripMenuItem2.Click, _
            OpenInterestToolStripMenuItem2.Click, _
            OptionToolStripMenuItem.Click, _
            PEPBVAVGAnalysisToolStripMenuItem.Click, _
            PriceTFEXNormalToolStripMenuItem1.Click, _
            RevenueAnalysisToolStripMenuItem.Click, _
            ShortFinanceialToolStripMenuItem.Click, _
            StockToolStripMenuItem.Click, _
            ToolStripMenuItem28.Click, _
            ToolStripMenuItem58.Click, _
            ToolStripMenuItem73.Click, _
            ToolStripMenuItem74.Click, _
            ToolStripMenuItem75.Click, _
            ToolStripMenuItem76.Click, _
            Top30DividendYieldToolStripMenuItem1.Click, _
            Top30PBVToolStripMenuItem.Click, _
            Top30PEToolStripMenuItem1.Click, _
            Top30WarrantToolStripMenuItem1.Click, _
            TradeLogAnalysisToolStripMenuItem1.Click, _
            TradeLogAnalysisToolStripMenuItem2.Click, _
            TradeReportSummaryToolStripMenuItem1.Click, _
            TradeToolStripMenuItem.Click, _
            ValueToolStripMenuItem3.Click, _
            ValueToolStripMenuItem4.Click, _
            ValueToolStripMenuItem5.Click, _
            ValueToolStripMenuItem6.Click, _
            ValueToolStripMenuItem7.Click, _
            ValueToolStripMenuItem8.Click, _
            VolToolStripMenuItem1.Click, _
            VolumeAnalysisToolStripMenuItem1.Click, _
            VolumeAnalysisToolStripMenuItem2.Click, _
            VolumeToolStripMenuItem4.Click, _
            VolumeToolStripMenuItem5.Click, _
            VolumeToolStripMenuItem6.Click, _
            VolumeToolStripMenuItem7.Click, _
            VolumeToolStripMenuItem8.Click, _
            VolumeToolStripMenuItem9.Click, _
            WarrantToolStripMenuItem.Click, _
            NormalToolStripMenuItem1.Click
        OpenFeature(CType(CInt(CType(sender, ToolStripItem).Tag), FeatureType))
    End Sub

    ''' <summary>Its Tag names another board; the item is the %NVDR trade value ranking.</summary>
    Private Sub NvdrRankingToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NvdrRankingToolStripMenuItem.Click
        OpenFeature(FeatureType.PercentNVDRTradeRanking)
    End Sub

End Class
