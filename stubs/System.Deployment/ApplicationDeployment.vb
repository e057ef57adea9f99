' Stand-in for ClickOnce (System.Deployment.Application), which is not to be had here: Mono's
' System.Deployment lacks ApplicationDeployment. A program run here is never network-deployed.
Namespace System.Deployment.Application

    Public Class ApplicationDeployment
        Public Shared ReadOnly Property IsNetworkDeployed As Boolean = False

        Public Shared ReadOnly Property CurrentDeployment As ApplicationDeployment
            Get
                Throw New InvalidOperationException("The application is not network deployed.")
            End Get
        End Property

        Public ReadOnly Property CurrentVersion As Version
    End Class

End Namespace
