' Configures the application framework to run one Windows-authenticated instance with visual
' styles, open mdiPortal as main form, and exit when it closes.
Namespace My
Partial Friend Class MyApplication

    <Global.System.Diagnostics.DebuggerStepThroughAttribute()>
    Public Sub New()
        MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
        Me.IsSingleInstance = True
        Me.EnableVisualStyles = True
        ' My.Settings changes are not saved automatically at exit, so persisting them needs an
        ' explicit save.
        Me.SaveMySettingsOnExit = False
        Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
    End Sub

    <Global.System.Diagnostics.DebuggerStepThroughAttribute()>
    Protected Overrides Sub OnCreateMainForm()
        Me.MainForm = My.Forms.mdiPortal
    End Sub

    Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
        Try
            ' Pending window messages are processed at startup; any exception is caught so startup
            ' continues.
            My.Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub

End Class

End Namespace
