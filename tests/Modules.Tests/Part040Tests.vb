Imports TorneRel.Windows.Forms.FundScreener
Imports Xunit

<Collection("SmartWS")>
Public Class Part040Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    <Fact>
    Public Sub ScansTheFundsThatMeetTheConditions()
        ' As 069 wcFundScreener does: the URL, a criteria's conditions, LoadControl; the window
        ' answers ReCheckBeforeGetWebService with GetWebServiceProcess. 1Y return of 5 % or more
        ' (data/funds.txt: KFSDIV 9.12, SCBSET 6.15, TMBGOLD 19.75; KT-FIXED 2.21 is left out).
        Dim wc As New wcFundScreener With {.KeyAuth = "USER", .Url = "http://127.0.0.1:" & oFixture.Port & "/FundAPI"}
        AddHandler wc.ReCheckBeforeGetWebService, Sub(s) wc.GetWebServiceProcess("")
        Dim bLoaded As Boolean = False
        AddHandler wc.LoadComplete, Sub(a, b) bLoaded = True
        Host(wc)
        wc.Conditions.Add(New Condition With {.param_type = enumParamTypes.performance, .id = "RETURN_1Y", .value01 = "5",
            .operator = New OperatorSignItem With {.sign = enumOperators.grater_than_or_equal_to}})
        wc.LoadControl()
        Assert.True(PumpUntil(Function() bLoaded))
        Dim dgv As DataGridView = CType(FieldOf(wc, "dgvFunds"), DataGridView)
        Assert.Equal("Return (%) 1Y", GetParamById("RETURN_1Y", enumParamTypes.performance).name)
        Assert.Equal({"KFSDIV", "SCBSET", "TMBGOLD"}, dgv.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)).OrderBy(Function(s) s))
        ' The change takes the program's up and down colours (NAV 18.2520 from 18.1105; 22.4010 from 22.4895).
        Dim ChgColor As Func(Of String, Color) = Function(f) dgv.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = f).Cells("chg").Style.ForeColor
        Assert.Equal({wc.UpColor, wc.DownColor}, {ChgColor("KFSDIV"), ChgColor("SCBSET")})
    End Sub

    <Fact>
    Public Sub ACriteriaNameAlreadySavedIsRefused()
        dictCriterias("Growth") = New Criteria With {.name = "Growth"}
        Using frm As New frmInput
            frm.Show()
            CType(FieldOf(frm, "txtInput"), TextBox).Text = "Growth"
            Dim strCaption = CloseNextMessageBox(Sub() CType(FieldOf(frm, "btnOK"), Button).PerformClick())
            Assert.Equal("Confirm", strCaption)
            Assert.NotEqual(DialogResult.OK, frm.DialogResult)
            Assert.Equal("", frm.Input)
        End Using
        dictCriterias.Remove("Growth")
    End Sub

End Class
