''' <summary>
''' Paints menu item backgrounds by testing each item's Name for substrings, or its Text for exact
''' values, against an ordered chain of rules. The first rule that matches fills a vertical
''' gradient, draws a border and returns, so the order of the rules decides which style wins. Colors
''' come from the shared MainColor settings, and one rule also reads mdiPortal state. Items that no
''' rule claims go to the base professional renderer. Items whose name contains "Viewmenu" also get
''' an icon, drawn at a rectangle cached in the item's Tag.
''' </summary>
Public Class MyRenderer
    Inherits System.Windows.Forms.ToolStripProfessionalRenderer

    ''' <summary>
    ''' A scratch brush shared by every branch. Each branch creates it and disposes it straight
    ''' after its fill, so between calls it holds a disposed brush.
    ''' </summary>
    Private brTitle As Brush
    ''' <summary>
    ''' The Graphics object is local to the item, so every rectangle starts at 0,0 and uses only the
    ''' item's Width and Height, never its Location.
    ''' </summary>
    Protected Overrides Sub OnRenderMenuItemBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)
        ' Any exception ends painting for this item without any message. Examples are a Tag that
        ' is not an ArrayList or a missing image.
        Try

            ' "menunametfex" also contains "tfex", so this test has to come before the general
            ' test below or it would never win. Unselected items of this kind fall through to the
            ' later rules.
            If InStr(e.Item.Name, "menunametfex") > 0 OrElse InStr(e.Item.Name, "menunameset") > 0 Then

                If e.Item.Selected Then
                    ' For an item 100x24, the gradient runs from white at y=0 to IndexBar at y=24.
                    brTitle = New Drawing2D.LinearGradientBrush(New Rectangle(0, 0, e.Item.Bounds.Width, e.Item.Bounds.Height), Color.White, MainColor.IndexBar, Drawing2D.LinearGradientMode.Vertical)
                    e.Graphics.FillRectangle(brTitle, New Rectangle(0, 0, e.Item.Bounds.Width, e.Item.Bounds.Height))
                    brTitle.Dispose()
                    ' The border uses Width-1 and Height-1 because a 1-pixel pen draws the right
                    ' and bottom edges at x+width. For a width of 100, the right edge lands on
                    ' pixel 99, which is inside the item.
                    e.Graphics.DrawRectangle(Pens.Blue, New Rectangle(0, 0, e.Item.Bounds.Width - 1, e.Item.Bounds.Height - 1))
                    Exit Sub
                End If

            End If

            ' This is a plain substring test, so any name containing "set" anywhere also
            ' qualifies. The start and end colors are equal, so the fill is solid IndexBar and no
            ' border is drawn.
            If InStr(e.Item.Name, "tfex") > 0 OrElse InStr(e.Item.Name, "set") > 0 Then
                If e.Item.Selected Then
                    brTitle = New Drawing2D.LinearGradientBrush(New Rectangle(0, 0, e.Item.Bounds.Width, e.Item.Bounds.Height), MainColor.IndexBar, MainColor.IndexBar, Drawing2D.LinearGradientMode.Vertical)
                    e.Graphics.FillRectangle(brTitle, New Rectangle(0, 0, e.Item.Bounds.Width, e.Item.Bounds.Height))
                    brTitle.Dispose()
                    Exit Sub
                End If
            End If


            ' These three Text rules paint whether or not the item is selected, so those items
            ' always look highlighted.
            If e.Item.Text = "Normal Screen" Then
                brTitle = New Drawing2D.LinearGradientBrush(New Rectangle(0, 0, e.Item.Bounds.Width, e.Item.Bounds.Height), MainColor.MenuBarHoverColor, MainColor.MenuBarBgColor, Drawing2D.LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(brTitle, New Rectangle(0, 0, e.Item.Bounds.Width, e.Item.Bounds.Height))
                brTitle.Dispose()
                Using borderPen As New Pen(MainColor.MenuBarFontColor)
                    e.Graphics.DrawRectangle(borderPen, New Rectangle(0, 0, e.Item.Bounds.Width - 1, e.Item.Bounds.Height - 1))
                End Using
                Exit Sub
            End If

            If e.Item.Text = "Home" Then
                brTitle = New Drawing2D.LinearGradientBrush(New Rectangle(0, 0, e.Item.Bounds.Width, e.Item.Bounds.Height), MainColor.MenuBarHoverColor, MainColor.MenuBarBgColor, Drawing2D.LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(brTitle, New Rectangle(0, 0, e.Item.Bounds.Width, e.Item.Bounds.Height))
                brTitle.Dispose()
                Using borderPen As New Pen(MainColor.MenuBarFontColor)
                    e.Graphics.DrawRectangle(borderPen, New Rectangle(0, 0, e.Item.Bounds.Width - 1, e.Item.Bounds.Height - 1))
                End Using
                Exit Sub
            End If

            If e.Item.Text = "Locked" Then
                brTitle = New Drawing2D.LinearGradientBrush(New Rectangle(0, 0, e.Item.Bounds.Width, e.Item.Bounds.Height), MainColor.MenuBarHoverColor, MainColor.MenuBarBgColor, Drawing2D.LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(brTitle, New Rectangle(0, 0, e.Item.Bounds.Width, e.Item.Bounds.Height))
                brTitle.Dispose()
                Using borderPen As New Pen(MainColor.MenuBarFontColor)
                    e.Graphics.DrawRectangle(borderPen, New Rectangle(0, 0, e.Item.Bounds.Width - 1, e.Item.Bounds.Height - 1))
                End Using
                Exit Sub
            End If

            ' A "Graph Tool" item that is disabled, or whose PanelTop is hidden, falls through to
            ' the later rules.
            If e.Item.Text = "Graph Tool" AndAlso e.Item.Enabled AndAlso mdiPortal.PanelTop.Visible Then
                brTitle = New Drawing2D.LinearGradientBrush(New Rectangle(0, 0, e.Item.Bounds.Width, e.Item.Bounds.Height), MainColor.MenuBarHoverColor, MainColor.MenuBarBgColor, Drawing2D.LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(brTitle, New Rectangle(0, 0, e.Item.Bounds.Width, e.Item.Bounds.Height))
                brTitle.Dispose()
                Using borderPen As New Pen(MainColor.MenuBarFontColor)
                    e.Graphics.DrawRectangle(borderPen, New Rectangle(0, 0, e.Item.Bounds.Width - 1, e.Item.Bounds.Height - 1))
                End Using
                Exit Sub
            End If

            ' This branch covers unselected, visible items with "IR" in the name. The font-color
            ' border is drawn on the same rectangle as the black one, so the font-color outline is
            ' the one left visible.
            If InStr(e.Item.Name, "IR") > 0 AndAlso e.Item.Selected = False AndAlso e.Item.Visible Then
                brTitle = New Drawing2D.LinearGradientBrush(New Rectangle(0, 0, e.Item.Bounds.Width, e.Item.Bounds.Height), Color.DarkGreen, Color.DarkGreen, Drawing2D.LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(brTitle, New Rectangle(0, 0, e.Item.Bounds.Width, e.Item.Bounds.Height))
                brTitle.Dispose()
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(0, 0, e.Item.Bounds.Width - 1, e.Item.Bounds.Height - 1))

                Using borderPen As New Pen(MainColor.MenuBarFontColor)
                    e.Graphics.DrawRectangle(borderPen, New Rectangle(0, 0, e.Item.Bounds.Width - 1, e.Item.Bounds.Height - 1))
                End Using

                Exit Sub
            End If

            ' Unselected "IR" items that are not visible match neither this rule nor the one
            ' above, so they reach the rules below.
            If InStr(e.Item.Name, "IR") > 0 AndAlso e.Item.Selected = True Then
                brTitle = New Drawing2D.LinearGradientBrush(New Rectangle(0, 0, e.Item.Bounds.Width, e.Item.Bounds.Height), Color.DarkGreen, Color.White, Drawing2D.LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(brTitle, New Rectangle(0, 0, e.Item.Bounds.Width, e.Item.Bounds.Height))
                brTitle.Dispose()
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(0, 0, e.Item.Bounds.Width - 1, e.Item.Bounds.Height - 1))

                Using borderPen As New Pen(MainColor.MenuBarFontColor)
                    e.Graphics.DrawRectangle(borderPen, New Rectangle(0, 0, e.Item.Bounds.Width - 1, e.Item.Bounds.Height - 1))
                End Using
                Exit Sub
            End If

            If InStr(e.Item.Name, "ButtonShowStatus") > 0 AndAlso e.Item.Selected = True Then
                brTitle = New Drawing2D.LinearGradientBrush(New Rectangle(0, 0, e.Item.Bounds.Width, e.Item.Bounds.Height), MainColor.MenuBarHoverColor, MainColor.MenuBarBgColor, Drawing2D.LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(brTitle, New Rectangle(0, 0, e.Item.Bounds.Width, e.Item.Bounds.Height))
                brTitle.Dispose()
                Using borderPen As New Pen(MainColor.MenuBarFontColor)
                    e.Graphics.DrawRectangle(borderPen, New Rectangle(0, 0, e.Item.Bounds.Width - 1, e.Item.Bounds.Height - 1))
                End Using

                Exit Sub
            End If

            ' There is no Exit Sub here, so an unselected status button gets a border only and
            ' then goes on to the base rendering and the Viewmenu check below.
            If InStr(e.Item.Name, "ButtonShowStatus") > 0 AndAlso e.Item.Selected = False Then
                Using borderPen As New Pen(MainColor.MenuBarFontColor)
                    e.Graphics.DrawRectangle(borderPen, New Rectangle(0, 0, e.Item.Bounds.Width - 1, e.Item.Bounds.Height - 1))
                End Using
            ElseIf e.Item.Selected Then

                ' This is the catch-all for any other selected item: a hover-to-background
                ' gradient with a border in the font color.
                brTitle = New Drawing2D.LinearGradientBrush(New Rectangle(0, 0, e.Item.Bounds.Width, e.Item.Bounds.Height), MainColor.MenuBarHoverColor, MainColor.MenuBarBgColor, Drawing2D.LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(brTitle, New Rectangle(0, 0, e.Item.Bounds.Width, e.Item.Bounds.Height))
                brTitle.Dispose()

                Using borderPen As New Pen(MainColor.MenuBarFontColor)
                    e.Graphics.DrawRectangle(borderPen, New Rectangle(0, 0, e.Item.Bounds.Width - 1, e.Item.Bounds.Height - 1))
                End Using

                If InStr(e.Item.Name, "Viewmenu") > 0 Then
                    ' The Tag must already hold an ArrayList with one entry at index 0. The first
                    ' paint appends the icon rectangle at index 1, and later paints reuse it. With
                    ' a drop-down width of 180, the rectangle is x=160, y=3, 16x16. Later width
                    ' changes do not move it.
                    If DirectCast(e.Item.Tag, ArrayList).Count < 2 Then
                        Dim Rect As New Rectangle(mdiPortal.ViewMenu.DropDown.Width - 20, 3, 16, 16)
                        DirectCast(e.Item.Tag, ArrayList).Add(Rect)
                    End If
                    e.Graphics.DrawImage(mdiPortal.ImageList1.Images(7), DirectCast(e.Item.Tag, ArrayList).Item(1))
                End If
                Exit Sub

            End If

            ' Unclaimed items are painted by the base renderer first, so the Viewmenu icon is
            ' drawn on top of that background.
            MyBase.OnRenderMenuItemBackground(e)

            If InStr(e.Item.Name, "Viewmenu") > 0 Then
                If DirectCast(e.Item.Tag, ArrayList).Count < 2 Then
                    Dim Rect As New Rectangle(mdiPortal.ViewMenu.DropDown.Width - 20, 3, 16, 16)
                    DirectCast(e.Item.Tag, ArrayList).Add(Rect)
                End If
                e.Graphics.DrawImage(mdiPortal.ImageList1.Images(7), DirectCast(e.Item.Tag, ArrayList).Item(1))
            End If

        Catch ex As Exception

        End Try
    End Sub

End Class
