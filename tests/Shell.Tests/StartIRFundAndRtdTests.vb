Imports System.Net.Sockets
Imports SmartPortal
Imports Xunit

''' <summary>
''' What the start asks of the stand-in beside the symbols: the listed companies
''' with an IR page (Cmd 0186), the fund list and fact sheets (FundSymbols, FundFactSheetUrl) and
''' the Excel RTD daemon with its snapshot (Cmd 0029), each through a start of the program as
''' ProgramStartTests starts it.
''' </summary>
<Collection("SmartWS")>
Public Class StartIRFundAndRtdTests

    Private ReadOnly oStart As ProgramStartTests

    Public Sub New(ByVal oServer As ServerFixture)
        oStart = New ProgramStartTests(oServer)
    End Sub

    ''' <summary>The main window of a user who bought the features, started and loaded.</summary>
    Private Function Start(ByVal strUser As String, ByVal ParamArray arrFeatures As String()) As mdiPortal
        Return oStart.StartBought(strUser, arrFeatures)
    End Function

    <Fact>
    Public Sub TheIRPanelShowsAListedCompanyOfTheCustomer()
        Dim frm As mdiPortal = Start("ir-panel", "IRLink")
        Try
            ' data/ir_companies.txt, customer 0.
            Assert.True(PumpUntil(Function() dicListedIR.Count = 3, 20000))
            Assert.Equal({"PTT", "KBANK", "ADVANC"}, dicListedIR.Keys)
            frm.SetLinkIR("kbank")
            frm.SetLinkIR("AOT")
            Assert.Equal("KBANK", frm.lbIRSymbol.Text)
        Finally
            oStart.Close(frm)
        End Try
    End Sub

    <Fact>
    Public Sub AFundPortalStartLoadsTheFundsAndTheirFactSheets()
        ' data/group_settings.txt: this user's group loads fund data at start.
        Dim frm As mdiPortal = Start("fund-user", "PriceFundNormal")
        Try
            Assert.True(PumpUntil(Function() dictSymbolFund.ContainsKey("KFSDIV") AndAlso dictSymbolFund("KFSDIV").FactSheetUrl <> "", 20000))
            Assert.Equal({"KFSDIV", "KT-FIXED", "SCBSET", "TMBGOLD"}, arrSymbolListFund)
            Assert.Equal("KSAM", dictFundBroker("C0001").sPCNameEn)
            ' data/funds.txt: KT-FIXED has no fact sheet.
            ' The fact sheet is the stand-in's own, at the program's server address (FundFactSheetDownloadTests downloads it).
            Assert.Equal(New Uri(MainConfig.WebService).GetLeftPart(UriPartial.Authority) & "/factsheet/KFSDIV.pdf", dictSymbolFund("KFSDIV").FactSheetUrl)
            Assert.Equal("", dictSymbolFund("KT-FIXED").FactSheetUrl)
        Finally
            oStart.Close(frm)
        End Try
    End Sub

    <Fact>
    Public Sub AFundIsListedUnderItsTaxAllowance()
        ' Fund data whose tax type code differs from its English name (funds.txt holds no tax allowance).
        oFundDataModel = New FundDataModelItem With {
            .fund_tax_allowance = New List(Of fund_tax_allowance) From {New fund_tax_allowance With {.sTaxType = "RMF", .sTaxNameEn = "Retirement Mutual Fund"}},
            .fund_broker = New List(Of fund_broker), .fund_category = New List(Of fund_category),
            .fund_symbols = New List(Of fund_symbols) From {New fund_symbols With {.symbol = "KFRMF", .sTaxType = "RMF"}}}
        Dim frmMain As mdiPortal = SmartPortal.My.MyProject.Forms.mdiPortal
        GetType(mdiPortal).GetMethod("ClearListSymbols", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(frmMain, Nothing)
        GetType(mdiPortal).GetMethod("InitialFundDataInfo", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(frmMain, {False})
        ' The fund price lists take a tax allowance's funds by its name (PriceFundAdvance, wcFundPriceNormal).
        Assert.Equal({"KFRMF"}, dictFundTaxAllowance("Retirement Mutual Fund").symbols.Keys)
    End Sub

    <Fact>
    Public Sub TheRTDDaemonAnswersALocalClientWithTheSnapshot()
        Dim frm As mdiPortal = Start("rtd-daemon", "RTDExcel")
        Try
            Using oClient As New TcpClient("127.0.0.1", frm.IpDamons.Ipdaemons1.LocalPort)
                Dim oStream As NetworkStream = oClient.GetStream()
                Dim arrAsk As Byte() = Text.Encoding.ASCII.GetBytes("PTT;SET" & vbCrLf)
                oStream.Write(arrAsk, 0, arrAsk.Length)
                Dim tLine As Threading.Tasks.Task(Of String) = New IO.StreamReader(oStream).ReadLineAsync()
                Assert.True(PumpUntil(Function() tLine.IsCompleted, 20000), "no snapshot")
                ' trades.txt: PTT last 34.75; SET 1,388.71 (moved by its members' trades).
                Assert.StartsWith("PTT#LAST=34.75;", tLine.Result)
                Assert.Contains("|SET#INDEX=1,388.71;", tLine.Result)
            End Using
        Finally
            oStart.Close(frm)
        End Try
    End Sub

End Class
