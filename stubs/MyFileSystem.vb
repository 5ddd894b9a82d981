' Stand-in for My.Computer.FileSystem, compiled into BridaDex where the build is not on Windows:
' Mono's DeleteFile(file, UIOption, RecycleOption) fails with "Could not find directory".
' It carries only the members BridaDex calls; the working ones are handed on to Microsoft.VisualBasic.FileIO.FileSystem.
Namespace My

    Partial Friend Class MyComputer
        Public Shadows ReadOnly Property FileSystem As New MyFileSystem()
    End Class

    Friend Class MyFileSystem
        Public Sub DeleteFile(file As String, showUI As FileIO.UIOption, recycle As FileIO.RecycleOption)
            FileIO.FileSystem.DeleteFile(file)
        End Sub

        Public Sub RenameFile(file As String, newName As String)
            FileIO.FileSystem.RenameFile(file, newName)
        End Sub

        Public Function OpenTextFileReader(file As String) As IO.StreamReader
            Return FileIO.FileSystem.OpenTextFileReader(file)
        End Function

        Public Function OpenTextFileWriter(file As String, append As Boolean) As IO.StreamWriter
            Return FileIO.FileSystem.OpenTextFileWriter(file, append)
        End Function
    End Class

End Namespace
