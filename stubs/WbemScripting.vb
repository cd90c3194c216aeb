' Stand-in for WMI scripting (WbemScripting, wbemdisp.dll): SWbemLocator, whose Win32_OperatingSystem item has this system's name as Caption.
Namespace WbemScripting
    <Runtime.InteropServices.ProgId("WbemScripting.SWbemLocator")>
    Public Class SWbemLocator
        Public Function ConnectServer() As SWbemServices
            Return New SWbemServices
        End Function
    End Class

    Public Class SWbemServices
        'Win32_OperatingSystem の問い合わせ: この OS の項目ひとつ(名前は /etc/os-release の PRETTY_NAME)
        Public Function ExecQuery(ByVal Query As String) As SWbemObject()
            Dim name = IO.File.ReadAllLines("/etc/os-release").First(Function(l) l.StartsWith("PRETTY_NAME=")).Substring(12).Trim(""""c)
            Return {New SWbemObject With {.Caption = name}}
        End Function
    End Class

    Public Class SWbemObject
        Public Property Caption As String
    End Class
End Namespace
