' Stand-in for Scripting.FileSystemObject (the Windows Scripting Runtime, a COM library not available
' here): the program only constructs one.

Namespace Scripting

    Public Class FileSystemObject
    End Class

End Namespace
