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
