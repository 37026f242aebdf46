Imports SmartPortal
Imports Xunit

''' <summary>View > Error List opens with the theme's title band and a close button.</summary>
<Collection("SmartWS")>
Public Class ErrorListTests

    Public Sub New(ByVal fixture As ServerFixture)
        Dim oSetUp As New ModuleWindowTests(fixture)
    End Sub

    ''' <summary>The item clicked, then a left click on the close button at the band's right end.</summary>
    <Fact>
    Public Sub ErrorListOpensWithTheThemesTitleBandAndItsCloseButtonClosesIt()
        Dim frmMain As mdiPortal = SmartPortal.My.MyProject.Forms.mdiPortal
        frmMainAppRef = frmMain
        If Not frmMain.Visible Then
            frmMain.Show()
            PumpUntil(Function() frmMain.TimerStartApplication.Enabled, 3000)
            frmMain.TimerStartApplication.Stop()
        End If
        frmLoggingWindow = Nothing
        Try
            frmMain.TerToolStripMenuLog.PerformClick()
            Dim frm As frmLogging = frmLoggingWindow
            Assert.Equal(SizeTitleBar, frm.TitleHeight)
            Assert.Equal(MainColor.ActiveFormColor, frm.FormColor)
            Assert.NotNull(frm.CloseButton)
            frm.Refresh()
            Dim ptClose As Point = frm.CloseButton.Rect.Location + New Size(frm.CloseButton.Rect.Width \ 2, frm.CloseButton.Rect.Height \ 2)
            Dim e As New MouseEventArgs(MouseButtons.Left, 1, ptClose.X, ptClose.Y, 0)
            For Each strEvent As String In {"OnMouseDown", "OnMouseUp"}
                GetType(Control).GetMethod(strEvent, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(frm, {e})
            Next
            Assert.True(frm.IsDisposed)
            Assert.Null(frmLoggingWindow)
        Finally
            ' The other tests read the program's log from the window.
            frmLoggingWindow = New frmLogging
        End Try
    End Sub

End Class
