' Stand-in for ClickOnce's System.Deployment.Application.ApplicationDeployment, which can't be
' had here: the program never runs as a ClickOnce deployment, so IsNetworkDeployed is False and
' CurrentDeployment throws as ClickOnce does outside a deployment. The shell then takes its
' settings from the command line (mdiPortal.GetPathApplicationUri).
Namespace System.Deployment.Application

    Public Class InvalidDeploymentException
        Inherits InvalidOperationException
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public NotInheritable Class ApplicationDeployment
        Public Shared ReadOnly Property IsNetworkDeployed As Boolean
            Get
                Return False
            End Get
        End Property

        Public Shared ReadOnly Property CurrentDeployment As ApplicationDeployment
            Get
                Throw New InvalidDeploymentException("Application identity is not set.")
            End Get
        End Property

        Public ReadOnly Property ActivationUri As Uri
        Public ReadOnly Property CurrentVersion As Version
        Public ReadOnly Property UpdateLocation As Uri
    End Class

End Namespace
