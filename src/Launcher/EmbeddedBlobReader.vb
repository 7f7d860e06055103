' Loads one embedded manifest resource, decodes it with StreamDecoder.Decode, and keeps the bytes
' in a shared array that the static readers index by byte offset. The shared constructor runs
' before any member is used, so callers never load the data themselves. Numeric reads use
' BitConverter in machine byte order, and CopyLengthPrefixedBlock reads the same length header as
' StringTable.GetString.
Namespace Launcher
Friend Class EmbeddedBlobReader

    Friend Shared ReadOnly EmbeddedBlob As Byte()
    Friend ReadOnly _baseOffset As Integer

    Shared Sub New()
        If EmbeddedBlob Is Nothing Then
            Dim resourceName As String = "UmFpbmJvdyBDb25maWd1cmF0aW9uJQ=="
            Dim nameBytes As Byte() = Convert.FromBase64String(resourceName)
            resourceName = System.Text.Encoding.UTF8.GetString(nameBytes, 0, nameBytes.Length)
            ' GetManifestResourceStream returns Nothing when no resource has this name.
            Dim resourceStream As System.IO.Stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(resourceName)
            EmbeddedBlob = StreamDecoder.Decode(97L, resourceStream)
        End If
    End Sub

    Friend Shared Function ReadInt32(ByVal offset As Integer) As Integer
        ' Four bytes are read starting at offset, and an offset closer than four bytes to the end
        ' throws.
        Return BitConverter.ToInt32(EmbeddedBlob, offset)
    End Function

    Friend Shared Function ReadInt64(ByVal offset As Integer) As Long
        Return BitConverter.ToInt64(EmbeddedBlob, offset)
    End Function

    Friend Shared Function ReadSingle(ByVal offset As Integer) As Single
        Return BitConverter.ToSingle(EmbeddedBlob, offset)
    End Function

    Friend Shared Function ReadDouble(ByVal offset As Integer) As Double
        Return BitConverter.ToDouble(EmbeddedBlob, offset)
    End Function

    Friend Shared Sub CopyLengthPrefixedBlock(ByVal destination As Array, ByVal offset As Integer)
        Dim length As Integer = 0
        ' The top two header bits pick the header size: 0x05 gives length 5 in one byte, 0x81 0x02
        ' gives (1 << 8) Or 2 = 258 in two bytes, and 11 in the top bits gives a four-byte length
        ' of up to 30 bits.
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
            Return
        End If
        ' BlockCopy counts bytes, not elements, and writes from index 0 of destination, which must
        ' be a primitive-type array at least length bytes long.
        Buffer.BlockCopy(EmbeddedBlob, offset, destination, 0, length)
    End Sub

End Class
End Namespace
