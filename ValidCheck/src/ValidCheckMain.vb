Option Strict Off
Option Explicit On
'ValidCheck起動モジュール
Module ValidCheckMain
    '引数(Command)：ユーザー|eCTD受付番号|受付番号フォルダ|レポートファイル|PDF注釈チェック(0:実施 1:未実施)
    Public Sub Main()
        ' Fields are split on "|": 0 user, 1 receipt number, 2 folder, 3 report path, 4 PDF
        ' annotation flag. OutputReport needs at least four fields and Validate needs five.
        Dim astrArg() As String = Split(Command(), "|")
        Dim clsLog As New Log

        ' Any exception from Validate becomes a fatal log entry, so execution still reaches the
        ' report below.
        Try
            Validate(astrArg, clsLog)
        Catch ex As Exception
            '想定外のエラー
            clsLog.SetLogContent(LOG_FATAL, ex.Message, "")
        End Try
        ' The report is written in every case, including after an early Exit Sub in Validate.
        clsLog.OutputReport(astrArg(3))
    End Sub

    Private Sub Validate(ByVal pastrArg() As String, ByVal pclsLog As Log)
        Dim objFs As New Scripting.FileSystemObject
        Dim strFolder As String = pastrArg(2)
        Dim colSeq As New Collection    'シーケンスフォルダ(0000から順に)
        Dim clsChk As New ChkXML
        Dim strErr As String
        Dim strRegional As String

        ' Counts up from 0000 until a number is missing. With 0000 and 0001 present and 0002
        ' absent, colSeq holds two paths. Folders after a gap are never seen.
        Do While objFs.FolderExists(strFolder & "\" & Format(colSeq.Count, "0000"))
            colSeq.Add(strFolder & "\" & Format(colSeq.Count, "0000"))
        Loop
        ' The latest sequence number is Count - 1, so with no sequence folders at all this is
        ' negative.
        pclsLog.SetBaseInfo(pastrArg(0), Format(Today, "yyyyMMdd"), pastrArg(1), Format(colSeq.Count - 1, "0000"))

        '19.PDF注釈チェック未実施
        If pastrArg(4) = "1" Then pclsLog.SetLogContent(LOG_WARNING_PDFANNOT, ERRMSG_19_01, "", LIFECYCLE_ALL)

        '1.構造チェック
        If CheckPathStruct(colSeq, pclsLog) <> 0 Then Exit Sub

        '2.パースチェック
        Dim strDTDFolder As String = GetIniFileData("DTD", "SystemDTDFolder")
        Dim strViewer As String = GetIniFileData("Viewer", "Path")
        ' ChkXML must be given the Log before any check runs, so that its entries land in the same
        ' report.
        clsChk.SetLog(pclsLog)
        For Each strSeq As String In colSeq
            ' Cleared before each check, so a message from the previous file cannot be logged for
            ' this one.
            strErr = ""
            ' The loop stops at the first file that fails. The reference and lifecycle checks
            ' below run only after every index.xml and regional index has parsed.
            If Not LogParseResult(clsChk.CheckBasic4Index(strFolder, strSeq & "\" & INDEX, strDTDFolder, strViewer, strErr), ERRMSG_02_01, ERRMSG_02_03, strErr, strSeq & "\" & INDEX, pclsLog) Then Exit Sub
            strErr = ""
            strRegional = strSeq & "\" & REGIONAL_PATH & "\" & JP_REGIONAL_INDEX
            If Not LogParseResult(clsChk.CheckBasic4Regional(strFolder, strRegional, strDTDFolder, strViewer, strErr), ERRMSG_02_02, ERRMSG_02_04, strErr, strRegional, pclsLog) Then Exit Sub
        Next

        '3～19.参照のチェック、ライフサイクルのチェック
        Dim colRegional As New Collection   '各シーケンスのjp-regional-index.xml
        ' Sequences are visited in ascending order. Because colRegional grows by one per pass,
        ' colRegional(1) is always sequence 0000's regional index and colRegional(Count) is the
        ' previous sequence's.
        For Each strSeq As String In colSeq
            strRegional = strSeq & "\" & REGIONAL_PATH & "\" & JP_REGIONAL_INDEX
            clsChk.CheckReference(strSeq & "\" & INDEX, XML_INDEX, pastrArg(4))
            clsChk.CheckReference(strRegional, XML_REGIONAL, pastrArg(4))
            clsChk.CheckActualFileName(strSeq)
            clsChk.CheckContentBlockLevel(strRegional)
            ' Only the first sequence gets the initial-submission checks; each later one is
            ' compared with the first and the previous regional index (Collection indexes start at
            ' 1).
            If colRegional.Count = 0 Then
                clsChk.CheckAdminNode(strRegional)
                clsChk.CheckM1_13NodeFirst(strRegional)
            Else
                clsChk.CheckContentBlock(strRegional, colRegional(1), colRegional(colRegional.Count))
                clsChk.CheckDeleteInfo(strRegional, colRegional(colRegional.Count))
            End If
            colRegional.Add(strRegional)
        Next
        ' Runs once, over the full ordered list of regional indexes.
        clsChk.CheckModifiedFile(colRegional)
        ' Unconditionally records ChkXML's longest path and its character length as an NG entry
        ' for all lifecycles.
        pclsLog.SetLogContent(LOG_NG, ERRMSG_04_03 & "," & clsChk.mstrMaxPath & "," & Len(clsChk.mstrMaxPath) & ERRMSG_04_MOJI, "", LIFECYCLE_ALL)
    End Sub

    '=============================================
    '構造チェック：構造定義ファイルに記載されたパスが各シーケンスフォルダにあるか
    '=============================================
    Private Function CheckPathStruct(ByVal pcolSeq As Collection, ByVal pclsLog As Log) As Short
        Dim objFs As New Scripting.FileSystemObject
        Dim colPath As New Collection
        Dim strPath As String

        ' Any failure to open or read the structure file is logged as a missing structure file,
        ' and the non-zero return ends Validate.
        Try
            Dim objStream As Scripting.TextStream = objFs.OpenTextFile(GetIniFileData("PathStruct", "FileName"))
            Do Until objStream.AtEndOfStream
                strPath = Trim(objStream.ReadLine())
                ' Blank lines and surrounding spaces are dropped; each remaining line is a path
                ' relative to a sequence folder.
                If strPath <> "" Then colPath.Add(strPath)
            Loop
            objStream.Close()
        Catch ex As Exception
            pclsLog.SetLogContent(LOG_ERROR, ERRMSG_01_NO_STRUCTFILE, "", LIFECYCLE_ALL)
            Return ERROR_NO_STRUCTFILE
        End Try

        ' Starts at 0 and becomes ERROR_NO_NESSFILE at the first missing path. The loops still
        ' finish, so every missing path in every sequence is logged.
        CheckPathStruct = 0
        For Each strSeq As String In pcolSeq
            For Each strPath In colPath
                ' A listed path passes if it names either a file or a folder.
                If Not (objFs.FileExists(strSeq & "\" & strPath) OrElse objFs.FolderExists(strSeq & "\" & strPath)) Then
                    pclsLog.SetLogContent(LOG_ERROR, ERRMSG_01_NUM & "," & HANDLE_ERROR & "," & ERRMSG_01_01 & "," & strPath, strSeq & "\" & strPath)
                    CheckPathStruct = ERROR_NO_NESSFILE
                End If
            Next
        Next
    End Function

    '=============================================
    'パースチェックの結果を記録(-1:申請データのDTD/XSD -3:審査当局のDTD/XSD -2:両方)
    '=============================================
    Private Function LogParseResult(ByVal plngRet As Integer, ByVal pstrMsgOwn As String, ByVal pstrMsgSys As String, ByVal pstrErr As String, ByVal pstrFileName As String, ByVal pclsLog As Log) As Boolean
        ' PARSE_SHINSEI_ERROR matches both Ifs, so both messages are logged with the same error
        ' text.
        If plngRet = PARSE_DTD_NG OrElse plngRet = PARSE_SHINSEI_ERROR Then pclsLog.SetLogContent(LOG_ERROR, pstrMsgOwn & "," & pstrErr, pstrFileName)
        If plngRet = PARSE_SYSTEM_ERROR OrElse plngRet = PARSE_SHINSEI_ERROR Then pclsLog.SetLogContent(LOG_ERROR, pstrMsgSys & "," & pstrErr, pstrFileName)
        ' Any code other than PARSE_OK returns False and stops the parse loop, including a code
        ' that neither If logged.
        Return plngRet = PARSE_OK
    End Function
End Module
