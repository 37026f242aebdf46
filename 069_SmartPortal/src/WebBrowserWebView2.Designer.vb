Partial Class WebBrowserWebView2
    Inherits frmMainModule

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents webview2 As tordanoTools.Utillities.WebBrowser.ucWebBrowserWebView2
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Me.SuspendLayout()
        '
        'WebBrowserWebView2
        '
        Me.ClientSize = New System.Drawing.Size(761, 545)
        Me.Name = "WebBrowserWebView2"
        Me.ResumeLayout(False)

    End Sub
End Class
