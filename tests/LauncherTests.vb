''' <summary>
''' These tests cover the error log and the startup flag. The log test moves the current folder to a
''' fresh temporary one, because ErrorLog writes ErrLog.txt relative to it, and it restores the old
''' folder afterwards. Opening with (True, True) keeps the old file: the 200-character file stays
''' 200 long, with the entry written over its start and the trailing x's intact. Opening with
''' (False, False) leaves the file empty. ReadClosedFile opens the file exclusively, so it fails if
''' CloseLog left the file open. GetFlag is true only when the file exists beside the program and
''' contains the name.
''' </summary>
Public Class LauncherTests

    ' The name ErrorLog writes to, relative to the current folder.
    Private Const LogFile As String = ".\ErrLog.txt"

    ' Opening with FileShare.None fails while the log still holds the file.
    Private Shared Function ReadClosedFile(ByVal name As String) As String
        Using reader As New StreamReader(File.Open(name, FileMode.Open, FileAccess.ReadWrite, FileShare.None))
            Return reader.ReadToEnd()
        End Using
    End Function

    <Fact>
    Public Sub ErrorLogKeepsOrEmptiesTheFile()
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Dim previous = Environment.CurrentDirectory
        Environment.CurrentDirectory = folder
        Try
            Dim old As New String("x"c, 200)
            File.WriteAllText(LogFile, old)
            ErrorLog.OpenLog(True, True)
            ErrorLog.WriteEntry("entry one")
            ErrorLog.CloseLog()
            Dim kept = ReadClosedFile(LogFile)
            Assert.Contains("entry one", kept)
            Assert.Equal(old.Length, kept.Length)
            Assert.EndsWith("xxx", kept)

            ErrorLog.OpenLog(False, False)
            ErrorLog.WriteEntry("entry two")
            ErrorLog.CloseLog()
            Assert.Equal("", ReadClosedFile(LogFile))
        Finally
            Environment.CurrentDirectory = previous
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub StartupFlagNeedsTheFileAndTheName()
        Const FileName As String = "startup-flag-test.cfg"
        Dim fullName = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, FileName)
        Assert.False(StartupConfigurator.GetFlag(FileName, "SERVICE"))
        Try
            File.WriteAllText(fullName, "OTHER")
            Assert.False(StartupConfigurator.GetFlag(FileName, "SERVICE"))
            File.WriteAllText(fullName, "A SERVICE B")
            Assert.True(StartupConfigurator.GetFlag(FileName, "SERVICE"))
        Finally
            File.Delete(fullName)
        End Try
    End Sub

End Class
