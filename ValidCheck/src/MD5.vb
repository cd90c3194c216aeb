Option Strict Off
Option Explicit On
'MD5計算クラス
Friend Class MD5
    'ファイルのMD5値(16進文字列)
    Public Function DigestFileToHexStr(ByRef pstrFileName As String) As String
        Using objStream As IO.Stream = IO.File.OpenRead(ExtFile.LocalPath(pstrFileName)), objMD5 As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create()
            ' BitConverter gives dash-separated pairs; removing the dashes and lower-casing yields
            ' 32 lowercase hex characters, the same form Receipt.Md5Of produces.
            Return LCase(Replace(BitConverter.ToString(objMD5.ComputeHash(objStream)), "-", ""))
        End Using
    End Function
End Class
