Imports TorneRel.Windows.Forms.WebBrowserExtend
Imports Xunit

Public Class Part065Tests

    <Fact>
    Public Sub NavigateCompletesTheAddressAndKeepsItInTheHistory()
        Using oForm As New Form, oBrowser As New wcWebBrowserExtended
            oForm.Controls.Add(oBrowser)
            oForm.Show()
            oBrowser.Navigate("127.0.0.1:9/page")
            oBrowser.Navigate("127.0.0.1:9/page")
            Assert.Equal("http://127.0.0.1:9/page", oBrowser.Url)
            Dim oHistory = CType(oBrowser.ToolStripBrowser.Items("ToolStripComboBox1"), ToolStripComboBox)
            Assert.Equal(1, oHistory.Items.Count)
            Assert.True(oBrowser.ToolStripBrowser.Visible)
            Assert.NotNull(oBrowser.ToolStripBrowser.Items("goButton").Image)
        End Using
    End Sub

    <Fact>
    Public Sub ALocalPathHidesTheToolbarAndIsNotMadeAWebAddress()
        Using oForm As New Form, oBrowser As New wcWebBrowserExtended
            oForm.Controls.Add(oBrowser)
            oForm.Show()
            oBrowser.Navigate("C:\help\index.htm")
            Assert.Equal("C:\help\index.htm", oBrowser.Url)
            Assert.False(oBrowser.ToolStripBrowser.Visible)
        End Using
    End Sub

End Class
