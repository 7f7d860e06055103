Namespace Launcher
    Partial Friend Class AppHost

        ''' <summary>
        ''' Windows Forms needs a single-threaded apartment on the thread that runs its forms.
        ''' </summary>
        <STAThread()>
        Public Shared Sub Main(ByVal args As String())
            Dim host As New AppHost()
            host.Run(args)
        End Sub
    End Class
End Namespace
