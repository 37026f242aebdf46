Imports System.Globalization
Imports SmartPortal
Imports Xunit

''' <summary>
''' Open With > Fundamental > SAA Consensus and Annual Registration Statement
''' open the symbol's page of the feature, after a start of the program as TypedSymbolWindowTests starts it.
''' </summary>
<Collection("SmartWS")>
Public Class OpenWithFundamentalPageTests

    Private ReadOnly oShell As TypedSymbolWindowTests

    Public Sub New(ByVal oServer As ServerFixture)
        oShell = New TypedSymbolWindowTests(oServer)
    End Sub

    ''' <summary>The texts of a window and of all the controls in it (a web window's page text among them).</summary>
    Private Shared Function Texts(ByVal oControl As Control) As String
        Return oControl.Text & vbLf & String.Join(vbLf, oControl.Controls.Cast(Of Control).Select(AddressOf Texts))
    End Function

    Private Shared Function Number(ByVal strValue As String) As Double
        Return Double.Parse(strValue, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>A window showing PTT, its Open With items clicked: the consensus and the yearly results of PTT that the stand-in computed.</summary>
    <Fact>
    Public Sub OpenWithFundamentalPagesShowTheSymbolsPages()
        Dim frm As mdiPortal = Nothing
        oShell.Start("fundamental-page", frm, "SAAConsensus", "AnnualRegistrationStatement")
        Try
            Dim oBoard As frmMainModule = TemplateList.ActiveTemplate.Windows.First().Form
            oBoard.OpenWithSymbol = "PTT"
            oBoard.SAAConsensusToolStripMenuItem.PerformClick()
            Dim oConsensus As frmMainModule = TemplateList.ActiveTemplate.Windows.Last().Form
            oBoard.AnnualRegistrationStatementToolStripMenuItem.PerformClick()
            Dim oAnnual As frmMainModule = TemplateList.ActiveTemplate.Windows.Last().Form
            ' data/forecasts.txt: the average of PTT's targets; data/quarters.txt: PTT's revenue of 2025.
            Dim strTarget As String = SmartWS.DataStore.Rows("forecasts.txt").Where(Function(r) r(0) = "PTT").Average(Function(r) Number(r(4))).ToString("0.00", CultureInfo.InvariantCulture)
            Dim strRevenue As String = SmartWS.DataStore.Rows("quarters.txt").Where(Function(r) r(0) = "PTT" AndAlso r(1) = "2025").Sum(Function(r) Number(r(5))).ToString("#,##0.0", CultureInfo.InvariantCulture)
            Assert.True(PumpUntil(Function() Texts(oConsensus).Contains("SAA Consensus: PTT") AndAlso Texts(oConsensus).Contains(strTarget)), Texts(oConsensus))
            Assert.True(PumpUntil(Function() Texts(oAnnual).Contains(strRevenue)), Texts(oAnnual))
        Finally
            oShell.oStart.Close(frm)
        End Try
    End Sub

End Class
