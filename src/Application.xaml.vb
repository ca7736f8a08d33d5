Imports System.Windows

Class Application

    ''' <summary>
    ''' Shows the splash screen before the main window loads; the window's Loaded handler closes
    ''' it.
    ''' </summary>
    Private Sub Application_Startup(sender As Object, e As StartupEventArgs) Handles Me.Startup
        Splash1.Show(False)
    End Sub

End Class
