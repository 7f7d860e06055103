Namespace Launcher
Module MessageDefaults

    ' Titles of the program's message boxes: both are the program's name.
    Public ReadOnly Title As String = Application.ProductName
    Public ReadOnly Caption As String = Application.ProductName

End Module
End Namespace
