' Loads a second embedded resource in the same way as EmbeddedBlobReader and returns the strings
' stored in it at given byte offsets. Each entry is a length header followed by UTF-16LE text.
Namespace Launcher
Friend Class StringTable

    Friend Shared ReadOnly EmbeddedBlob As Byte()

    Shared Sub New()
        If EmbeddedBlob Is Nothing Then
            Dim resourceName As String = "UmFpbmJvdyBDb25maWd1cmF0aW9uJA=="
            Dim nameBytes As Byte() = Convert.FromBase64String(resourceName)
            resourceName = System.Text.Encoding.UTF8.GetString(nameBytes, 0, nameBytes.Length)
            Dim resourceStream As System.IO.Stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(resourceName)
            EmbeddedBlob = StreamDecoder.Decode(97L, resourceStream)
        End If
    End Sub

    Friend Shared Function GetString(ByVal offset As Integer) As String
        Dim length As Integer = 0
        ' The header uses the EmbeddedBlobReader.CopyLengthPrefixedBlock format, and the length
        ' counts bytes, so a length of 6 gives three characters.
        If (EmbeddedBlob(offset) And 128) = 0 Then
            length = EmbeddedBlob(offset)
            offset += 1
        ElseIf (EmbeddedBlob(offset) And 64) = 0 Then
            length = (EmbeddedBlob(offset) And Not 128) << 8
            length = length Or EmbeddedBlob(offset + 1)
            offset += 2
        Else
            length = (EmbeddedBlob(offset) And Not 192) << 24
            length = length Or (CInt(EmbeddedBlob(offset + 1)) << 16)
            length = length Or (CInt(EmbeddedBlob(offset + 2)) << 8)
            length = length Or EmbeddedBlob(offset + 3)
            offset += 4
        End If
        If length < 1 Then
            Return String.Empty
        End If
        Dim value As String = System.Text.Encoding.Unicode.GetString(EmbeddedBlob, offset, length)
        ' Interning returns one shared instance, so repeated reads of an offset yield the same
        ' reference.
        Return String.Intern(value)
    End Function

End Class
End Namespace
