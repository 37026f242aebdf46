''' <summary>
''' The template tab strip and the colour-settings tabs: a TabControl that draws its tabs either
''' the system way (Default) or flat in the program's colours (Framework).
''' </summary>
Public Class CustomTabControl
    Inherits TabControl

    Public Enum TabControlDisplayManager
        [Default]
        Framework
    End Enum

    Private _DisplayManager As TabControlDisplayManager = TabControlDisplayManager.Default

    Public Property DisplayManager() As TabControlDisplayManager
        Get
            Return _DisplayManager
        End Get
        Set(ByVal value As TabControlDisplayManager)
            _DisplayManager = value
            DrawMode = If(value = TabControlDisplayManager.Framework, TabDrawMode.OwnerDrawFixed, TabDrawMode.Normal)
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The pages' area. The template strip's tab row fills its height and leaves the pages none;
    ''' a page asked for no height keeps the height its window last had (Mono's X11 windows) and then
    ''' lies over the tabs, hiding their captions and taking their clicks: it is given one pixel.
    ''' </summary>
    Public Overrides ReadOnly Property DisplayRectangle() As Rectangle
        Get
            Dim rect As Rectangle = MyBase.DisplayRectangle
            Return New Rectangle(rect.X, rect.Y, rect.Width, Math.Max(1, rect.Height))
        End Get
    End Property

    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        Dim page As TabPage = TabPages(e.Index)
        Dim selected As Boolean = (e.Index = SelectedIndex)
        Using back As New SolidBrush(If(selected, page.BackColor, SystemColors.ControlDark))
            e.Graphics.FillRectangle(back, e.Bounds)
        End Using
        TextRenderer.DrawText(e.Graphics, page.Text, Font, e.Bounds, If(selected, page.ForeColor, SystemColors.ControlLightLight))
        MyBase.OnDrawItem(e)
    End Sub
End Class
