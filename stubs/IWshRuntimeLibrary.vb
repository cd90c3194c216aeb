' Stand-in for the Windows Script Host Object Model (IWshRuntimeLibrary, wshom.ocx): its FileSystemObject, built on the Scripting stand-in.
Namespace IWshRuntimeLibrary
    Public Class FileSystemObject
        Inherits Scripting.FileSystemObject

        '最後の名前(拡張子を除く)
        Public Function GetBaseName(ByVal Path As String) As String
            Return IO.Path.GetFileNameWithoutExtension(Scripting.P(Path).TrimEnd("/"c))
        End Function

        '最後の名前に ? と * を使える。該当なしはエラー
        Public Sub DeleteFolder(ByVal FolderSpec As String, Optional ByVal Force As Boolean = False)
            Dim f As String = Scripting.P(FolderSpec)
            Dim pat As String = IO.Path.GetFileName(f).Replace("[", "[[]").Replace("#", "[#]")
            Dim hits = IO.Directory.GetDirectories(IO.Path.GetDirectoryName(f)).Where(Function(d) IO.Path.GetFileName(d) Like pat).ToArray()
            If hits.Length = 0 Then Err.Raise(76)
            For Each d In hits
                IO.Directory.Delete(d, True)
            Next
        End Sub
    End Class
End Namespace
