' Stand-in for System.Deployment's ApplicationDeployment (ClickOnce). The System.Deployment
' assembly on this machine holds no such type, so bannerForm could not even load. A program that
' was not installed by ClickOnce has no current deployment: CurrentDeployment throws, as the real
' one does then, and bannerForm_Load catches that.
Namespace Global.System.Deployment.Application
    Public Class ApplicationDeployment
        Public Shared Function CurrentDeployment() As ApplicationDeployment
            Throw New InvalidOperationException("This program was not installed by ClickOnce.")
        End Function

        Public ReadOnly Property CurrentVersion() As Version
            Get
                Return Nothing
            End Get
        End Property
    End Class
End Namespace
