Imports SmartPortal
Imports Xunit

''' <summary>
''' A fund window's Open With > Fact Sheet (Fund) shows the download dialog
''' frmDownloadFactSheetF with the fund's symbol and fact-sheet address, which saves the stand-in's
''' document (started as StartIRFundAndRtdTests starts a fund user).
''' </summary>
<Collection("SmartWS")>
Public Class FundFactSheetDownloadTests

    Private ReadOnly oStart As ProgramStartTests

    Public Sub New(ByVal oServer As ServerFixture)
        oStart = New ProgramStartTests(oServer)
    End Sub

    <Fact>
    Public Sub FactSheetFundShowsTheDownloadDialogThatSavesTheFundsDocument()
        Dim frm As mdiPortal = oStart.StartBought("fund-user", "PriceFundNormal")
        ' The window reports to this main window, not to one that another test's start made.
        frmMainAppRef = frm
        Dim oLook As New System.Windows.Forms.Timer With {.Interval = 50}
        Dim arrSeen As String() = Nothing
        Try
            ' The dialog is read, not answered as the start's message boxes are.
            oStart.oAnswerMessages.Stop()
            Assert.True(PumpUntil(Function() dictSymbolFund.ContainsKey("KFSDIV") AndAlso dictSymbolFund("KFSDIV").FactSheetUrl <> "", 20000))
            ' A copy saved before would be opened as it is: the download is asked afresh.
            Dim strFile As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Downloads", "KFSDIV.pdf")
            If IO.File.Exists(strFile) Then IO.File.Delete(strFile)
            ' Once downloaded (Open enabled), the dialog's name, source and saved file are read and it is closed (given up after 30 s).
            Dim dtmEnd As Date = Date.Now.AddSeconds(30)
            AddHandler oLook.Tick,
                Sub()
                    Dim oDialog As frmDownloadFactSheetF = Application.OpenForms.OfType(Of frmDownloadFactSheetF).FirstOrDefault()
                    If oDialog Is Nothing OrElse Not (oDialog.btnOpen.Enabled OrElse Date.Now > dtmEnd) Then Exit Sub
                    oLook.Stop()
                    arrSeen = {oDialog.lblName.Text, oDialog.lblFrom.Text, If(IO.File.Exists(oDialog.strFilePath), IO.File.ReadAllLines(oDialog.strFilePath)(0), "")}
                    oDialog.Close()
                End Sub
            oLook.Start()
            If TemplateList.ActiveTemplate Is Nothing Then TemplateList.ActiveTemplate = New Template With {.Name = "FundFactSheetDownloadTests"}
            Dim oWindow As ModuleController = CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceFundNormal, 5, 5, 60, 60, False, "", False)
            oWindow.Form.OpenWithSymbol = "KFSDIV"
            oWindow.Form.ContextMenuStrip1.Show(oWindow.Form, Drawing.Point.Empty)
            oWindow.Form.FactSheetFundToolStripMenuItem.PerformClick()
            Assert.True(PumpUntil(Function() arrSeen IsNot Nothing, 5000), "no download dialog")
            Assert.Equal({"KFSDIV.pdf", dictSymbolFund("KFSDIV").FactSheetUrl, "%PDF-1.4"}, arrSeen)
        Finally
            oLook.Dispose()
            oStart.Close(frm)
        End Try
    End Sub

End Class
