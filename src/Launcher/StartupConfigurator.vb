Namespace Launcher
Module StartupConfigurator

    ''' <summary>
    ''' True only when the file fileName exists in the program's folder and its text holds name.
    ''' No such file ships with the program.
    ''' </summary>
    Public Function GetFlag(ByVal fileName As String, ByVal name As String) As Boolean
        Dim path As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, fileName)
        Return IO.File.Exists(path) AndAlso IO.File.ReadAllText(path).Contains(name)
    End Function

End Module
End Namespace
