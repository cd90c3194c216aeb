Imports System.IO
Imports <xmlns:u="universal">
Imports <xmlns:xlink="http://www.w3.org/1999/xlink">

''' <summary>
''' A receipt folder made for a test: sequence folders 0000, 0001, … with index.xml, index-md5.txt,
''' m1\jp\jp-regional-index.xml, the DTD/XSD copies and the files they reference. The XML is kept
''' as XElements that a test may change before Run writes them (with the leaves' checksums and
''' index-md5.txt) and runs ValidCheck.exe on the folder as the window program starts it.
''' </summary>
Friend Class Receipt
    ''' <summary>
    ''' Found once, by walking up from the test assembly's folder to the first folder whose build
    ''' subfolder holds ValidCheck.exe.
    ''' </summary>
    Friend Shared ReadOnly ProgramFolder As String = FindProgramFolder()
    ''' <summary>
    ''' Each Receipt gets its own temporary home under a fresh GUID, so tests do not share files;
    ''' nothing here deletes it.
    ''' </summary>
    Friend ReadOnly Home As String = Path.Combine(Path.GetTempPath(), "vc" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The last folder name matches the receipt number that Run passes to ValidCheck.
    ''' </summary>
    Friend ReadOnly Folder As String = Path.Combine(Home, "180309001")
    ''' <summary>
    ''' Index(i) and Regional(i) are sequence i's index.xml and jp-regional-index.xml; Run writes
    ''' them by position.
    ''' </summary>
    Friend ReadOnly Index As New List(Of XElement)
    Friend ReadOnly Regional As New List(Of XElement)
    ''' <summary>index-md5.txt contents to write instead of index.xml's MD5, by sequence.</summary>
    Friend ReadOnly IndexMd5 As New Dictionary(Of Integer, String)

    Friend Sub New(Optional sequences As Integer = 2)
        For i = 0 To sequences - 1
            ' Creating util/dtd also creates the sequence folder and the receipt folder above it.
            Directory.CreateDirectory(Path.Combine(Seq(i), "util", "dtd"))
            For Each name In {"ich-ectd-3-2.dtd", "jp-regional-1-0.xsd", "xlink.xsd"}
                ' These copies let the relative references that Run writes (util/dtd/... from
                ' index.xml, ../../util/dtd/... from m1/jp) resolve inside each sequence.
                File.Copy(Path.Combine(ProgramFolder, name), Path.Combine(Seq(i), "util", "dtd", name))
            Next
            WriteFile(i, "m1/jp/a.pdf", Pdf(False))
            WriteFile(i, "m2/b.pdf", Pdf(False))
            ' Neither leaf has a checksum attribute, so Run computes one from the referenced file
            ' unless a test sets it first.
            Index.Add(<ectd:ectd xmlns:ectd="http://www.ich.org/ectd" dtd-version="3.2">
                          <m1-administrative-information-and-prescribing-information>
                              <leaf ID="l1" operation="new" checksum-type="md5" xlink:href="m1/jp/jp-regional-index.xml"/>
                          </m1-administrative-information-and-prescribing-information>
                          <m2-common-technical-document-summaries>
                              <leaf ID="l2" operation="new" checksum-type="md5" xlink:href="m2/b.pdf"><title>b</title></leaf>
                          </m2-common-technical-document-summaries>
                      </ectd:ectd>)
            ' The prefix u stands for the universal namespace imported above, and a.pdf is
            ' relative to m1/jp. The schema location is added in Run.
            Regional.Add(<u:document>
                             <u:content-block param="admin"><u:block-title>admin</u:block-title></u:content-block>
                             <u:content-block param="m1">
                                 <u:content-block param="m1-13">
                                     <u:content-block param="m1-13-01">
                                         <u:doc-content xlink:href="a.pdf"><u:title>a</u:title><u:property name="operation">new</u:property></u:doc-content>
                                     </u:content-block>
                                     <u:content-block param="m1-13-02"/>
                                     <u:content-block param="m1-13-03"/>
                                     <u:content-block param="m1-13-04">
                                         <u:content-block param="m1-13-04-01"/>
                                         <u:content-block param="m1-13-04-02"/>
                                     </u:content-block>
                                     <u:content-block param="m1-13-05"/>
                                 </u:content-block>
                             </u:content-block>
                         </u:document>)
        Next
    End Sub

    Friend Function Seq(i As Integer) As String
        Return Path.Combine(Folder, i.ToString("0000"))
    End Function

    Friend Sub WriteFile(i As Integer, name As String, content As String)
        Dim file = Path.Combine(Seq(i), name)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        ' An existing file is replaced; with no encoding given, the text is written as UTF-8
        ' without a byte-order mark.
        IO.File.WriteAllText(file, content)
    End Sub

    ''' <summary>A one-page PDF, with a text annotation where asked.</summary>
    Friend Shared Function Pdf(annotated As Boolean) As String
        ' The objects are the catalog, the page tree, the page and an annotation. The page
        ' references object 4 only when annotated; otherwise object 4 is present but unreferenced.
        Dim objects = {"<</Type/Catalog/Pages 2 0 R>>", "<</Type/Pages/Kids[3 0 R]/Count 1>>",
            "<</Type/Page/Parent 2 0 R/MediaBox[0 0 100 100]" & If(annotated, "/Annots[4 0 R]", "") & ">>",
            "<</Type/Annot/Subtype/Text/Rect[10 10 20 20]/Contents(note)>>"}
        Dim body As New Text.StringBuilder("%PDF-1.4" & vbLf)
        ' The "0 5" subsection covers the free entry for object 0 and then objects 1 to 4.
        Dim xref = "xref" & vbLf & "0 5" & vbLf & "0000000000 65535 f " & vbLf
        For i = 0 To 3
            ' The offset is taken before the object is appended, so it points at the object's
            ' first byte; character count equals byte count because the text is ASCII.
            xref &= body.Length.ToString("0000000000") & " 00000 n " & vbLf
            body.Append(i + 1 & " 0 obj" & objects(i) & "endobj" & vbLf)
        Next
        ' After the loop, body's length is exactly where the xref table starts, which is what
        ' startxref must give.
        Return body.ToString() & xref & "trailer<</Size 5/Root 1 0 R>>" & vbLf & "startxref" & vbLf & body.Length & vbLf & "%%EOF" & vbLf
    End Function

    Friend Shared Function Md5Of(file As String) As String
        Using md5 = Security.Cryptography.MD5.Create(), s = IO.File.OpenRead(file)
            ' Uses the same lowercase 32-character hex form as ValidCheck's DigestFileToHexStr, so
            ' the written checksums can match.
            Return BitConverter.ToString(md5.ComputeHash(s)).Replace("-", "").ToLower()
        End Using
    End Function

    ''' <summary>Writes the XML files (unless told not to) and runs ValidCheck; returns the report's lines.</summary>
    Friend Function Run(Optional pdfFlag As String = "1", Optional structFile As String = Nothing, Optional rewrite As Boolean = True) As String()
        ' With rewrite False the upper bound is -1 and the body never runs, so whatever files are
        ' already on disk are checked unchanged.
        For i = 0 To If(rewrite, Index.Count - 1, -1)
            ' Drops the namespace declarations on elements below the root, while the root's own
            ' declarations stay.
            Index(i).Descendants().Attributes().Where(Function(a) a.IsNamespaceDeclaration).Remove()
            ' Pairs the universal namespace with the schema copy two folders up from m1/jp, that
            ' is seq/util/dtd/jp-regional-1-0.xsd.
            Regional(i).SetAttributeValue(XName.Get("schemaLocation", "http://www.w3.org/2001/XMLSchema-instance"), "universal ../../util/dtd/jp-regional-1-0.xsd")
            ' Written before the leaf loop, so the l1 leaf's checksum covers the regional index's
            ' final contents.
            WriteFile(i, "m1/jp/jp-regional-index.xml", "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbLf & Regional(i).ToString())
            For Each leaf In Index(i).Descendants("leaf")
                Dim href = leaf.Attribute(GetXmlNamespace(xlink) + "href")
                Dim target = If(href Is Nothing, "", Path.Combine(Seq(i), href.Value))
                ' A checksum already set by a test is kept, and a leaf whose target file is
                ' missing gets none.
                If leaf.@checksum Is Nothing AndAlso File.Exists(target) Then leaf.@checksum = Md5Of(target)
            Next
            ' index.xml is written only after every checksum is filled in, and index-md5.txt after
            ' that, since its MD5 must cover the final index.xml.
            WriteFile(i, "index.xml", "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbLf &
                      "<!DOCTYPE ectd:ectd SYSTEM ""util/dtd/ich-ectd-3-2.dtd"">" & vbLf & Index(i).ToString())
            ' A test can put a wrong value for a sequence in IndexMd5 to make its index MD5
            ' mismatch.
            WriteFile(i, "index-md5.txt", If(IndexMd5.ContainsKey(i), IndexMd5(i), Md5Of(Path.Combine(Seq(i), "index.xml"))))
        Next
        ' ValidCheck.ini goes into a folder under Home, and Home is handed to the process as
        ' USERPROFILE below.
        Dim toolFolder = Path.Combine(Home, "eCTD検証ツール")
        Directory.CreateDirectory(toolFolder)
        ' structFile, when given, replaces the program folder's PathStruct.txt; the viewer path
        ' uses "\" as ValidCheck's own paths do.
        File.WriteAllText(Path.Combine(toolFolder, "ValidCheck.ini"),
            "[PathStruct]" & vbCrLf & "FileName=" & If(structFile, Path.Combine(ProgramFolder, "PathStruct.txt")) & vbCrLf &
            "[DTD]" & vbCrLf & "SystemDTDFolder=" & ProgramFolder & vbCrLf &
            "[Viewer]" & vbCrLf & "Path=" & toolFolder & "\report" & vbCrLf)
        Dim report = Path.Combine(Home, "report.csv")
        ' The receipt folder goes with "\" separators, as the window program passes it.
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(ProgramFolder, "ValidCheck.exe") & """ ""tester|180309001|" & Folder.Replace("/", "\") & "|" & report & "|" & pdfFlag & """") With {
            .UseShellExecute = False, .WorkingDirectory = ProgramFolder}
        ' Only the child process sees this USERPROFILE.
        info.EnvironmentVariables("USERPROFILE") = Home
        Using p = Process.Start(info)
            ' The exit code is not checked; if no report was written, ReadAllText throws.
            p.WaitForExit()
        End Using
        ' Report lines are CRLF-separated, and empty lines are dropped.
        Return File.ReadAllText(report).Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ''' <summary>The verdict of the report's バリデーション結果 line.</summary>
    Friend Shared Function Verdict(report As String()) As String
        ' Takes the first line with that label and returns its second comma field; throws if no
        ' such line exists.
        Return report.First(Function(l) l.StartsWith("バリデーション結果：,")).Split(","c)(1)
    End Function

    ''' <summary>The report's entries (lifecycle and MsgID) with the given MsgIDs (all where none is given), as "0001:02_01".</summary>
    Friend Shared Function Found(report As String(), ParamArray ids() As String) As String()
        ' Lines with fewer than five fields, or whose fifth field lacks "MsgID:", are skipped. For
        ' example, "0001,a,b,c,MsgID:02_01" yields "0001:02_01".
        Return report.Select(Function(l) l.Split(","c)).
            Where(Function(f) f.Length > 4 AndAlso f(4).StartsWith("MsgID:") AndAlso (ids.Length = 0 OrElse ids.Contains(f(4).Substring(6)))).
            Select(Function(f) f(0) & ":" & f(4).Substring(6)).ToArray()
    End Function

    Private Shared Function FindProgramFolder() As String
        Dim dir = AppDomain.CurrentDomain.BaseDirectory
        ' If no ancestor has it, the walk reaches the root, where GetDirectoryName gives Nothing
        ' and Path.Combine throws.
        Do Until File.Exists(Path.Combine(dir, "build", "ValidCheck.exe"))
            ' BaseDirectory ends with a separator, and without TrimEnd, GetDirectoryName would
            ' return the same folder again.
            dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Return Path.Combine(dir, "build")
    End Function
End Class
