' Stand-in for the Windows Script Runtime's Scripting.FileSystemObject (scrrun.dll): only FileExists.
Namespace Scripting

    Public Class FileSystemObject
        Public Function FileExists(ByVal FileSpec As String) As Boolean
            Return File.Exists(FileSpec)
        End Function
    End Class

End Namespace
