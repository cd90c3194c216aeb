' Stand-in for the Windows Script Host Object Model (IWshRuntimeLibrary, wshom.ocx): WScript.Shell and WScript.Network.
Namespace IWshRuntimeLibrary
    <Runtime.InteropServices.ProgId("WScript.Shell")>
    Public Class WshShell
        '"HKEY_...\キー\値の名前" を読む(末尾 "\" はキーの既定値)。無ければエラー
        Public Function RegRead(ByVal Name As String) As Object
            Dim i = Name.LastIndexOf("\"c)
            Dim v = Microsoft.Win32.Registry.GetValue(Name.Substring(0, i), Name.Substring(i + 1), Nothing)
            If v Is Nothing Then Err.Raise(-2147024894, , "Unable to open registry key """ & Name & """ for reading.")
            Return v
        End Function

        'ファイルをデスクトップの既定のプログラム(xdg-open)に渡す。Mono の Process.Start では文書を開けない
        Public Sub Run(ByVal Command As String)
            ' The whole string is passed as one path; the real Run executes it as a command line.
            Process.Start("xdg-open", """" & Command.Replace("\", "/") & """")
        End Sub
    End Class

    <Runtime.InteropServices.ProgId("WScript.Network")>
    Public Class WshNetwork
        Public ReadOnly Property UserName As String
            Get
                Return Environment.UserName
            End Get
        End Property
    End Class
End Namespace
