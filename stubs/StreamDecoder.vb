' Stand-in for the decoder of the program's protected resources, which are not in the source.
' It decodes nothing: every call hands back a blank (all-zero) block, large enough for every offset
' that StringTable and EmbeddedBlobReader read, so each protected string reads as "" and each
' protected number as 0.
Namespace Launcher
Friend Module StreamDecoder

    Private Const BlockSize As Integer = 4096

    Friend Function Decode(ByVal key As Long, ByVal stream As System.IO.Stream) As Byte()
        Return New Byte(BlockSize - 1) {}
    End Function

End Module
End Namespace
