Imports System.Deployment.Application

Public Class bannerForm

    Private Sub bannerForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'Get the current deployment object
            Dim ad As ApplicationDeployment = ApplicationDeployment.CurrentDeployment()

            'Display the current application version number
            Me.VersionLabel.Text = "Version " + ad.CurrentVersion.ToString()
        Catch ex As System.Exception
            ' The application is not deployed using ClickOnce, or its
            ' deployment information could not be read.
        End Try
        ' The marker is appended even when the ClickOnce version could not be read, after the
        ' label's resource text.
        If My.Settings.stepMode = True Then
            Me.VersionLabel.Text = Me.VersionLabel.Text & " STEP+"
        End If

        ' Overrides the designer's 2000 ms; switching Enabled off and back on restarts the count,
        ' so the banner stays three seconds from load.
        Me.Timer1.Interval = 3000
        Me.Timer1.Enabled = False
        Me.Timer1.Enabled = True
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Me.Timer1.Enabled = False
        Me.Close()
    End Sub

    Private Sub bannerForm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        Me.Timer1.Enabled = False
        Me.Close()
    End Sub
End Class
