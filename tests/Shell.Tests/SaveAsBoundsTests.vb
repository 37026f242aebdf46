Imports SmartPortal
Imports Xunit

''' <summary>Save As under a new name keeps the windows' moves and resizes (with MainWindowJobTests' start and TemplateAndHotkeyTests' save).</summary>
Partial Public Class MainWindowJobTests

    <Fact>
    Public Sub SaveAsKeepsAMovedAndResizedWindowsBounds()
        Dim oMain As mdiPortal = Start("save-as-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Try
            ' The start template's first window moved down and right and narrowed by the user.
            Dim oForm As Form = TemplateList.ActiveTemplate.Windows(0).Form
            oForm.Bounds = New Rectangle(oForm.Left + 30, oForm.Top + 40, oForm.Width - 100, oForm.Height)
            Dim oMoved As Rectangle = oForm.Bounds
            SaveTemplateAs(oMain, "SaveAsTemplate")
            ' The new template's window (made from the file just saved) stands where the user left it.
            Dim oShown As Rectangle = TemplateList.GetTemplateByName("SaveAsTemplate").Windows(0).Form.Bounds
            Assert.True(Math.Abs(oShown.X - oMoved.X) <= 1 AndAlso Math.Abs(oShown.Y - oMoved.Y) <= 1 AndAlso Math.Abs(oShown.Width - oMoved.Width) <= 1, oShown.ToString() & " <> " & oMoved.ToString())
        Finally
            Close(oMain)
        End Try
    End Sub

    <Fact>
    Public Sub SaveAsAfterAClosedBuiltInWindowKeepsTheGraphNameOfAWindowTheUserOpened()
        Dim oMain As mdiPortal = Start("save-as-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Try
            ' In a template of the user's own the windows are built in: closing the first only hides it.
            SaveTemplateAs(oMain, "SaveAsMine")
            TemplateList.ActiveTemplate.Windows(0).Form.Close()
            ' A window the user opens after them and names for the graph link.
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.TopActive, 5, 5, 60, 90, False, "").GraphName = "MINE"
            SaveTemplateAs(oMain, "SaveAsMineAgain")
            Assert.Equal("MINE", TemplateList.ActiveTemplate.Windows.Last().GraphName)
        Finally
            Close(oMain)
        End Try
    End Sub

End Class
