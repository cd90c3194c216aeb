Option Strict Off
Option Explicit On
'ファイル操作クラス
Friend Class ExtFile
    ''' <summary>
    ''' 524,288,000 bytes; a file of exactly this size still passes CheckFileSize, whose test is
    ''' &lt;=.
    ''' </summary>
    Private Const MAX_FILESIZE As Long = 500L * 1024 * 1024 'ファイル容量の上限(500MB)

    '"\"区切りのパスをこの環境のパスにする
    Friend Shared Function LocalPath(ByVal pstrPath As String) As String
        ' On Windows the separator is already "\" and the path comes back unchanged; elsewhere
        ' each "\" becomes "/".
        Return Replace(pstrPath, "\", IO.Path.DirectorySeparatorChar)
    End Function

    'ファイルをフォルダへコピー(フォルダがなければ作成、上書き)
    Public Sub CopyFile(ByRef pstrSource As String, ByRef pstrFolder As String)
        Dim strSource As String = LocalPath(pstrSource)
        IO.Directory.CreateDirectory(LocalPath(pstrFolder))
        ' The copy keeps the source's file name and replaces any file of that name already in the
        ' folder.
        IO.File.Copy(strSource, IO.Path.Combine(LocalPath(pstrFolder), IO.Path.GetFileName(strSource)), True)
    End Sub

    Public Function CheckFileExists(ByRef pstrPath As String) As Boolean
        Return IO.File.Exists(LocalPath(pstrPath))
    End Function

    '上限を超えるファイルはFalse
    Public Function CheckFileSize(ByRef pstrPath As String) As Boolean
        Return New IO.FileInfo(LocalPath(pstrPath)).Length <= MAX_FILESIZE
    End Function
End Class
