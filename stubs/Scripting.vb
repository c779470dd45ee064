' Stand-in for the Scripting runtime's FileSystemObject (COM), which can't be had here: called
' members only, over the real files.
Namespace Scripting

    Public Class FileSystemObject
        Public Function GetFile(ByVal FilePath As String) As File
            Dim Info As New IO.FileInfo(FilePath)
            If Not Info.Exists Then
                Throw New IO.FileNotFoundException("File not found: " & FilePath, FilePath)
            End If
            Return New File(Info)
        End Function
    End Class

    Public Class File
        Public ReadOnly Path As String
        Public ReadOnly Size As Long

        Friend Sub New(ByVal Info As IO.FileInfo)
            Path = Info.FullName
            Size = Info.Length
        End Sub
    End Class

End Namespace
