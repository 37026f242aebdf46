' Tests the hotkey panel. PressHotKey records a key code, and the assign button either raises
' AssignHotkey for the selected template or shows a warning box when another template already
' holds that code. Key code 49 is shown as "Atl+F1" and 50 as "Atl+F2", spelled as the control
' spells them.
Imports TorneRel.Windows.Forms.Hotkey
Imports Xunit

Public Class Part042Tests

    ''' <summary>The panel as 069 frmHotkeySetting fills it: one template with Alt+F1, one without.</summary>
    Private Function ShownPanel(ByVal oForm As Form) As frmDialogHotkey
        Dim wc As New frmDialogHotkey With {.Dock = DockStyle.Fill}
        oForm.Controls.Add(wc)
        oForm.Show()
        ' The pending messages are processed so the shown form finishes laying out before items
        ' are added.
        Application.DoEvents()
        wc.AddHotkeyToListview("Price Board", "49", True)
        wc.AddHotkeyToListview("Chart", "", True)
        ' Item 1, "Chart", has no key, so it becomes the target of the assignment.
        wc.ListView1.Items(1).Selected = True
        Return wc
    End Function

    <Fact>
    Public Sub AssignsThePressedKeyToTheSelectedTemplate()
        Using oForm As New Form With {.Width = 900, .Height = 260}
            Dim wc = ShownPanel(oForm)
            Dim strTemplate As String = Nothing, intCode As Integer
            AddHandler wc.AssignHotkey, Sub(n, k)
                                            strTemplate = n
                                            intCode = k
                                        End Sub
            Assert.Equal("Atl+F1", wc.ListView1.Items(0).SubItems(1).Text)
            wc.PressHotKey(50)
            ' The button is found by its control name, searching child controls recursively.
            CType(wc.Controls.Find("Assing_Button", True)(0), Button).PerformClick()
            Assert.Equal("Chart", strTemplate)
            Assert.Equal(50, intCode)
            Assert.Equal("Atl+F2", wc.ListView1.Items(1).SubItems(1).Text)
        End Using
    End Sub

    <Fact>
    Public Sub AKeyThatAnotherTemplateHoldsIsRefused()
        Using oForm As New Form With {.Width = 900, .Height = 260}
            Dim wc = ShownPanel(oForm)
            Dim bAssigned As Boolean
            AddHandler wc.AssignHotkey, Sub(n, k) bAssigned = True
            wc.PressHotKey(49)
            ' The helper clicks the button, dismisses the message box that appears and returns its
            ' caption.
            Dim strCaption = CloseNextMessageBox(Sub() CType(wc.Controls.Find("Assing_Button", True)(0), Button).PerformClick())
            Assert.Equal("Warning !", strCaption)
            Assert.False(bAssigned)
            Assert.Equal("", wc.ListView1.Items(1).SubItems(1).Text)
        End Using
    End Sub

End Class
