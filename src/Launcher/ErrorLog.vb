' Keeps one log file in the working directory open between OpenLog and CloseLog and writes
' timestamped lines to it. OpenLog must run first, because the writer is Nothing until then.
Imports System.IO

Namespace Launcher
Module ErrorLog

    Private KeepExistingFile As Boolean
    Private AppendMode As Boolean
    Private Const LogFileName As String = ".\ErrLog.txt"

    Private ErrLogFs As System.IO.FileStream
    Private LogFileWr As System.IO.StreamWriter

    Public Sub OpenLog(ByVal keepOldFile As Boolean, ByVal append As Boolean)

        KeepExistingFile = keepOldFile
        AppendMode = append

        If (KeepExistingFile) Then
            ' OpenOrCreate keeps old content, but writing starts at the beginning of the file and
            ' overwrites it.
            ErrLogFs = New FileStream(LogFileName, FileMode.OpenOrCreate, FileAccess.ReadWrite)
        Else
            ErrLogFs = New FileStream(LogFileName, FileMode.Create, FileAccess.ReadWrite)
        End If
        LogFileWr = New StreamWriter(ErrLogFs)
    End Sub

    Public Sub CloseLog()
        Try
            LogFileWr.Flush()
            LogFileWr.Close()
        Catch exp As Exception

        End Try
        ErrLogFs.Close()
    End Sub

    Public Sub WriteEntry(ByRef Logtext As String)
        ' When append is False, entries are dropped without notice.
        If (AppendMode <> True) Then Exit Sub
        LogFileWr.WriteLine(String.Concat(Now.ToString(StringTable.GetString(3583)), StringTable.GetString(3622), Logtext))
    End Sub
End Module
End Namespace
