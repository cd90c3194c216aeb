' Stand-in for the Windows shell's automation (Shell32, shell32.dll): Shell.Application's BrowseForFolder as a folder dialog.
Namespace Shell32
    <Runtime.InteropServices.ProgId("Shell.Application")>
    Public Class Shell
        '選んだフォルダ(Self.Path は Windows のシェルと同じ "\" 区切り)。取消は Nothing
        Public Function BrowseForFolder(ByVal Hwnd As Integer, ByVal Title As String, ByVal Options As Integer, Optional ByVal RootFolder As Object = Nothing) As Folder
            Using d As New Windows.Forms.FolderBrowserDialog With {.Description = Title}
                If d.ShowDialog(Windows.Forms.Control.FromHandle(New IntPtr(Hwnd))) <> Windows.Forms.DialogResult.OK Then Return Nothing
                Return New Folder With {.Self = New FolderItem With {.Path = d.SelectedPath.Replace("/", "\")}}
            End Using
        End Function
    End Class

    Public Class Folder
        Public Property Self As FolderItem
    End Class

    Public Class FolderItem
        Public Property Path As String
    End Class
End Namespace
