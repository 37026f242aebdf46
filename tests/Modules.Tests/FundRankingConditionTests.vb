' Drives a hosted fund ranking control through a condition change and checks that a later Screener
' run keeps it. The control is given its default conditions and criteria, loaded, and brought to
' its Default profile. Then a timer watches for the condition dialog that the Set Condition button
' opens, fills one row and presses OK. The matched-record count in the status label is the only
' result observed: 4 before the change, 2 after it, and still 2 after Screener.
Imports TorneRel.Windows.Forms.FundRanking
Imports Xunit

''' <summary>
''' Fund Ranking: conditions set with Condition... are the ones the next
''' Screener reads, the control set up with its Default profile as 069 frmFundRanking sets it.
''' </summary>
<Collection("SmartWS")>
Public Class FundRankingConditionTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    <Fact>
    Public Sub ConditionsSetWithTheDialogStayAtTheNextScreener()
        ' Two pipe-terminated entries, one for the 1M return and one for the 1Y return. The same
        ' string feeds both InitialConditions and SetCriteriaDefault.
        Const strDefault As String = "0;Return (%) 1M;0;;;0;Y;1;1;Y;;;Return (%) 1M|1;Return (%) 1Y;0;;;0;Y;1;1;Y;;;Return (%) 1Y|"
        Dim oRanking As New ucFundRanking With {.KeyAuth = "USER", .Url = "http://127.0.0.1:" & oFixture.Port & "/FundAPI", .FontName = "Tahoma", .FontSize = 9,
                                                .DefaultPeriod = "1M,1 Month,Return (%) 1M;1Y,1 Year,Return (%) 1Y", .DefaultProfileName = "Default"}
        Host(oRanking)
        oRanking.InitialConditions(strDefault, False)
        oRanking.SetCriteriaDefault(strDefault)
        oRanking.LoadControl()
        oRanking.InitialCriteria()
        oRanking.SetFormSetting()
        Dim tslbshowrow As ToolStripLabel = CType(FieldOf(oRanking, "tslbshowrow"), ToolStripLabel)
        ' Both the count and the profile name must be in place before the dialog is opened. On
        ' failure the label's text becomes the assertion message.
        Assert.True(PumpUntil(Function() tslbshowrow.Text = "Matched 4 Record(s)" AndAlso oRanking.ComboBoxProfile.Text = "Default"), tslbshowrow.Text)
        ' Condition...: the modal dialog gets "Return (%) 1Y > 8" and OK.
        Dim tmDialog As New Timer With {.Interval = 200}
        AddHandler tmDialog.Tick,
            Sub()
                Dim oDialog As frmConditionScan = Application.OpenForms.OfType(Of frmConditionScan)().FirstOrDefault()
                If oDialog Is Nothing Then Exit Sub
                ' The timer is stopped as soon as the dialog is found, so later ticks cannot fill
                ' it twice.
                tmDialog.Stop()
                ' Single requires exactly one condition row whose tag displays "Return (%) 1Y". A
                ' missing row or a duplicate row throws.
                Dim oRow As ConditionControl = CType(FieldOf(oDialog, "pnlConditions"), Control).Controls.OfType(Of ConditionControl)().Single(Function(c) CType(c.Tag, clsCondition).strDisplay = "Return (%) 1Y")
                CType(FieldOf(oRow, "tscmbConditionList"), ToolStripComboBox).SelectedItem = ">"
                CType(FieldOf(oRow, "tstxtConditionValue1"), ToolStripTextBox).Text = "8"
                CType(FieldOf(oDialog, "btnOK"), Button).PerformClick()
            End Sub
        ' The timer is started before the click because the click does not return until the dialog
        ' closes. Only ticks handled while the dialog is shown can fill it in.
        tmDialog.Start()
        CType(FieldOf(oRanking, "tsbtnSetCondition"), ToolStripButton).PerformClick()
        ' data/funds.txt, 1Y: KFSDIV 9.12, SCBSET 6.15, KT-FIXED 2.21, TMBGOLD 19.75.
        Assert.True(PumpUntil(Function() tslbshowrow.Text = "Matched 2 Record(s)"), tslbshowrow.Text)
        ' The condition is never true, so this only pumps messages for half a second before
        ' Screener is pressed.
        PumpUntil(Function() False, 500)
        CType(FieldOf(oRanking, "tsbtnScreener"), ToolStripButton).PerformClick()
        ' The test waits for any Matched text and then compares it exactly, so a wrong count fails
        ' with the real text.
        Assert.True(PumpUntil(Function() tslbshowrow.Text.StartsWith("Matched")))
        Assert.Equal("Matched 2 Record(s)", tslbshowrow.Text)
        oRanking.FindForm().Close()
    End Sub

End Class
