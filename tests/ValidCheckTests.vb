Imports System.IO
Imports Xunit
Imports <xmlns:u="universal">
Imports <xmlns:xlink="http://www.w3.org/1999/xlink">

''' <summary>ValidCheck.exe started on receipt folders made to keep or break its rules.</summary>
Public Class ValidCheckTests
    ''' <summary>
    ''' Builds a regional doc-content entry with a fixed title and an operation property, and adds a
    ''' modified property only when one is given, so a Nothing argument yields an entry with no
    ''' modified property at all.
    ''' </summary>
    Private Shared Function DocContent(href As String, operation As String, Optional modified As String = Nothing) As XElement
        Dim node = <u:doc-content xlink:href=<%= href %>><u:title>t</u:title><u:property name="operation"><%= operation %></u:property></u:doc-content>
        If modified IsNot Nothing Then node.Add(<u:property name="modified"><%= modified %></u:property>)
        Return node
    End Function

    ''' <summary>
    ''' Finds the content-block with this param in regional index i; First throws when no block
    ''' matches, so a misspelt param fails the test before the run.
    ''' </summary>
    Private Shared Function Block(r As Receipt, i As Integer, param As String) As XElement
        Return r.Regional(i).Descendants(GetXmlNamespace(u) + "content-block").First(Function(b) b.@param = param)
    End Function

    <Fact>
    Public Sub GoodReceiptPassesEveryCheck()
        Dim report = New Receipt().Run()
        ' The first five report lines are the header: tester, today's date as yyyyMMdd, receipt
        ' number, latest lifecycle, and the verdict.
        Assert.Equal({"検証者,tester", "検証日," & Today.ToString("yyyyMMdd"), "eCTD受付番号,180309001", "ライフサイクル,0001", "バリデーション結果：,ワーニング"}, report.Take(5))
        ' Even a good receipt yields two 全体 entries, so its verdict is ワーニング and never a clean
        ' pass.
        Assert.Equal({"全体:19_01", "全体:04_03"}, Receipt.Found(report))
        ' 27 is the length of the path itself: 3 for "m1/", 3 for "jp/" and 21 for
        ' "jp-regional-index.xml".
        Assert.Contains("m1/jp/jp-regional-index.xml,27文字", report.Single(Function(l) l.Contains("MsgID:04_03")))
    End Sub

    <Fact>
    Public Sub StructureFaultsEndTheValidation()
        Dim r As New Receipt()
        ' A structure file that does not exist ends the check at once, leaving only the 全体
        ' entries.
        Dim report = r.Run(structFile:=Path.Combine(r.Home, "none.txt"))
        Assert.Equal("エラー", Receipt.Verdict(report))
        Assert.Equal({"全体:19_01", "全体:01_NO_STRUCTFILE"}, Receipt.Found(report))

        r = New Receipt()
        ' The first run lays the folder out on disk so that a file can be deleted from it before
        ' the second run, which passes rewrite:=False.
        r.Run()
        File.Delete(Path.Combine(r.Seq(1), "index.xml"))
        report = r.Run(rewrite:=False)
        Assert.Equal("エラー", Receipt.Verdict(report))
        Assert.Equal({"全体:19_01", "0001:01_01"}, Receipt.Found(report))
        ' The last line names the missing index.xml, and no entries follow 01_01.
        Assert.EndsWith(",index.xml", report.Last())
    End Sub

    <Fact>
    Public Sub ParseFaultsGiveTheMessageOfTheirReturnCode()
        ' -2: 0001's index.xml breaks its own DTD and the authority's.
        Dim r As New Receipt()
        ' The undeclared element breaks both DTDs, giving 02_01 and 02_03 for the same file.
        r.Index(1).Add(<m9/>)
        Dim report = r.Run()
        Assert.Equal("エラー", Receipt.Verdict(report))
        Assert.Equal({"全体:19_01", "0001:02_01", "0001:02_03"}, Receipt.Found(report))
        ' The parse message carries the offending element, then its line, position and file.
        Assert.Matches("MsgID:02_01,.*m9.* 行:\d+ 位置:\d+ ファイル:.*index.xml$", report(6))

        ' -1: only the submission's own DTD refuses the leaf's title.
        r = New Receipt()
        ' Making leaf EMPTY in 0000's own DTD rejects the leaf titles the receipt writes, while
        ' the program's DTD still accepts them, so only 02_01 appears.
        r.WriteFile(0, "util/dtd/ich-ectd-3-2.dtd", File.ReadAllText(Path.Combine(Receipt.ProgramFolder, "ich-ectd-3-2.dtd")).Replace("<!ELEMENT leaf (title?)>", "<!ELEMENT leaf EMPTY>"))
        Assert.Equal({"全体:19_01", "0000:02_01"}, Receipt.Found(r.Run()))

        ' -3: the submission's own XSD allows an attribute that the authority's does not.
        r = New Receipt()
        ' The extra attribute is declared ahead of info-type in 0000's XSD only; setting it on m1
        ' on the next line passes that schema and fails the program's, giving 02_04.
        r.WriteFile(0, "util/dtd/jp-regional-1-0.xsd", File.ReadAllText(Path.Combine(Receipt.ProgramFolder, "jp-regional-1-0.xsd")).Replace("<xs:attribute name=""info-type""", "<xs:attribute name=""extra"" type=""xs:string""/><xs:attribute name=""info-type"""))
        Block(r, 0, "m1").@extra = "x"
        Assert.Equal({"全体:19_01", "0000:02_04"}, Receipt.Found(r.Run()))
    End Sub

    <Fact>
    Public Sub UnexpectedFailureGivesSystemError()
        ' index-md5.txt is a folder: check 1 finds it, reading it fails.
        Dim r As New Receipt()
        r.Run()
        File.Delete(Path.Combine(r.Seq(0), "index-md5.txt"))
        Directory.CreateDirectory(Path.Combine(r.Seq(0), "index-md5.txt"))
        Dim report = r.Run(rewrite:=False)
        ' The verdict line reads システムエラー rather than any of the rule-based severities.
        Assert.Equal("システムエラー", Receipt.Verdict(report))
    End Sub

    <Fact>
    Public Sub VerdictIsTheWorstSeverityAndEntriesAreFiledByLifecycle()
        ' NG in 0001 (m1-13-05 missing) and a warning: NG.
        Dim r As New Receipt()
        ' Dropping the m1-13-05 block from 0001 is enough on its own to raise the verdict from
        ' ワーニング to NG.
        Block(r, 1, "m1-13-05").Remove()
        Dim report = r.Run()
        Assert.Equal("NG", Receipt.Verdict(report))

        ' Then an エラー in 0000 (an absolute href) over it; 全体 first, then the sequences in order.
        r.Index(0).Descendants("leaf").First().Parent.Add(<leaf ID="abs" operation="new" xlink:href="/m2/b.pdf"/>)
        report = r.Run()
        Assert.Equal("エラー", Receipt.Verdict(report))
        ' 全体 entries come first, then 0000 before 0001, whatever order the faults were made in.
        Assert.Equal({"全体:19_01", "全体:04_03", "0000:05_01", "0001:08_03", "0001:08_04", "0001:08_09"}, Receipt.Found(report))
    End Sub

    <Fact>
    Public Sub ReferenceNameChecks()
        Dim r As New Receipt(1)
        ' Four 60-character segments joined by three slashes: 4 × 60 + 3 = 243 characters, the
        ' count the 04_03 line reports.
        Dim longPath = String.Join("/", Enumerable.Repeat(New String("y"c, 60), 4))
        r.WriteFile(0, "m2/B.pdf", "b")
        ' A 65-character stem plus ".pdf" gives a 69-character file name.
        r.WriteFile(0, "m2/" & New String("x"c, 65) & ".pdf", "x")
        r.Index(0).<m2-common-technical-document-summaries>.First().Add(
            <leaf ID="up" operation="new" xlink:href="m2/B.pdf"/>,
            <leaf ID="long" operation="new" xlink:href=<%= "m2/" & New String("x"c, 65) & ".pdf" %>/>,
            <leaf ID="path" operation="new" xlink:href=<%= longPath %>/>,
            <leaf ID="abs" operation="new" xlink:href="/m2/b.pdf"/>)
        ' This href climbs four levels above the m1-13-02 block's folder.
        Block(r, 0, "m1-13-02").Add(DocContent("../../../../out.pdf", "new"))
        Dim report = r.Run()
        ' Found with codes keeps only those codes, in report order, so 05_01 appears once for the
        ' absolute href and once for the climbing one.
        Assert.Equal({"0000:03_01", "0000:04_01", "0000:04_02", "0000:05_01", "0000:05_01", "0000:03_02"}, Receipt.Found(report, "03_01", "03_02", "04_01", "04_02", "05_01"))
        Assert.EndsWith(",m2/B.pdf,B", report.First(Function(l) l.Contains("MsgID:03_01")))
        ' 03_02 names the file by its path on disk, with a backslash, while 03_01 gives the href
        ' as written, with a slash.
        Assert.EndsWith(",m2\B.pdf,B", report.First(Function(l) l.Contains("MsgID:03_02")))
        Assert.EndsWith("," & longPath & ",243文字", report.First(Function(l) l.Contains("MsgID:04_03")))
    End Sub

    <Fact>
    Public Sub ReferencedFileChecks()
        Dim r As New Receipt(1)
        ' SetLength makes a 501 × 1024 × 1024 = 525,336,576-byte file without writing its
        ' contents, just past 500 MiB.
        Using big = File.Create(Path.Combine(r.Seq(0), "m1/jp/big.pdf"))
            big.SetLength(501L * 1024 * 1024)
        End Using
        Dim leaves = r.Index(0).<m2-common-technical-document-summaries>.First()
        ' Thirty-two zeros have the form of an MD5 value but will not match the leaf's file.
        leaves.<leaf>.First().@checksum = New String("0"c, 32)
        leaves.Add(<leaf ID="miss" operation="new" xlink:href="m2/missing.pdf"/>,
                   <leaf ID="del" operation="delete" xlink:href="m2/gone.pdf"/>,
                   <leaf ID="del2" operation="delete"/>)
        Block(r, 0, "m1-13-02").Add(DocContent("missing.pdf", "new"), DocContent("big.pdf", "new"), DocContent("gone.pdf", "delete"))
        ' A wrong index-md5 value gives the 16_01 entry checked below, which names index.xml, the
        ' stated value and the actual MD5.
        r.IndexMd5(0) = New String("1"c, 32)
        Dim report = r.Run()
        Assert.Equal({"0000:16_01", "0000:06_01", "0000:14_01", "0000:16_01", "0000:06_02", "0000:07_01"}, Receipt.Found(report, "06_01", "06_02", "07_01", "14_01", "16_01"))
        Assert.Contains(report, Function(l) l.EndsWith("MsgID:16_01,記載されているchecksum値と実ファイルのchecksum値が異なります。,index.xml," & New String("1"c, 32) & "," & Receipt.Md5Of(Path.Combine(r.Seq(0), "index.xml"))))

        ' A leaf without operation, in an index.xml that names no DTD, is no deleted entry.
        r = New Receipt(1)
        ' Assigning Nothing through the attribute axis removes the operation attribute.
        r.Index(0).<m2-common-technical-document-summaries>.<leaf>.First().@operation = Nothing
        r.Run()
        Dim index = Path.Combine(r.Seq(0), "index.xml")
        ' Dropping the DOCTYPE line changes index.xml, so index-md5.txt is rewritten with the new
        ' MD5; otherwise a 16_01 entry would appear.
        File.WriteAllLines(index, File.ReadAllLines(index).Where(Function(l) Not l.StartsWith("<!DOCTYPE")))
        r.WriteFile(0, "index-md5.txt", Receipt.Md5Of(index))
        ' Only the two 全体 entries that a good receipt gives remain.
        Assert.Equal({"全体:19_01", "全体:04_03"}, Receipt.Found(r.Run(rewrite:=False)))
    End Sub

    <Fact>
    Public Sub LifecycleChecks()
        Dim r As New Receipt(3)
        Block(r, 2, "admin").@<info-type> = "x"
        Block(r, 0, "m1-13-05").Remove()
        ' A delete entry with an empty href and a modified property in the first sequence.
        Block(r, 0, "m1-13-03").Add(DocContent("", "delete", "old.pdf"))
        Block(r, 1, "m1-13-03").Add(DocContent("old.pdf", "new"))
        Block(r, 1, "admin").Remove()
        Dim deep = Block(r, 1, "m1-13-02")
        ' Each pass nests a new block inside the previous one, four levels under m1-13-02, which
        ' brings about the depth note checked at the end.
        For level = 1 To 4
            deep.Add(<u:content-block param=<%= "deep" & level %>/>)
            deep = deep.Elements().Last()
        Next
        Dim report = r.Run()
        Assert.Equal({"0000:08_09", "0001:14_08", "0001:08_01", "0001:08_03", "0001:08_04", "0001:10_01", "0002:08_02", "0002:08_03", "0002:08_04"},
                     Receipt.Found(report, "08_01", "08_02", "08_03", "08_04", "08_09", "10_01", "14_08").Distinct())
        Assert.Contains("※ jp-regional-index.xmlに6階層以上のcontent-block構造が存在します。", report)
    End Sub

    <Fact>
    Public Sub ModifiedFileChecks()
        Dim r As New Receipt(3)
        ' In 0001: a replace of 0000's a.pdf, an append to a file that does not exist, a modify
        ' with no modified property, and the same new href twice.
        Block(r, 1, "m1-13-02").Add(DocContent("a2.pdf", "replace", "../../../0000/m1/jp/a.pdf"),
                                    DocContent("x.pdf", "append", "../../../0000/m1/jp/zzz.pdf"),
                                    DocContent("y.pdf", "modify"),
                                    DocContent("c.pdf", "new"), DocContent("c.pdf", "new"))
        ' In 0002: a replace of 0001's c.pdf, a new entry pointing into 0001 twice, and a delete
        ' and an append that both name a2.pdf.
        Block(r, 2, "m1-13-02").Add(DocContent("c2.pdf", "replace", "../../../0001/m1/jp/c.pdf"),
                                    DocContent("../../../0001/m1/jp/c.pdf", "new"), DocContent("../../../0001/m1/jp/c.pdf", "new"),
                                    DocContent("a3.pdf", "delete", "../../../0001/m1/jp/a2.pdf"),
                                    DocContent("a4.pdf", "append", "../../../0001/m1/jp/a2.pdf"))
        Dim report = r.Run()
        Assert.Equal({"0001:09_01", "0001:09_02", "0001:09_03", "0002:09_04", "0002:09_03", "0002:09_05", "0002:09_01"}, Receipt.Found(report, "09_01", "09_02", "09_03", "09_04", "09_05"))
    End Sub

    <Fact>
    Public Sub PdfAnnotationCheck()
        Dim r As New Receipt()
        r.WriteFile(1, "m1/jp/a.pdf", Receipt.Pdf(True))
        Dim report = r.Run("0")
        ' With this run's argument, 19_01, which every other run reports, is absent, and only
        ' 0001's annotated PDF is reported.
        Assert.Equal({"0001:19_02"}, Receipt.Found(report, "19_01", "19_02"))
        Assert.EndsWith("MsgID:19_02,リーフPDFに注釈等が含まれています。,a.pdf", report.Single(Function(l) l.Contains("MsgID:19_02")))
    End Sub
End Class
