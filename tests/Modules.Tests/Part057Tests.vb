Imports TorneRel.Windows.Forms.TechnicalAnalysis
Imports Xunit

Public Class Part057Tests

    Private Shared Function NameCriteria(ByVal strName As String) As frmInput
        Dim frm As New frmInput
        frm.Show()
        CType(FieldOf(frm, "txtInput"), TextBox).Text = strName
        Assert.Equal("Alert Warning", CloseNextMessageBox(Sub() CType(FieldOf(frm, "btnOK"), Button).PerformClick()))
        Return frm
    End Function

    <Fact>
    Public Sub ACriteriaNameWithAnAtSignIsRefused()
        Using frm As frmInput = NameCriteria("my@scan")
            Assert.NotEqual(DialogResult.OK, frm.DialogResult)
            Assert.Equal("", frm.Input)
        End Using
    End Sub

End Class
