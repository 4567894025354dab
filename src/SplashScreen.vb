Public NotInheritable Class SplashScreen
    Inherits System.Windows.Forms.Form

    ' Écran d'accueil affiché par My.Application pendant le chargement de Collector.
    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.None
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ShowInTaskbar = False
        Me.ClientSize = New Size(480, 320)
        Me.BackgroundImage = My.Resources.splashscreen2
        Me.BackgroundImageLayout = ImageLayout.Stretch
    End Sub

End Class
