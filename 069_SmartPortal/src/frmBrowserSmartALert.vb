Public Class frmBrowserSmartALert


    Public Sub New(ByVal strURL As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try

            ' The argument is shown as HTML markup, not navigated to as an address.
            WebBrowser1.DocumentText = strURL
        Catch ex As Exception

        End Try

    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
