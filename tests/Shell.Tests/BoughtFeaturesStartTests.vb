Imports System.Reflection
Imports SmartPortal
Imports Xunit

''' <summary>
''' The start of a user who has bought features, as ProgramStartTests starts the program.
''' </summary>
<Collection("SmartWS")>
Public Class BoughtFeaturesStartTests

    Private ReadOnly oStart As ProgramStartTests

    Public Sub New(ByVal oServer As ServerFixture)
        oStart = New ProgramStartTests(oServer)
    End Sub

    <Fact>
    Public Sub AStartWithSmartAlertAndTopActiveBoughtFinishesAndStaysUp()
        ' Bought by name: the stand-in answers Top 30 Active with its line of data/features.txt.
        Dim oBought As New SmartWS.Entitlements
        oBought.Features.AddRange({"SmartAlert", "TopActive"})
        SmartWS.Entitlements.SetFor("bought-start", oBought)
        ' A server whose day runs (the shared one's day is over).
        Dim oDay As New ServerFixture(False)
        Dim oStart As New ProgramStartTests(oDay)
        Dim frm As mdiPortal = oStart.StartAtConfigPage("bought-start", oStart.ConfigPage())
        Dim frmAlert As frmSmartAlert = Nothing
        Try
            Assert.True(PumpUntil(Function() frm.FlagReadyLoadTemplate, 60000), "the start never set FlagReadyLoadTemplate")
            ' The Smart Alert socket connects and takes the server's lines before its window is shown.
            frmAlert = CType(GetType(mdiPortal).GetField("frmSAlert", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(frm), frmSmartAlert)
            Assert.True(PumpUntil(Function() frmAlert.Ipports1.Connected, 20000), "the Smart Alert socket did not connect")
            Dim lstAlert As ListBox = CType(GetType(frmSmartAlert).GetField("lstAlert", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(frmAlert), ListBox)
            Assert.True(PumpUntil(Function() lstAlert.Items.Count > 0, 20000), "no line reached the Smart Alert window")
            ' The start template's Top 30 Active window takes its refresh list from the feature's parameters.
            Dim oTopActive As TopActive = Nothing
            Assert.True(PumpUntil(Function()
                                      oTopActive = TemplateList.ActiveTemplate?.Windows.Cast(Of ModuleController).Select(Function(w) TryCast(w.Form, TopActive)).FirstOrDefault(Function(f) f IsNot Nothing)
                                      Return oTopActive IsNot Nothing
                                  End Function, 60000), "no Top 30 Active window")
            Assert.Equal({"5", "10", "30", "60"}, oTopActive.wcTopActive1.ComboAutoRefresh.Items.Cast(Of String))
            Assert.Equal("5", oTopActive.wcTopActive1.ComboAutoRefresh.Text)
        Finally
            ' The alert socket's lines must not reach a window already gone.
            CType(GetType(mdiPortal).GetField("_TimerSmartAlert", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(frm), System.Windows.Forms.Timer)?.Stop()
            If frmAlert IsNot Nothing AndAlso frmAlert.Ipports1.Connected Then frmAlert.Ipports1.Disconnect()
            oStart.Close(frm)
            oDay.Dispose()
        End Try
    End Sub

End Class
