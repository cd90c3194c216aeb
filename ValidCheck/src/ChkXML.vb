Option Strict Off
Option Explicit On

Imports MSXML2
Imports System.Collections.Generic

Partial Friend Class ChkXML
    'クラス
    Public mclsExtFile As ExtFile
    ''' <summary>
    ''' Created in the constructor. CheckChecksum uses it to hash a file's contents, and the result
    ''' is compared with the checksum recorded in the XML.
    ''' </summary>
    Public mclsMD5 As MD5

    'モジュールレベル変数
    Private mclsLog As Log
    ''' <summary>
    ''' Holds the longest href seen by CheckFileNameLangth on this instance. It is replaced only by
    ''' a strictly longer string and is never reset in this class.
    ''' </summary>
    Public mstrMaxPath As String

    '定数
    Private Const LENGTH_PATHNAME As Short = 230		'ファイルパス名文字数
    ''' <summary>
    ''' Both limits are compared with "&gt;", so they are inclusive maxima. A whole href of 230
    ''' characters passes and 231 fails. A single "/"-separated segment of 64 characters passes and
    ''' 65 fails.
    ''' </summary>
    Private Const LENGTH_FILENAME As Short = 64		'ファイル名文字数

    '非公開データ型
    Private mobjHash_BackbornID As Scripting.Dictionary

    '変更点(id)が重複している場合を管理するためのディクショナリーオブジェクト
    Private mobjSameHref_Old As Scripting.Dictionary
    ''' <summary>
    ''' CheckModifiedFileInfo rotates these per call. New becomes Old, and a fresh dictionary
    ''' becomes New. During a call, Old therefore holds the paths that the previously checked file
    ''' referenced more than once.
    ''' </summary>
    Private mobjSameHref_New As Scripting.Dictionary

    'ログクラスの実体生成
    Private logClass As New Log
    'ロギング用変数
    Dim fName As String = "ValidCheck.ChkXML"
    Dim dName As String = "DA030"

    ''' <summary>
    ''' Both dictionaries must exist before the first CheckModifiedFileInfo call, because that call
    ''' copies mobjSameHref_New into mobjSameHref_Old and then queries it.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mclsExtFile = New ExtFile
        mclsMD5 = New MD5

        mobjHash_BackbornID = New Scripting.Dictionary
        mobjSameHref_Old = New Scripting.Dictionary
        mobjSameHref_New = New Scripting.Dictionary
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Terminate_Renamed()
        mclsExtFile = Nothing
        mclsMD5 = Nothing

        mobjHash_BackbornID = Nothing
        mobjSameHref_Old = Nothing
        mobjSameHref_New = Nothing
    End Sub
    ''' <summary>
    ''' mclsLog is assigned only here, and every check that writes a log entry goes through it.
    ''' SetLog must therefore be called before any such check.
    ''' </summary>
    Public Sub SetLog(ByRef pclsLog As Log)

        mclsLog = pclsLog

    End Sub
    '-----------------------------------------------------------------------------------
    '
    '機能： 基本検証-パース可否・DTDバージョンチェック
    '
    '-----------------------------------------------------------------------------------
    Public Function CheckBasic4Index(ByRef pstrTargetPath As String, ByRef pstrXMLFileName As String, ByRef pstrSysDTDFolder As String, ByRef pstrViewerFolder As String, ByRef pstrErrorMessage As String) As Integer
        '1-1-1.パース可否・DTDバージョンチェック
        '1-1-2.基本検証のチェック
        logClass.LogOutputMessage(fName, dName, "パース可否・DTDバージョンチェック - 開始")
        ' Loads the file twice with validation. The first load is at its own location. The second
        ' is after the DTD and the file are copied into a folder under pstrViewerFolder. The pair
        ' of load results selects the return code. A failed copy returns PARSE_DTD_NG immediately,
        ' without the second load.
        Dim lngRetCode As Integer = PARSE_OK

        'index.xmlをチェック
        Dim DOMDoc8_Index1, DOMDoc8_Index2 As MSXML2.DOMDocument60
        Dim boolDOMDoc1, boolDOMDoc2 As Boolean

        '指定XMLファイルを、MSXML2.DOMDocumentオブジェクトへ読込み
        DOMDoc8_Index1 = New MSXML2.DOMDocument60
        DOMDoc8_Index1.validateOnParse = True
        DOMDoc8_Index1.setProperty("ProhibitDTD", False)
        ' resolveExternals must be True here, otherwise validateOnParse could not read an external
        ' DTD during this load.
        DOMDoc8_Index1.resolveExternals = True
        If DOMDoc8_Index1.load(pstrXMLFileName) = False Then
            boolDOMDoc1 = False
        Else
            boolDOMDoc1 = True
        End If

        'Index.xmlの親フォルダにDTDをコピー
        Dim strSequenceForDTDCopy As String = Mid(pstrXMLFileName, Len(pstrTargetPath) + 2, 4) 'シーケンスフォルダ名(0000等)がセットされる
        ' Example: with target path C:\work\app and file C:\work\app\0000\index.xml, Mid starts at
        ' position 13 and takes "0000", and this line gives "app". The copy folder becomes
        ' viewer\app\0000. This assumes the file lies one four-character folder below the target
        ' path.
        Dim strIndexFolder As String = Mid(pstrTargetPath, InStrRev(pstrTargetPath, "\") + 1)    'フォルダ名がセットされる
        Dim strFolderForDTDCopy As String = pstrViewerFolder & "\" & strIndexFolder & "\" & strSequenceForDTDCopy

        ' Copy DTD (Windows 用)
        Try
            logClass.LogOutputMessage(fName, dName, "DTDをコピー：コピー元[" & pstrSysDTDFolder & "\ich-ectd-3-2.dtd] " & "コピー先[" & strFolderForDTDCopy & "\util\dtd]")
            ' An exception from either copy lands in the Catch below. The second load is then
            ' skipped and the result is PARSE_DTD_NG.
            mclsExtFile.CopyFile(pstrSysDTDFolder & "\ich-ectd-3-2.dtd", strFolderForDTDCopy & "\util\dtd")

            'index.xmlをコピー：コピー元 ⇒[チェック対象パス]、コピー先[実行ファイル配下\Viewer\フォルダ名]
            logClass.LogOutputMessage(fName, dName, "index.xmlをコピー：コピー元[" & pstrXMLFileName & "] " & "コピー先[" & strFolderForDTDCopy & "]")
            mclsExtFile.CopyFile(pstrXMLFileName, strFolderForDTDCopy)

        Catch ex As Exception
            logClass.LogOutputMessage(fName, dName, "「DTD」または「index.xml」のコピーに失敗")
            logClass.LogOutputMessage(fName, dName, ex.ToString)
            ' This is the same code returned later when only the load of the original file fails.
            lngRetCode = PARSE_DTD_NG
            Return lngRetCode
        End Try

        'XMLファイルを、MSXML2.DOMDocumentオブジェクトへ読込み
        DOMDoc8_Index2 = New MSXML2.DOMDocument60
        DOMDoc8_Index2.validateOnParse = True
        ' strIndexFolder is reused as the full path of the copied file: the copy folder plus the
        ' file name after the last backslash, for example viewer\app\0000\index.xml.
        strIndexFolder = strFolderForDTDCopy & "\" & Mid(pstrXMLFileName, InStrRev(pstrXMLFileName, "\") + 1)
        DOMDoc8_Index2.setProperty("ProhibitDTD", False)    '空DTD指定を有効
        DOMDoc8_Index2.resolveExternals = True
        If DOMDoc8_Index2.load(strIndexFolder) = False Then
            boolDOMDoc2 = False
        Else
            boolDOMDoc2 = True
        End If

        '正常に動いた場合の処理
        If boolDOMDoc1 = True And boolDOMDoc2 = True Then
            ' Mapping: both loads succeed gives PARSE_OK. Only the copy fails gives
            ' PARSE_SYSTEM_ERROR. Only the original fails gives PARSE_DTD_NG. Both fail gives
            ' PARSE_SHINSEI_ERROR. pstrErrorMessage is written only in the three failure cases.
            lngRetCode = PARSE_OK
        Else
            'DTDのロードが異常終了した場合
            If boolDOMDoc1 = True And boolDOMDoc2 = False Then
                lngRetCode = PARSE_SYSTEM_ERROR
                ' The reported parse error belongs to the failed load. In this branch that is the
                ' copy.
                pstrErrorMessage = GetErrorMessage(DOMDoc8_Index2.parseError)

            ElseIf boolDOMDoc1 = False And boolDOMDoc2 = True Then
                '指定XMLファイルの読込失敗
                lngRetCode = PARSE_DTD_NG
                pstrErrorMessage = GetErrorMessage(DOMDoc8_Index1.parseError)

            ElseIf boolDOMDoc1 = False And boolDOMDoc2 = False Then
                lngRetCode = PARSE_SHINSEI_ERROR
                ' When both fail, the original file's parse error is reported, not the copy's.
                pstrErrorMessage = GetErrorMessage(DOMDoc8_Index1.parseError)

            End If
        End If
        DOMDoc8_Index1 = Nothing
        DOMDoc8_Index2 = Nothing
        logClass.LogOutputMessage(fName, dName, "パース可否・DTDバージョンチェック - 終了")

        CheckBasic4Index = lngRetCode
    End Function
    '-----------------------------------------------------------------------------------
    '
    '機能： 基本検証-パース可否・DTDバージョンチェック
    '
    '-----------------------------------------------------------------------------------
    Public Function CheckBasic4Regional(ByRef pstrTargetPath As String, ByRef pstrXMLFileName As String, ByRef pstrSysDTDFolder As String, ByRef pstrViewerFolder As String, ByRef pstrErrorMessage As String) As Integer
        '1-1-1.パース可否・DTDバージョンチェック
        '1-1-2.基本検証のチェック
        Dim lngRetCode As Integer = PARSE_OK

        'index.xmlをチェック
        Dim DOMDoc8_Index1, DOMDoc8_Index2 As MSXML2.DOMDocument60
        Dim boolDOMDoc1, boolDOMDoc2 As Boolean

        '指定XMLファイルを、MSXML2.DOMDocumentオブジェクトへ読込み
        DOMDoc8_Index1 = New MSXML2.DOMDocument60
        ' Uses the same two-load scheme as CheckBasic4Index. Here two schema files are copied, and
        ' the document copy goes to m1\jp. The copies are not wrapped in Try here, so anything
        ' CopyFile raises reaches the caller.
        DOMDoc8_Index1.validateOnParse = True


        'ローカルスキーマ認識のためのオプション
        'http://msdn2.microsoft.com/ja-jp/library/ms763800(VS.85).aspx
        DOMDoc8_Index1.setProperty("ProhibitDTD", False)    '空DTD指定を有効
        DOMDoc8_Index1.resolveExternals = True

        If DOMDoc8_Index1.load(pstrXMLFileName) = False Then
            boolDOMDoc1 = False
        Else
            boolDOMDoc1 = True
        End If


        'Index.xmlの親フォルダにDTDをコピー
        Dim strSequenceForDTDCopy As String = Mid(pstrXMLFileName, Len(pstrTargetPath) + 2, 4) 'シーケンスフォルダ名(0000等)がセットされる
        ' The same derivation as in CheckBasic4Index. For C:\work\app and C:\work\app\0000\x.xml,
        ' the copy folder is viewer\app\0000.
        Dim strIndexFolder As String = Mid(pstrTargetPath, InStrRev(pstrTargetPath, "\") + 1)    'フォルダ名がセットされる
        Dim strFolderForDTDCopy As String = pstrViewerFolder & "\" & strIndexFolder & "\" & strSequenceForDTDCopy
        ' Copy DTD (Windows 用)
        mclsExtFile.CopyFile(pstrSysDTDFolder & "\jp-regional-1-0.xsd", strFolderForDTDCopy & "\util\dtd")
        ' The schemas go to util\dtd under the copy folder, while the document is copied two
        ' folders deeper, into m1\jp.
        mclsExtFile.CopyFile(pstrSysDTDFolder & "\xlink.xsd", strFolderForDTDCopy & "\util\dtd")


        'index.xmlをコピー：コピー元 ⇒[チェック対象パス]、コピー先[実行ファイル配下\Viewer\フォルダ名]
        mclsExtFile.CopyFile(pstrXMLFileName, strFolderForDTDCopy & "\m1\jp")


        'XMLファイルを、MSXML2.DOMDocumentオブジェクトへ読込み
        DOMDoc8_Index2 = New MSXML2.DOMDocument60
        DOMDoc8_Index2.validateOnParse = True
        ' Full path of the copied document inside m1\jp. The second load below validates this
        ' copy.
        strIndexFolder = strFolderForDTDCopy & "\m1\jp" & "\" & Mid(pstrXMLFileName, InStrRev(pstrXMLFileName, "\") + 1)


        DOMDoc8_Index2.setProperty("ProhibitDTD", False)    '空DTD指定を有効
        DOMDoc8_Index2.resolveExternals = True


        If DOMDoc8_Index2.load(strIndexFolder) = False Then
            boolDOMDoc2 = False
        Else
            boolDOMDoc2 = True
        End If


        '正常に動いた場合の処理
        If boolDOMDoc1 = True And boolDOMDoc2 = True Then
            lngRetCode = PARSE_OK
        Else
            'DTDのロードが異常終了した場合
            If boolDOMDoc1 = True And boolDOMDoc2 = False Then
                lngRetCode = PARSE_SYSTEM_ERROR
                ' The only branch that reports the copy's parse error. The other two failure
                ' branches report the original's.
                pstrErrorMessage = GetErrorMessage(DOMDoc8_Index2.parseError)
            ElseIf boolDOMDoc1 = False And boolDOMDoc2 = True Then
                '指定XMLファイルの読込失敗
                lngRetCode = PARSE_DTD_NG
                pstrErrorMessage = GetErrorMessage(DOMDoc8_Index1.parseError)

            ElseIf boolDOMDoc1 = False And boolDOMDoc2 = False Then
                lngRetCode = PARSE_SHINSEI_ERROR
                pstrErrorMessage = GetErrorMessage(DOMDoc8_Index1.parseError)
            End If
        End If

        DOMDoc8_Index1 = Nothing
        DOMDoc8_Index2 = Nothing

        CheckBasic4Regional = lngRetCode
    End Function
    '-----------------------------------------------------------------------------------
    '
    '機能： パースエラーの内容(理由・行・位置・ファイル)
    '
    '-----------------------------------------------------------------------------------
    Public Function GetErrorMessage(ByRef pobjParseError As MSXML2.IXMLDOMParseError) As String
        ' CR characters are removed and LF becomes a space, so a CRLF inside the reason becomes
        ' one space. A trailing line break disappears after Trim. The line, the column and the URL
        ' of the failing file are appended.
        Return Trim(Replace(Replace(pobjParseError.reason, vbCr, ""), vbLf, " ")) & " 行:" & pobjParseError.line & " 位置:" & pobjParseError.linepos & " ファイル:" & pobjParseError.url
    End Function
    '-----------------------------------------------------------------------------------
    '
    '機能： 相対パス(href・modified値)のフルパス("\"区切り、"."と".."を解決)
    '
    '-----------------------------------------------------------------------------------
    Public Function GetWellFormedPath(ByVal pstrFolder As String, ByVal pstrRelativePath As String) As String
        ' Example: folder C:\a\b with "../c/./d.xml". The joined path is split into C:, a, b, ..,
        ' c, ., d.xml. The ".." drops b, the "." is skipped, and the result is C:\a\c\d.xml. An
        ' empty relative path yields the folder itself, because the trailing empty segment is
        ' dropped.
        Dim lstPath As New List(Of String)

        ' The relative part is trimmed and "/" is turned into "\" before splitting, so mixed
        ' separators give the same result.
        For Each strName As String In Split(Replace(pstrFolder & "\" & Trim(pstrRelativePath), "/", "\"), "\")
            If strName = ".." Then
                ' ".." never removes the first segment, so a path cannot climb above its drive
                ' part. Extra ".." segments at that level are ignored.
                If lstPath.Count > 1 Then lstPath.RemoveAt(lstPath.Count - 1)
            ElseIf strName <> "." AndAlso (strName <> "" OrElse lstPath.Count = 0) Then
                ' Reached for normal names and for an empty first segment. Empty segments from
                ' doubled separators are dropped elsewhere, and so is a trailing separator.
                lstPath.Add(strName)
            End If
        Next
        Return Join(lstPath.ToArray(), "\")
    End Function
    '-----------------------------------------------------------------------------------
    '
    '機能：　ファイル名に使用できない文字がないか
    ' チェック内容        　　　　　　　　　　　　　検証項目番号・結果
    '[検証②] ファイル名の文字チェック          '      8,1)-8の前半
    '
    ' NG ファイル名に半角英数（小文字）等以外の文字が使われている
    '
    '-----------------------------------------------------------------------------------
    Private Function CheckFileName_Str(ByRef pstrFileName As String, ByRef pstrErr As String, ByRef pstrPathSeparator As String) As Boolean
        '8,1)-8の前半 (DTD運用担当検証時)
        'Viewer用のフォルダ名を半角英数（小文字）（a to z, 0 to 9）で付け、それ以外の文字列にはDTD検証は行わない
        Dim bolRet As Boolean = True    'NG のときFalse

        Dim lngCnt As Integer
        Dim strValue As String
        Dim strTmp As String = Trim(pstrFileName)

        ' Each character of the trimmed name is tested on its own against this bracket list. The
        ' given path separator is added to the list, so separators in the name are accepted.
        Dim strLikeCheck As String = "[a-z0-9-." & pstrPathSeparator & "]"
        pstrErr = ""
        ' An empty or blank name skips the loop and returns True with pstrErr empty.
        For lngCnt = 1 To Len(strTmp)
            strValue = Mid(strTmp, lngCnt, 1)
            ' Every failing character is appended, including repeats. For example, "aあbあ" gives
            ' pstrErr "ああ" and returns False.
            If Not strValue Like strLikeCheck Then
                '一文字でも該当条件と異なる場合（例：全角文字）、エラー
                pstrErr &= strValue 'チェック対象ファイル（全ファイル）中に記載されている、
                'NG　文字列の中に該当条件と異なる文字（数）値が一つでも含まれている場合
                'の、該当条件と異なる（数）値の文字列（一番小さい要素部分で可）を出力する
                bolRet = False
            End If
        Next
        Return bolRet
    End Function
    '-----------------------------------------------------------------------------------
    '
    '機能：　URLの文字数をチェック
    ' チェック内容        　　　　　　　　　　　　　検証項目番号・結果
    '[検証⑨] URLの文字数チェック           　        8,1)-8後半
    '
    ' NG（URL及び相対パスは以下の条件に該当する場合）
    '     ・ファイルパス名が長過ぎる(230 文字以上)
    '     ・ファイル名が長過ぎる( 64 文字以上)
    '
    '-----------------------------------------------------------------------------------
    Private Function CheckFileNameLangth(ByRef pstrFileName As String, ByRef plngErrorLength As Integer) As Integer
        '8,1)-8後半
        'URLは以下の条件に該当する場合
        '・ファイルパス名が長過ぎる(230 文字以上)場合：-2
        '・ファイル名が長過ぎる( 64 文字以上)場合：-1
        Dim lngRet As Integer

        '一番長いURLを格納
        If Len(pstrFileName) > Len(mstrMaxPath) Then mstrMaxPath = pstrFileName

        Dim aryPath(), strPath As String
        ' The whole-length test runs first. When it fails, segment lengths are not checked, so at
        ' most one error code comes back per href.
        If Len(pstrFileName) > LENGTH_PATHNAME Then
            lngRet = ERROR_LEN_PATH  'パス名(含ファイル名)長OVER
            plngErrorLength = Len(pstrFileName)
        Else
            Dim lngCnt As Integer
            ' Only "/" splits segments. A backslash-separated path counts as one segment here.
            aryPath = Split(pstrFileName, "/")
            For lngCnt = 0 To UBound(aryPath)
                strPath = aryPath(lngCnt)
                If Len(strPath) > LENGTH_FILENAME Then

                    lngRet = ERROR_LEN_FILEFOLDER  'ファイル名長OVER
                    plngErrorLength = Len(strPath)
                    ' Stops at the first segment that is too long. plngErrorLength receives that
                    ' segment's length.
                    GoTo CheckFileNameLangth_Exit
                End If
            Next

            lngRet = 0  'エラー無し
        End If
CheckFileNameLangth_Exit:
        Return lngRet
    End Function
    '-----------------------------------------------------------------------------------
    '
    '機能：　URLが相対パスかどうかを確認する
    '[検証③]参照しているURLに問題点はないか         '     8,2)-1
    '[検証①]変更点は適切に判断されているか           '    9,1),9,2),9,3)に該当するかどうかもフラグに含める
    '
    '-----------------------------------------------------------------------------------
    Private Function CheckFileName_Soutai(ByRef pstrFileName As String, ByRef plngKindOfXml As Integer) As Integer
        'プロトコル・サーバー名を含まない相対パス形式である場合、チェック
        '相対パス以外で記載されていればエラー（相対パス以外とは、
        '・絶対パス
        ' ・プロトコル・サーバー名を含むURL
        '）

        Dim lngRet As Integer
        ' -1 means acceptable and 0 means a problem. CheckReference logs ERRMSG_05_01 only when
        ' the result is 0.
        lngRet = -1
        Dim strFileName As String = Trim(pstrFileName)
        ' A ":/" starting at the second character matches a drive form such as "C:/x". A leading
        ' "/" matches a root-relative path. Both are checked on the trimmed name.
        If InStr(1, strFileName, ":/", CompareMethod.Text) = 2 Or InStr(1, strFileName, "/", CompareMethod.Text) = 1 Then
            '絶対パス（ドライブ指定）または 絶対パス（先頭 / のみ） のとき
            'ファイル間の参照の場合
            lngRet = 0
        Else
            ' Index files also reject hrefs that begin with "../../". Other files reject only
            ' those that begin with "../../../../". For example, "../../m1/a.pdf" returns 0 for an
            ' index file and -1 otherwise.
            If plngKindOfXml = XML_INDEX Then
                If InStr(1, strFileName, "../../", CompareMethod.Text) = 1 Then
                    '相対パスのとき
                    'm1/$XX/$XX/ファイル間の参照の場合
                    lngRet = 0
                Else
                    '9,3)にあたる場合
                End If
            Else
                If InStr(1, strFileName, "../../../../", CompareMethod.Text) = 1 Then
                    '相対パスのとき
                    'm1/$XX/$XX/ファイル間の参照の場合
                    lngRet = 0
                Else
                    '9,3)にあたる場合
                End If
            End If
        End If
        CheckFileName_Soutai = lngRet
    End Function
    '-----------------------------------------------------------------------------------
    '
    '機能：　ファイルの存在の有無
    '[検証③]参照しているURLに問題点はないか         '     8,2)-1
    '[検証①]変更点は適切に判断されているか           '    9,1),9,2),9,3)に該当するかどうかもフラグに含める
    '
    '-----------------------------------------------------------------------------------
    Private Function CheckFileExists(ByRef pstrPath As String, ByRef pstrFileName As String) As Boolean
        '各参照XML及びリソースの存在チェック
        'XLink（href属性）で参照されている
        ' ・各参照XML（index.xml及びcontents.xml等の参照XML）
        ' ・各リソースファイル（画像ファイル、PDFファイル、MPEGファイル等）
        'が実際に存在しているかをチェック

        Dim strNewPathName As String

        ' Example: "C:\seq\0000" with "m1/a.pdf" becomes "C:\seq\0000\m1\a.pdf". All "/"
        ' characters are turned into "\".
        strNewPathName = Replace(pstrPath & "/" & pstrFileName, "/", "\")

        'ファイル名の末尾が「.」の場合は、NG
        If Right(strNewPathName, 1) = "." Then
            ' A name ending in "." is rejected before the file system is asked.
            CheckFileExists = False
            Exit Function
        End If

        CheckFileExists = mclsExtFile.CheckFileExists(strNewPathName)

    End Function
    '-----------------------------------------------------------------------------------
    '
    '機能：　ファイルのサイズチェック
    ' チェック内容        　　　　　　　　　　　　　　　検証項目番号
    '[検証⑨] ファイルサイズチェック                  　サーバー運用分担検証
    '
    '-----------------------------------------------------------------------------------
    Private Function CheckFileSize(ByRef pstrPath As String, ByRef pstrFileName As String) As Boolean
        'ファイルサイズチェック
        'ファイルが登録数超過を超える大きさの場合NGとする。
        Dim strNewPathName As String

        ' Builds the full path the same way as CheckFileExists.
        strNewPathName = Replace(pstrPath & "/" & pstrFileName, "/", "\")

        CheckFileSize = mclsExtFile.CheckFileSize(strNewPathName)

    End Function
    '-----------------------------------------------------------------------------------
    '
    '機能：　チェックサムをチェック
    '
    '-----------------------------------------------------------------------------------
    Private Function CheckChecksum(ByRef pstrPath As String, ByRef pstrFileName As String, ByRef pstrChecksum As String, ByRef pstrFileChecksum As String) As Boolean
        'チェックサムをチェック
        '<md5></md5>タグに記載されているチェックサムを計算した値と比較して異なればNG
        Dim strNewPathName As String

        '実際のファイルからチェックサムを計算
        strNewPathName = Replace(pstrPath & "/" & pstrFileName, "/", "\")

        ' pstrFileChecksum is ByRef, so the caller can log the computed value next to the recorded
        ' one.
        pstrFileChecksum = mclsMD5.DigestFileToHexStr(strNewPathName)

        ' The comparison ignores case, so upper-case and lower-case hex digits compare equal.
        If StrComp(pstrFileChecksum, pstrChecksum, CompareMethod.Text) <> 0 Then
            CheckChecksum = False
            Exit Function
        End If

        CheckChecksum = True
    End Function
    '-----------------------------------------------------------------------------------
    '
    '機能：　参照(index.xmlのleaf・jp-regional-index.xmlのdoc-contentのxlink:href)をチェック
    '        削除情報はファイルを指さないため、ファイルのチェックは行わない
    '        pstrPdfCheck "0"：PDF注釈チェックを実施
    '
    '-----------------------------------------------------------------------------------
    Public Function CheckReference(ByRef pstrXMLFileName As String, ByVal plngKindOfXml As Integer, ByRef pstrPdfCheck As String) As Boolean
        ' Runs the per-reference checks on every entry that points at a file: characters, lengths,
        ' relative form, existence, size, PDF annotations and checksum. For index files, the
        ' file's own checksum is then checked. Each problem is logged and turns the result False.
        Dim objDoc As New MSXML2.DOMDocument60
        ' The folder is everything before the last backslash of the XML file name, so the name
        ' must contain one. Relative hrefs are resolved from this folder.
        Dim strFolder As String = Left(pstrXMLFileName, InStrRev(pstrXMLFileName, "\") - 1)
        Dim strHref As String
        Dim strErr As String = ""
        Dim strFileSum As String = ""
        Dim lngLength As Integer
        Dim blnDelete As Boolean

        objDoc.setProperty("ProhibitDTD", False)
        objDoc.resolveExternals = False
        objDoc.setProperty("SelectionNamespaces", "xmlns:u='universal' xmlns:xlink='http://www.w3.org/1999/xlink'")
        ' A file that fails to load returns False with no log entry.
        If Not objDoc.load(pstrXMLFileName) Then Exit Function
        CheckReference = True

        ' Index files are scanned for the leaf node path. Other files are scanned for the
        ' doc-content node path.
        For Each objNode As Object In objDoc.selectNodes(If(plngKindOfXml = XML_INDEX, "//" & POS_NODE_LEAF, "//" & POS_NODE_DOC_CONTENT))
            If plngKindOfXml = XML_INDEX Then
                '14.削除情報にリンク先が記載されている
                If Not CheckDeleteFile(objNode) Then SetReferenceLog(LOG_NG_ENTATTR, ERRMSG_14_01 & "," & objNode.getAttribute(POS_ATTR_HREF), pstrXMLFileName, CheckReference)
                ' In index files, deletion is read from the operation attribute. In other files it
                ' is read from the operation property element.
                blnDelete = Trim(objNode.getAttribute(POS_ATTR_OPE) & "") = POS_ATTRVAL_DELETE
            Else
                blnDelete = objNode.selectSingleNode(POS_NODE_POPERTY_OPE) IsNot Nothing AndAlso objNode.selectSingleNode(POS_NODE_POPERTY_OPE).text = POS_ATTRVAL_DELETE
            End If
            ' Deleted entries and entries without an href skip every file check. For index files,
            ' the check for a delete entry that carries an href has already run above.
            If blnDelete OrElse IsDBNull(objNode.getAttribute(POS_ATTR_HREF)) Then Continue For
            strHref = Trim(objNode.getAttribute(POS_ATTR_HREF))

            '3.ファイル名の文字
            If Not CheckFileName_Str(strHref, strErr, "/") Then SetReferenceLog(LOG_NG_FILENAME, ERRMSG_03_01 & "," & strHref & "," & strErr, pstrXMLFileName, CheckReference)
            '4.ファイル名・パスの長さ
            Select Case CheckFileNameLangth(strHref, lngLength)
                Case ERROR_LEN_FILEFOLDER
                    SetReferenceLog(LOG_NG_FILENAME, ERRMSG_04_01 & "," & strHref & "," & lngLength, pstrXMLFileName, CheckReference)
                Case ERROR_LEN_PATH
                    SetReferenceLog(LOG_NG_FILENAME, ERRMSG_04_02 & "," & strHref & "," & lngLength, pstrXMLFileName, CheckReference)
            End Select
            '5.相対パス
            If CheckFileName_Soutai(strHref, plngKindOfXml) = 0 Then SetReferenceLog(LOG_NG_HREFFILE, ERRMSG_05_01 & "," & strHref, pstrXMLFileName, CheckReference)
            '6.存在
            If Not CheckFileExists(strFolder, strHref) Then
                ' A missing file skips the size, PDF and checksum checks for that entry.
                SetReferenceLog(LOG_NG_FILEEXISTS, If(plngKindOfXml = XML_INDEX, ERRMSG_06_01, ERRMSG_06_02) & "," & strHref, pstrXMLFileName, CheckReference)
                Continue For
            End If
            '7.容量
            If Not CheckFileSize(strFolder, strHref) Then SetReferenceLog(LOG_NG_FILESIZE, ERRMSG_07_01 & "," & strHref, pstrXMLFileName, CheckReference)
            '19.PDF注釈
            If pstrPdfCheck = "0" AndAlso LCase(Right(strHref, 4)) = ".pdf" AndAlso Not CheckPdfAnnot(strFolder & "\" & strHref) Then SetReferenceLog(LOG_WARNING_PDFANNOT, ERRMSG_19_02 & "," & strHref, pstrXMLFileName, CheckReference)
            '16.checksum
            If plngKindOfXml = XML_INDEX AndAlso objNode.getAttribute(POS_ATTR_CSUMTYPE) & "" = VAL_MD5 Then
                ' The checksum is checked only for index leaves whose checksum type equals
                ' VAL_MD5. A missing checksum attribute compares as an empty string.
                If Not CheckChecksum(strFolder, strHref, objNode.getAttribute(POS_ATTR_CSUM) & "", strFileSum) Then SetReferenceLog(LOG_NG_CHECKSUM, ERRMSG_16_01 & "," & strHref & "," & objNode.getAttribute(POS_ATTR_CSUM) & "," & strFileSum, pstrXMLFileName, CheckReference)
            End If
        Next

        '16.index.xmlとindex-md5.txtのchecksum
        If plngKindOfXml = XML_INDEX Then
            ' OpenTextFile raises an error when the file is missing, so an index folder without
            ' this file ends the check with an exception.
            Dim objStream As Scripting.TextStream = New Scripting.FileSystemObject().OpenTextFile(strFolder & "\" & INDEX_MD5)
            ' Only the first line is used, after trimming.
            Dim strSum As String = Trim(objStream.ReadLine())
            objStream.Close()
            If Not CheckChecksum(strFolder, INDEX, strSum, strFileSum) Then SetReferenceLog(LOG_NG_CHECKSUM, ERRMSG_16_01 & "," & INDEX & "," & strSum & "," & strFileSum, pstrXMLFileName, CheckReference)
        End If
    End Function
    '-----------------------------------------------------------------------------------
    '
    '機能：　PDFに注釈がないか(Acrobatで開いて各ページの注釈数を数える)
    '
    '-----------------------------------------------------------------------------------
    Private Function CheckPdfAnnot(ByRef pstrPath As String) As Boolean
        ' Each call creates its own automation object.
        Dim objPDDoc As Object = CreateObject("AcroExch.PDDoc")
        Dim lngPage As Integer

        ' If the PDF cannot be opened, the result stays True and no annotation problem is
        ' reported.
        CheckPdfAnnot = True
        If objPDDoc.Open(Replace(pstrPath, "/", "\")) Then
            For lngPage = 0 To objPDDoc.GetNumPages() - 1
                ' Pages are numbered from zero. Any page with annotations makes the result False,
                ' but the loop still visits every page.
                If objPDDoc.AcquirePage(lngPage).GetNumAnnots() <> 0 Then CheckPdfAnnot = False
            Next
            objPDDoc.Close()
        End If
    End Function
    ''' <summary>
    ''' pblnRet is ByRef. CheckReference passes its own return variable, so every logged entry, the
    ''' PDF warning included, makes CheckReference return False.
    ''' </summary>
    Private Sub SetReferenceLog(ByVal plngKindOfLog As Integer, ByVal pstrLogContent As String, ByRef pstrXMLFileName As String, ByRef pblnRet As Boolean)
        mclsLog.SetLogContent(plngKindOfLog, pstrLogContent, pstrXMLFileName)
        pblnRet = False
    End Sub
    '-----------------------------------------------------------------------------------
    '
    '機能：　シーケンスフォルダ配下の実際のフォルダ名・ファイル名の文字をチェック
    '
    '-----------------------------------------------------------------------------------
    Public Function CheckActualFileName(ByRef pstrSequenceFolder As String) As Boolean
        Dim strLocal As String = ExtFile.LocalPath(pstrSequenceFolder)
        Dim strPath As String
        Dim strErr As String = ""
        ' Collects every file and folder at any depth below the sequence folder.
        Dim astrEntry() As String = IO.Directory.GetFileSystemEntries(strLocal, "*", IO.SearchOption.AllDirectories)

        CheckActualFileName = True
        ' Sorting makes the log order independent of the order in which the file system enumerates
        ' entries.
        Array.Sort(astrEntry)
        For Each strEntry As String In astrEntry
            ' Drops the root and one separator. For example, root D:\seq and entry D:\seq\m1\a.pdf
            ' give "m1\a.pdf".
            strPath = Replace(Mid(strEntry, Len(strLocal) + 2), IO.Path.DirectorySeparatorChar, "\")
            ' "\" is passed as the allowed separator, so nested relative paths are judged only on
            ' their name characters.
            If Not CheckFileName_Str(strPath, strErr, "\") Then
                mclsLog.SetLogContent(LOG_NG_FILENAME, ERRMSG_03_02 & "," & strPath & "," & strErr, pstrSequenceFolder & "\" & strPath)
                CheckActualFileName = False
            End If
        Next
    End Function
    '-----------------------------------------------------------------------------------
    '
    '機能：　content-blockの階層が呼び出し元のチェックできる深さに達しているか
    '
    '-----------------------------------------------------------------------------------
    Public Function CheckContentBlockLevel(ByRef pstrXMLFileName As String) As Boolean
        Dim objDoc As New MSXML2.DOMDocument60

        CheckContentBlockLevel = True
        objDoc.setProperty("ProhibitDTD", False)
        objDoc.resolveExternals = False
        objDoc.setProperty("SelectionNamespaces", "xmlns:u='universal' xmlns:xlink='http://www.w3.org/1999/xlink'")
        ' AndAlso means the query runs only after a successful load. A file that fails to load
        ' returns True.
        If objDoc.load(pstrXMLFileName) AndAlso objDoc.selectNodes(POS_NODE_CONTBLOCK_LEVELCHECK).length <> 0 Then
            mclsLog.SetLogContent(LOG_WARNING_CONTBLK, ERRMSG_14_08, pstrXMLFileName)
            ' Besides the warning entry, a flag is set on the log object.
            mclsLog.SetContentBlockReportMessage(True)
            CheckContentBlockLevel = False
        End If
    End Function

    ''' <summary>
    ''' Requires an admin block in the target. The target's admin blocks are compared with the first
    ''' file's, and the target's m1 block with both the first and the earlier file. The m1-13
    ''' sub-blocks are also checked. Any missing file, failed load or missing m1 block returns False
    ''' early, before the later checks run.
    ''' </summary>
    Public Function CheckContentBlock(ByRef pstrTargetXMLFileName As String, ByRef pstrFirstXMLFileName As String, ByRef pstrBeforXMLFileName As String) As Boolean
        '<content-block param="admin"> <content-block param="m1">の各タグの有無チェック。
        '【第１部】XML インスタンスにおいて管理情報部の記載（要素）が不足している   ⇒  ”8,1)-3,NG,”
        '【第１部】XML インスタンスにおいて管理情報部が変更されている ⇒  ” 8,1)-3,ワーニング, ”

        'adminメタ情報存在チェック
        'm1メタ情報存在チェック
        '戻り値：OK ='True　 NG = 'False

        Dim bolRet_AdminSame, bolRet_M1_First, bolRet_M1_Befr As Boolean
        ' Stays False unless all four checks below pass.
        CheckContentBlock = False
        If Len(pstrTargetXMLFileName) = 0 Then
            Exit Function
        End If
        If Len(pstrFirstXMLFileName) = 0 Then
            ' An empty first-file name returns False without loading or logging anything.
            GoTo CheckContentBlock_Exit
        End If

        '初回XMLの部分を読み込む
        Dim DOMDoc8_First As MSXML2.DOMDocument60
        DOMDoc8_First = New MSXML2.DOMDocument60
        DOMDoc8_First.setProperty("ProhibitDTD", False)    '空DTD指定を有効
        ' Unlike most loads in this class, external resources are resolved here.
        DOMDoc8_First.resolveExternals = True

        '名前空間のエイリアスを設定
        DOMDoc8_First.setProperty("SelectionNamespaces", "xmlns:u='universal' xmlns:xlink='http://www.w3.org/1999/xlink'")

        If Not DOMDoc8_First.load(pstrFirstXMLFileName) Then
            GoTo CheckContentBlock_Exit
        End If

        '今回XMLの部分を読み込む
        Dim DOMDoc8_Targt As MSXML2.DOMDocument60

        DOMDoc8_Targt = New MSXML2.DOMDocument60
        DOMDoc8_Targt.setProperty("ProhibitDTD", False)    '空DTD指定を有効
        DOMDoc8_Targt.resolveExternals = True

        '名前空間のエイリアスを設定
        DOMDoc8_Targt.setProperty("SelectionNamespaces", "xmlns:u='universal' xmlns:xlink='http://www.w3.org/1999/xlink'")
        If Not DOMDoc8_Targt.load(pstrTargetXMLFileName) Then
            Exit Function
        End If

        Dim objNodes_Targt, objNodes_First As MSXML2.IXMLDOMNodeList
        Dim objNode_Befr, objNode_First, objNode_Targt As MSXML2.IXMLDOMNode
        Dim DOMDoc8_befr As MSXML2.DOMDocument60

        '今回XMLにadminノードがあるか？　（存在しない場合、エラー）
        If DOMDoc8_Targt.selectNodes("//u:document/u:content-block[@param='admin']").length = 0 Then
            Dim strWork As String = "8,1)-3,NG,MsgID:08_01,第１部 XML インスタンスにおいて管理情報部の記載（要素）が不足しています。," & pstrTargetXMLFileName
            ' A missing admin block leaves bolRet_AdminSame False, so the method can no longer
            ' return True.
            mclsLog.SetLogContent(LogKind.ChkXML_Soutai, strWork, pstrTargetXMLFileName)
        Else
            'adminノードを取得
            objNodes_Targt = DOMDoc8_Targt.selectNodes("//u:document/u:content-block[@param='admin']")

            '初回XMLにのadminノードがあるか？　　（存在しない場合、比較不能）
            If DOMDoc8_First.selectNodes("//u:document/u:content-block[@param='admin']").length = 0 Then

            Else
                objNodes_First = DOMDoc8_First.selectNodes("//u:document/u:content-block[@param='admin']")

                ' Performs a positional, recursive comparison of the admin subtrees of the target
                ' and first files. Level 0 is the starting depth.
                bolRet_AdminSame = CheckAllNode(objNodes_Targt, objNodes_First, 0)
                If bolRet_AdminSame = False Then
                    Dim strWork As String = "8,1)-3,ワーニング,MsgID:08_02,第１部 XML インスタンスにおいて管理情報部が変更されています。," & pstrTargetXMLFileName
                    mclsLog.SetLogContent(LogKind.ChkXML_Warning, strWork, pstrTargetXMLFileName)
                End If
            End If
        End If

        'Targetの当該ファイルにm1部があるか
        If DOMDoc8_Targt.selectNodes("//u:document/u:content-block[@param='m1']").length = 0 Then
            Exit Function
        End If
        objNode_Targt = DOMDoc8_Targt.selectSingleNode("//u:document/u:content-block[@param='m1']")

        'First側にm1部があるか
        If DOMDoc8_First.selectNodes("//u:document/u:content-block[@param='m1']").length = 0 Then
            Exit Function
        End If
        objNode_First = DOMDoc8_First.selectSingleNode("//u:document/u:content-block[@param='m1']")


        '前回XMLの部分を読み込む
        DOMDoc8_befr = New MSXML2.DOMDocument60
        DOMDoc8_befr.setProperty("ProhibitDTD", False)    '空DTD指定を有効
        DOMDoc8_befr.resolveExternals = True

        '名前空間のエイリアスを設定
        DOMDoc8_befr.setProperty("SelectionNamespaces", "xmlns:u='universal' xmlns:xlink='http://www.w3.org/1999/xlink'")


        '前回XMLの読込に失敗した場合、処理を終了する。
        If Not DOMDoc8_befr.load(pstrBeforXMLFileName) Then
            ' A failed load, including one from an empty earlier-file name, returns False after
            ' the admin checks have already logged.
            Exit Function
        End If

        'Befr側にm1部があるか
        If DOMDoc8_befr.selectNodes("//u:document/u:content-block[@param='m1']").length = 0 Then
            Exit Function
        End If
        objNode_Befr = DOMDoc8_befr.selectSingleNode("//u:document/u:content-block[@param='m1']")

        '①m1ノードのチェック
        '　自身と上一つのすべてのノードまで順に比較し、
        bolRet_M1_First = CheckM1Node_FirstXML(objNode_Targt, objNode_First, pstrTargetXMLFileName)
        ' All three m1 checks always run once this point is reached, so each one logs its own
        ' differences.
        bolRet_M1_Befr = CheckM1Node_BeforXML(objNode_Targt, objNode_Befr, pstrTargetXMLFileName, pstrBeforXMLFileName)


        'm1_13
        Dim Result As Boolean
        ' The XPaths in CheckM1_13Node start with "//", so it searches the whole target document,
        ' not only this node.
        Result = CheckM1_13Node(objNode_Targt, pstrTargetXMLFileName)

        ' The And operators do not short-circuit, but every operand is already computed here.
        If bolRet_AdminSame And bolRet_M1_First And bolRet_M1_Befr And Result Then
            CheckContentBlock = True
        End If


CheckContentBlock_Exit:

        Exit Function
    End Function
    ''' <summary>
    ''' Unlike CheckContentBlock, this only tests that an admin block is present in the target. A
    ''' failed load returns False with no log entry.
    ''' </summary>
    Public Function CheckAdminNode(ByRef pstrTargetXMLFileName As String) As Boolean
        'adminノードの存在チェック
        'ADMINノードが初回・前回・今回XML内に存在するかをチェック
        Dim bolRet As Boolean
        bolRet = False
        Dim DOMDoc8_Targt As MSXML2.DOMDocument60
        DOMDoc8_Targt = New MSXML2.DOMDocument60
        DOMDoc8_Targt.setProperty("ProhibitDTD", False)
        DOMDoc8_Targt.resolveExternals = True
        DOMDoc8_Targt.setProperty("SelectionNamespaces", "xmlns:u='universal' xmlns:xlink='http://www.w3.org/1999/xlink'")
        If Not DOMDoc8_Targt.load(pstrTargetXMLFileName) Then
            GoTo CheckAdminNode_Exit
        End If

        If DOMDoc8_Targt.selectNodes("//u:document/u:content-block[@param='admin']").length = 0 Then
            Dim strWork As String = "8,1)-3,NG,MsgID:08_01,第１部 XML インスタンスにおいて管理情報部の記載（要素）が不足しています。," & pstrTargetXMLFileName
            mclsLog.SetLogContent(LogKind.ChkXML_Soutai, strWork, pstrTargetXMLFileName)
            bolRet = False
        Else
            bolRet = True
        End If

        DOMDoc8_Targt = Nothing
CheckAdminNode_Exit:

        CheckAdminNode = bolRet
    End Function
    ''' <summary>
    ''' Compares two node lists position by position. Elements must match in name, and in attribute
    ''' names and values in order. Text nodes must match in value. Children are compared
    ''' recursively. It returns False at the first difference and does not log.
    ''' </summary>
    Private Function CheckAllNode(ByRef pobjNodes As MSXML2.IXMLDOMNodeList, ByRef pobjNodes_First As MSXML2.IXMLDOMNodeList, ByVal plngLevel As Integer) As Boolean
        'すべてのノードを比較
        '戻り値：OK ='True　 NG = 'False
        CheckAllNode = True

        Dim objObj1 As MSXML2.IXMLDOMNode
        Dim objObj1_First As MSXML2.IXMLDOMNode
        Dim objAttributes, objAttirbute_First, objAttributes_First As Object

        ' The depth is only incremented and passed to the recursive calls. Nothing else reads it.
        plngLevel = plngLevel + 1

        For Each objObj1 In pobjNodes


            '比較元のNodeに対して、同位Nodeがあるか？
            objObj1_First = pobjNodes_First.nextNode()

            ' The target has more sibling nodes than the first file.
            If objObj1_First Is Nothing Then
                CheckAllNode = False
                GoTo CheckAllNode_Exit
            End If

            ' Only text and element nodes get a value or name comparison. Other node types are
            ' paired by position, and only their children are compared.
            If objObj1.nodeType = MSXML2.DOMNodeType.NODE_TEXT Then

                '変更点
                If objObj1.nodeValue <> objObj1_First.nodeValue Then
                    CheckAllNode = False
                    GoTo CheckAllNode_Exit
                End If

            ElseIf objObj1.nodeType = MSXML2.DOMNodeType.NODE_ELEMENT Then
                If objObj1.nodeName <> objObj1_First.nodeName Then
                    CheckAllNode = False
                    GoTo CheckAllNode_Exit
                End If
                ' The attributes of the target node and the first-file node are fetched here.
                objAttributes = objObj1.attributes
                objAttributes_First = objObj1_First.attributes
                If Not objAttributes Is Nothing Then
                    ' Despite its name, the loop variable walks the target's attributes.
                    ' Attributes are paired by position, so the same attributes in a different
                    ' order count as a difference.
                    For Each objAttirbute_First In objAttributes
                        Dim objAttirbute_targt As Object = objAttributes_First.nextNode()
                        If objAttirbute_targt Is Nothing Then
                            CheckAllNode = False
                            GoTo CheckAllNode_Exit
                        End If

                        If objAttirbute_First.nodeType = MSXML2.tagDOMNodeType.NODE_ATTRIBUTE Then
                            If objAttirbute_First.nodeName <> objAttirbute_targt.nodeName Then
                                CheckAllNode = False
                                GoTo CheckAllNode_Exit
                            End If
                            If objAttirbute_First.nodeValue <> objAttirbute_targt.nodeValue Then
                                CheckAllNode = False
                                GoTo CheckAllNode_Exit
                            End If
                        End If
                    Next
                    ' The first-file element has more attributes than the target.
                    If objAttributes_First.nextNode() Is Nothing = False Then
                        CheckAllNode = False
                        GoTo CheckAllNode_Exit
                    End If
                End If

            End If

            ' The recursive result overwrites the return value, and the check after the If then
            ' leaves on False. If the target has children and the first-file node has none, the
            ' recursion finds no partner and returns False.
            If objObj1.hasChildNodes Then
                '子Nodeが存在する場合、子を再帰的にチェック
                CheckAllNode = CheckAllNode(objObj1.childNodes, objObj1_First.childNodes, plngLevel)
            Else
                '比較元Nodeの子がない場合、比較Nodeの子があればFalse
                If objObj1_First.hasChildNodes Then
                    '子Nodeが存在しない場合、false
                    CheckAllNode = False
                    GoTo CheckAllNode_Exit
                Else

                End If
            End If

            If CheckAllNode = False Then GoTo CheckAllNode_Exit

        Next

        '比較Nodeが多い場合（同位Nodeが多い）　・・・前回XMLのの同位Nodeが多い場合
        If pobjNodes_First.nextNode() Is Nothing = False Then
            ' The first file has more siblings than the target.
            CheckAllNode = False
        Else

        End If

CheckAllNode_Exit:

        Exit Function
    End Function

    ''' <summary>
    ''' Compares the target file's m1 content-blocks with the first file's. The counts are compared
    ''' first, then the param values in document order. Leftover target blocks are reported at the
    ''' end. Every difference is logged, and the result is False if any is found.
    ''' </summary>
    Private Function CheckM1Node_FirstXML(ByRef pobjNodeM1_Target As MSXML2.IXMLDOMNode, _
                                        ByRef pobjNodeM1_First As MSXML2.IXMLDOMNode, _
                                        ByRef pstrTargetXMLFileName As String) As Boolean

        '①m1ノードのチェック
        '　自身と上一つのすべてのノードまで順に比較し、
        '　比較して後続に記述が増減されている場合は、ERROR
        '　content-blockのparam属性の素さが順番が異なっていれば、異なっていると
        '　同じであればスルーで次の比較へ
        'エラー ＝ bolRet = False
        '今回XMLのノードを一個ずつ取りながら、初回XMLと比較する
        CheckM1Node_FirstXML = True
        '今回XMLのcontent-blockノードのリストオブジェクトを作成
        '今回XMLの該当ノードから子のcontent-blockを取得する
        Dim objNodes_Targt As MSXML2.IXMLDOMNodeList
        ' Selects every content-block at any depth below m1, in document order.
        objNodes_Targt = pobjNodeM1_Target.selectNodes(".//u:content-block")

        '初回XMLのcontent-blockノードのリストオブジェクトを作成
        '初回XMLの該当ノードから子のcontent-blockを取得する
        Dim objNodes_First As MSXML2.IXMLDOMNodeList
        objNodes_First = pobjNodeM1_First.selectNodes(".//u:content-block")

        ' A count mismatch is logged once, and the positional comparison still runs after it.
        If objNodes_Targt.length <> objNodes_First.length Then
            ' ⇒  “8,1)-4,NG,要素数を数え、初回XMLの数に異なりが発生している”
            CheckM1Node_FirstXML = False
            Dim strWork As String = "8,1)-4,NG,MsgID:08_03,第１部 XML インスタンスにおいて content-block要素に増減がありました。" & objNodes_First.length & "要素から" & objNodes_Targt.length & "要素になりました。"
            mclsLog.SetLogContent(LogKind.ChkXML_Soutai, strWork, pstrTargetXMLFileName)

        End If

        '初回XMLのノードを　一個ずつ取る
        Dim objObj, objObj1_First As Object
        Dim strParam_Targt, strParam As String
        ' Blocks are paired by position, so one insertion shifts every later pair. Example: first
        ' [A, B] and target [A, X, B]. The count mismatch is logged, then B against X logs X, and
        ' the trailing loop logs B.
        For Each objObj1_First In objNodes_First
            '初回XMLのParam属性値を保存
            If IsDBNull(objObj1_First.getAttribute("param")) = False Then
                strParam = Trim(objObj1_First.getAttribute("param"))
            Else
                strParam = ""
            End If

            '今回XMLの該当ノードを取得
            '今回XMLのノードの現在ポジションを１つ進める
            objObj = objNodes_Targt.nextNode

            '増減検出時点でExit。
            If objObj Is Nothing Then
                ' The target ran out of blocks. The first file's param is logged, and the
                ' remaining first-file blocks are not examined.
                CheckM1Node_FirstXML = False
                Dim strWork As String = "8,1)-9,NG,MsgID:08_04,第１部 XML インスタンスにおいて content-block要素のparam属性値が変更されています。,param='" & strParam & "'"
                mclsLog.SetLogContent(LogKind.ChkXML_Soutai, strWork, pstrTargetXMLFileName)
                'MsgID:08_04
                Exit For
            End If

            If IsDBNull(objObj.getAttribute("param")) = False Then
                strParam_Targt = Trim(objObj.getAttribute("param"))
            Else
                strParam_Targt = ""
            End If

            If strParam <> strParam_Targt Then
                CheckM1Node_FirstXML = False
                ' The message reports the target's param value, not the first file's.
                Dim strWork As String = "8,1)-9,NG,MsgID:08_04,第１部 XML インスタンスにおいて content-block要素のparam属性値が変更されています。,param='" & strParam_Targt & "'"
                mclsLog.SetLogContent(LogKind.ChkXML_Soutai, strWork, pstrTargetXMLFileName)
                'MsgID:08_04
            End If

        Next objObj1_First

        '増加検出は、検出後処理が無い為　ここで検出処理
        objObj = objNodes_Targt.nextNode
        ' Each target block left after the pairing is logged individually as a change.
        Do While objObj Is Nothing = False
            If IsDBNull(objObj.getAttribute("param")) = False Then
                strParam_Targt = Trim(objObj.getAttribute("param"))
            Else
                strParam_Targt = ""
            End If

            CheckM1Node_FirstXML = False
            Dim strWork As String = "8,1)-9,NG,MsgID:08_04,第１部 XML インスタンスにおいて content-block要素のparam属性値が変更されています。,param='" & strParam_Targt & "'"
            mclsLog.SetLogContent(LogKind.ChkXML_Soutai, strWork, pstrTargetXMLFileName)
            'MsgID:08_04

            objObj = objNodes_Targt.nextNode
        Loop
CheckM1Node_FirstXML_Exit:
        Exit Function
    End Function
End Class
