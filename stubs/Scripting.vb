' Stand-in for the Scripting runtime's FileSystemObject (COM), which can't be had here: called
' members only, over the real files.
Namespace Scripting

    Public Class FileSystemObject
        Public Function GetFile(ByVal FilePath As String) As File
            Return New File(New IO.FileInfo(FilePath))
        End Function
    End Class

    Public Class File
        Public ReadOnly Size As Long

        ' A missing file raises an error when its Length is read.
        Friend Sub New(ByVal Info As IO.FileInfo)
            Size = Info.Length
        End Sub
    End Class

End Namespace
