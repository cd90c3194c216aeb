' Stand-in for Adobe Acrobat's automation (Acrobat type library): the application object, created as "AcroExch.App".
Namespace Acrobat
    <Runtime.InteropServices.ProgId("AcroExch.App")>
    Public Class CAcroApp
        '終了する(この代役には閉じるものがない)
        Public Sub [Exit]()
        End Sub
    End Class
End Namespace
