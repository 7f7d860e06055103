' Holds form input helpers. IsValidNumber warns and refocuses the box on empty or non-numeric
' text, and the two marker functions cut a string around the first occurrence of a stored marker,
' using offsets read from EmbeddedBlobReader.
Namespace Launcher
Module InputValidation

    Public VerboseMode As Boolean

    ' Maximum field length
    Public Const FieldLengthLimit = 20

    Public Function IsValidNumber(ByRef box As TextBox, ByVal fieldName As String) As Boolean
        ' Visual Basic compares Nothing as an empty string, so blank or whitespace-only text takes
        ' this branch.
        If box.Text.Trim() = Nothing Then
            MsgBox(String.Concat(StringTable.GetString(3625), fieldName), EmbeddedBlobReader.ReadInt32(1916), MessageDefaults.Caption)
            box.Focus()
            Return EmbeddedBlobReader.ReadInt32(1920) <> 0
        End If
        If Not IsNumeric(box.Text) Then
            MsgBox(String.Concat(StringTable.GetString(3686), fieldName, StringTable.GetString(3723)), EmbeddedBlobReader.ReadInt32(1924), MessageDefaults.Caption)
            box.Focus()
            Return EmbeddedBlobReader.ReadInt32(1928) <> 0
        End If
        Return EmbeddedBlobReader.ReadInt32(1932) <> 0
    End Function

    Public Function ExtractAfterMarker(ByVal text As String) As String
        Dim result As String
        ' IndexOf gives -1 when the marker is missing.
        Dim position As Integer = text.IndexOf(StringTable.GetString(3766))
        If position < EmbeddedBlobReader.ReadInt32(1936) Then
            Return ""
        End If
        ' Substring throws ArgumentOutOfRangeException if the start plus the length runs past the
        ' end of the text.
        result = text.Substring(position + EmbeddedBlobReader.ReadInt32(1940), text.Length - position - EmbeddedBlobReader.ReadInt32(1944))
        Return result
    End Function

    Public Function SplitAtMarker(ByVal text As String, ByRef remainder As String) As String
        Dim position As Integer = text.IndexOf(StringTable.GetString(3766))
        If position < EmbeddedBlobReader.ReadInt32(1948) Then
            ' When the marker is missing, remainder is cleared and a stored string is returned
            ' instead of the head.
            remainder = ""
            Return StringTable.GetString(3771)
        End If
        remainder = text.Substring(position + EmbeddedBlobReader.ReadInt32(1952), text.Length - position - EmbeddedBlobReader.ReadInt32(1956))
        Return text.Substring(EmbeddedBlobReader.ReadInt32(1960), position)
    End Function

    Public Enum ProgramStep As Integer
        Start = 0
        Initialize = 1
        Send = 2
        Receive = 3
        Finish = 4
    End Enum

End Module
End Namespace
