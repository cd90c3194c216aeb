' Stand-in for Adobe Acrobat's automation (Acrobat type library): the application object, created as "AcroExch.App",
' and the PDF document and page ("AcroExch.PDDoc"), which count a real PDF's annotations through PdfPig.
Namespace Acrobat
    <Runtime.InteropServices.ProgId("AcroExch.App")>
    Public Class CAcroApp
        '終了する(この代役には閉じるものがない)
        Public Sub [Exit]()
        End Sub
    End Class

    <Runtime.InteropServices.ProgId("AcroExch.PDDoc")>
    Public Class CAcroPDDoc
        Private d As UglyToad.PdfPig.PdfDocument

        '開けなければFalse
        Public Function Open(ByVal FullPath As String) As Boolean
            Try
                d = UglyToad.PdfPig.PdfDocument.Open(Scripting.P(FullPath))
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Function GetNumPages() As Integer
            Return d.NumberOfPages
        End Function

        'ページ番号は0から
        Public Function AcquirePage(ByVal PageNum As Integer) As CAcroPDPage
            Return New CAcroPDPage With {.p = d.GetPage(PageNum + 1)}
        End Function

        Public Function Close() As Boolean
            d.Dispose()
            Return True
        End Function
    End Class

    Public Class CAcroPDPage
        Friend p As UglyToad.PdfPig.Content.Page

        Public Function GetNumAnnots() As Integer
            Return p.ExperimentalAccess.GetAnnotations().Count()
        End Function
    End Class
End Namespace
