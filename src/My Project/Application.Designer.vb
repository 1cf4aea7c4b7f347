Option Strict On
Option Explicit On

Namespace My

    'Start of the program: SplashScreen1 is the main window, and the program ends when it closes.
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        'The window opens where Ende saved it. Windows shows no title bar on a window with neither
        'text nor control box, as the designer makes SplashScreen1; Mono does, so it starts bare here.
        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.SeDimPro2.SplashScreen1
            Me.MainForm.Location = My.Settings.Startposition
            Me.MainForm.FormBorderStyle = Global.System.Windows.Forms.FormBorderStyle.None
        End Sub
    End Class
End Namespace
