' Configures and runs a Windows Forms application with Windows authentication, multiple instances
' allowed, visual styles, settings saved on exit, and FrmMain as the main form. Startup reads a
' flag that sets InputValidation.VerboseMode, and unhandled exceptions are shown in a message box.
Option Strict On
Option Explicit On


Namespace Launcher
    Partial Friend Class AppHost

        Inherits Global.Microsoft.VisualBasic.ApplicationServices.WindowsFormsApplicationBase

        Private Const LicenseFile As String = "License.lic"
        Private Const ConfigSection As String = "SPADECFG"
        Private Const ConfigName As String = "SPADECFG"

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            ' False lets every launch run as its own process instead of handing off to one that is
            ' already running.
            Me.IsSingleInstance = false
            Me.EnableVisualStyles = true
            Me.SaveMySettingsOnExit = true
            ' Closing FrmMain ends the application, even if other forms are still open.
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        Public Sub HandleStartup(ByVal sender As Object, ByVal e As Global.Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            ' Startup fires before the main form is created, so VerboseMode is set by the time
            ' FrmMain exists.
            InputValidation.VerboseMode = StartupConfigurator.GetFlag(StringTable.GetString(1), StringTable.GetString(24))
        End Sub

        Public Sub HandleUnhandledException(ByVal sender As Object, ByVal e As Global.Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            ' The exception message fills the format placeholder, and the box style is an integer
            ' read at offset 0. The application still exits afterwards unless e.ExitApplication is
            ' set to False.
            MsgBox(String.Format(StringTable.GetString(41), e.Exception.Message), CType(EmbeddedBlobReader.ReadInt32(0), MsgBoxStyle), MessageDefaults.Title)
        End Sub

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            ' My.Forms creates the FrmMain instance the first time it is accessed.
            Me.MainForm = My.Forms.FrmMain
        End Sub
    End Class
End Namespace
