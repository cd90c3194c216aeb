' Holds the shared constants for the eCTD validation tool: file and folder names, return codes,
' log kinds, XPath expressions, and attribute names and values. It also has one helper that reads
' a setting from ValidCheck.ini. GetIniFileData looks for the ini beside the executable first.
' Only when that file is absent does it try the tool folder under the user profile. It calls the
' Windows GetPrivateProfileString API in both cases. LOG_FATAL is the log kind that
' Log.SetLogContent sets apart. LIFECYCLE_ALL is the key that Log uses for messages not tied to
' one lifecycle.
Option Strict Off
Option Explicit On
Friend Module Common
    'Windows APIの関数定義(ini Fileの読み込みに使用)
	Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
	
	'宣言セクション=================================================================
	'定数
	Private Const INI_STRLEN As Short = 1024 'ini最大文字列数
    ''' <summary>
    ''' Name of the settings file. GetIniFileData appends it either to the executable's folder or to
    ''' the per-user tool folder.
    ''' </summary>
    Public Const INI_FILENAME As String = "ValidCheck.ini" 'ini File名
    Public Const INI_PATHSTRUCT_FILENAME As String = "PathStruct.txt"
    Public Const INI_DTD_VERSION As String = "3.2"
    Public Const INI_VIEWER_PATH As String = "C:\inetpub\wwwroot\ectd\viewer"
	
	'=フォルダ設定=
    Public Const ECTDVALIDTOOL_FOLDER_NAME As String = "eCTD検証ツール"
	
	'=Fileの設定=
    Public Const DTD_FILENAME As String = "ich-ectd-3-2.dtd"
    Public Const M1_XSD_FILENAME As String = "jp-regional-1-0.xsd"
    Public Const XLINK_XSD_FILENAME As String = "xlink.xsd"
    Public Const DTDXSD_PATH As String = "util\dtd"
    Public Const REGIONAL_PATH As String = "m1\jp"

	'戻り値
	'-1:構造定義ファイル読込エラー
	'-2:Nessファイル読込エラー
    Public Const ERROR_NO_STRUCTFILE As Short = -1 ' 2016/08/22 ERROR_NO_STRUCTFILE導入
    ''' <summary>
    ''' The numbers -1 and -2 are reused by the ERROR_LEN_* and ERROR_CHECKSUM* groups below. A
    ''' returned value can therefore only be read against the group its producer uses.
    ''' </summary>
    Public Const ERROR_NO_NESSFILE As Short = -2

	'-1:フォルダ・ファイル長さエラー
	'-2:パス長さエラー
    Public Const ERROR_LEN_FILEFOLDER As Short = -1
    Public Const ERROR_LEN_PATH As Short = -2

	'-1:checksumエラー
	'-2:checksum-typeエラー
    Public Const ERROR_CHECKSUM As Short = -1
    Public Const ERROR_CHECKSUM_TYPE As Short = -2

    '0:正常
    '-1:DTDチェックNG
    '-2:審査依頼ファイル構造異常
    '-3:システムエラー
    Public Const PARSE_OK As Short = 0
    ''' <summary>
    ''' PARSE_OK is zero and every failure is negative, so a caller can test the sign. The value -3
    ''' sets system-level failures apart from faults in the document itself.
    ''' </summary>
    Public Const PARSE_DTD_NG As Short = -1
    Public Const PARSE_SHINSEI_ERROR As Short = -2
    Public Const PARSE_SYSTEM_ERROR As Short = -3

    '=ログ出力=
    'エラー・ワーニングログの種類
    'FATAL
    Public Const LOG_FATAL As Short = 1
    'NG 1~19
    Public Const LOG_ERROR As Short = 2

    'エラー一覧
    Public Const LOG_NG As Short = 3
    ''' <summary>
    ''' Error detail codes run 10 to 20 and warning detail codes run 30 to 35. These ranges do not
    ''' overlap the broad kinds 1 to 4 or the values 40 and 41, so one Short can carry any of them
    ''' without collision.
    ''' </summary>
    Public Const LOG_NG_FILENAME As Short = 10
    Public Const LOG_NG_FILESIZE As Short = 11
    Public Const LOG_NG_FILEEXISTS As Short = 12
    Public Const LOG_NG_ENTATTR As Short = 13
    Public Const LOG_NG_CHECKSUM As Short = 14
    Public Const LOG_NG_ID As Short = 15
    Public Const LOG_NG_MODIFIED As Short = 16
    Public Const LOG_NG_NODEEX As Short = 17
    Public Const LOG_NG_CONTBLK As Short = 18
    Public Const LOG_NG_HREFFILE As Short = 19
    Public Const LOG_NG_FILESTRUCT As Short = 20


    Public Const LOG_WARNING As Short = 4
    'WARNING
    Public Const LOG_WARNING_ENTATTR As Short = 30
    Public Const LOG_WARNING_NOTREF As Short = 31
    Public Const LOG_WARNING_FILESTRUCT As Short = 32
    Public Const LOG_WARNING_NODEEX As Short = 33
    Public Const LOG_WARNING_CONTBLK As Short = 34
    Public Const LOG_WARNING_PDFANNOT As Short = 35

    'NODE額外
    Public Const LOG_NODEEX As Short = 40
    'モジュール1 １～５
    Public Const LOG_MODULE1 As Short = 41

    'LIFECYCLE
    Public Const LIFECYCLE_ALL As String = "全体"
    'XML種類
    Public Const XML_INDEX As Short = 1
    Public Const XML_REGIONAL As Short = 2


    'INDEX
    Public Const INDEX As String = "index.xml"
    Public Const JP_REGIONAL_INDEX As String = "jp-regional-index.xml"

    Public Const INDEX_MD5 As String = "index-md5.txt"

    'COVER
    Public Const COVER As String = "cover.pdf"

	'MODULE
    Public Const M1 As String = "m1"
    Public Const M2 As String = "m2"
    Public Const M3 As String = "m3"
    Public Const M4 As String = "m4"
    Public Const M5 As String = "m5"

    'LifeCycle
    Public Const LIFECYCLE_FIRST As String = "0000"

    ''' <summary>
    ''' Each FIRST label is HANDLE_FIRST followed by its plain label, e.g. 初回 plus NG gives 初回NG.
    ''' Matching on the 初回 prefix therefore separates the first-time variants from the plain ones.
    ''' </summary>
    Public Const HANDLE_ERROR As String = "エラー"
    Public Const HANDLE_NG As String = "NG"
    Public Const HANDLE_WARNING As String = "ワーニング"
    Public Const HANDLE_ERROR_FIRST As String = "初回エラー"
    Public Const HANDLE_NG_FIRST As String = "初回NG"
    Public Const HANDLE_WARNING_FIRST As String = "初回ワーニング"
    Public Const HANDLE_FIRST As String = "初回"

	'ノードのポジション(XPATH)
	Public Const POS_NODE_DOC_CONTBLOCK As String = "//u:document/u:content-block"
	''' <summary>
	''' Picks the content-block whose param attribute is admin. Every u: step needs the evaluating
	''' XPath context to bind the u prefix to the document's namespace; otherwise the expression
	''' cannot be evaluated.
	''' </summary>
	Public Const POS_NODE_CONTROL_INFO As String = "//u:document/u:content-block[@param='admin']"
    ''' <summary>
    ''' Seven nested content-block steps below document. A match means the file nests content-blocks
    ''' at least that deep.
    ''' </summary>
    Public Const POS_NODE_CONTBLOCK_LEVELCHECK As String = "//u:document/u:content-block/u:content-block/u:content-block/u:content-block/u:content-block/u:content-block/u:content-block" 'レベルチェックする(このレベルまで作成できるようなら呼び出し元のチェックがかかる)
	Public Const POS_NODE_M1 As String = "//u:document/u:content-block[@param='m1']"
''' <summary>
''' These property paths have no leading //, so they are evaluated relative to a context node and
''' select that node's property child by its name attribute.
''' </summary>
Public Const POS_NODE_POPERTY_SNO As String = "u:property[@name = 'sequencenumber']"
Public Const POS_NODE_POPERTY_OPE As String = "u:property[@name = 'operation']"
Public Const POS_NODE_POPERTY_MOD As String = "u:property[@name = 'modified']"
Public Const POS_NODE_POPERTY_SUM As String = "u:property[@name = 'checksum-type']"
Public Const POS_NODE_POPERTY_LNG As String = "u:property[@name = 'lang']"
	
    Public Const M1_13_CBNODE_NUM As Short = 6 'm1-13以下の想定content-block数
    ''' <summary>
    ''' Each m1-13 path fixes the chain from m1-13 down to one child param. The matching
    ''' PARAM_M1_13_* constant repeats the last param in the path, e.g. the ...m1-13-04-01 path ends
    ''' with PARAM_M1_13_4_1.
    ''' </summary>
    Public Const POS_NODE_CONTENTBLOCK_M1_13_1 As String = "//u:content-block/u:content-block[@param='m1-13']/u:content-block[@param='m1-13-01']"
    Public Const POS_NODE_CONTENTBLOCK_M1_13_2 As String = "//u:content-block/u:content-block[@param='m1-13']/u:content-block[@param='m1-13-02']"
    Public Const POS_NODE_CONTENTBLOCK_M1_13_3 As String = "//u:content-block/u:content-block[@param='m1-13']/u:content-block[@param='m1-13-03']"
    Public Const POS_NODE_CONTENTBLOCK_M1_13_4 As String = "//u:content-block/u:content-block[@param='m1-13']/u:content-block[@param='m1-13-04']"
    Public Const POS_NODE_CONTENTBLOCK_M1_13_4_1 As String = "//u:content-block/u:content-block[@param='m1-13']/u:content-block[@param='m1-13-04']/u:content-block[@param='m1-13-04-01']"
    Public Const POS_NODE_CONTENTBLOCK_M1_13_4_2 As String = "//u:content-block/u:content-block[@param='m1-13']/u:content-block[@param='m1-13-04']/u:content-block[@param='m1-13-04-02']"
    Public Const POS_NODE_CONTENTBLOCK_M1_13_5 As String = "//u:content-block/u:content-block[@param='m1-13']/u:content-block[@param='m1-13-05']"

    Public Const PARAM_M1_13_1 As String = "m1-13-01"
    Public Const PARAM_M1_13_2 As String = "m1-13-02"
    Public Const PARAM_M1_13_3 As String = "m1-13-03"
    Public Const PARAM_M1_13_4 As String = "m1-13-04"
    Public Const PARAM_M1_13_4_1 As String = "m1-13-04-01"
    Public Const PARAM_M1_13_4_2 As String = "m1-13-04-02"
    Public Const PARAM_M1_13_5 As String = "m1-13-05"


    'Ectd
	'Leaf
	Public Const POS_NODE_LEAF_NEW As String = "//leaf[@operation = 'new']"
	''' <summary>
	''' The leaf queries carry no prefix. Under XPath 1.0 they therefore match only leaf elements
	''' that are in no namespace, unlike the u: queries above.
	''' </summary>
	Public Const POS_NODE_LEAF_APPEND As String = "//leaf[@operation = 'append']"
	Public Const POS_NODE_LEAF_REPLACE As String = "//leaf[@operation = 'replace']"
	Public Const POS_NODE_LEAF_DELETE As String = "//leaf[@operation = 'delete']"
	
	''' <summary>
	''' Single-step names used to select children of a current node. The ectd: and u: prefixes here
	''' depend on the caller's namespace bindings, just as the full paths above do.
	''' </summary>
	Public Const POS_NODE_ECTD As String = "ectd:ectd"
    Public Const POS_NODE_CONTENT_BLOCK As String = "u:content-block"
    Public Const POS_NODE_DOC_CONTENT As String = "u:doc-content"
    Public Const POS_NODE_BLOCK_TITLE As String = "u:block-title"
    Public Const POS_NODE_TITLE As String = "u:title"
    Public Const POS_NODE_PROPERTY As String = "u:property"
    Public Const POS_NODE_LEAF As String = "leaf"
    Public Const POS_NODE_EXTENSION As String = "node-extension" ' 2016/08/22 node-extentionをモジュールレベルで定義

    'ノードの属性のポジション(XPATH)
	Public Const POS_ATTR_PARAM As String = "param"
	Public Const POS_ATTR_HREF As String = "xlink:href"
	Public Const POS_ATTR_NAME As String = "name"
	Public Const POS_ATTR_OPE As String = "operation"
	Public Const POS_ATTR_CSUMTYPE As String = "checksum-type"
	Public Const POS_ATTR_CSUM As String = "checksum"
    ''' <summary>
    ''' xml:lang uses the reserved xml prefix, which XPath processors recognise without any
    ''' registration.
    ''' </summary>
    Public Const POS_ATTR_LANG As String = "xml:lang" ' 2016/08/22 lang属性をモジュールレベルで定義
    Public Const POS_ATTR_ID As String = "ID" 
	Public Const POS_ATTR_MODIFIED_FILE As String = "modified-file" '2016/09/21 Modified File名属性param定数を追加
    Public Const POS_ATTR_INFOTYPE As String = "info-type" 'param属性の種類

	'ノードの属性値定数
	Public Const POS_ATTRVAL_ADMIN As String = "admin"
	Public Const POS_ATTRVAL_M1 As String = "m1"
    Public Const POS_ATTRVAL_SN As String = "sequencenumber" ' 2016/08/22 sequencenumber属性をモジュールレベルで定義
    Public Const POS_ATTRVAL_MODIFIED As String = "modified"
    Public Const POS_ATTRVAL_NEW As String = "new"
    Public Const POS_ATTRVAL_APPEND As String = "append"
    Public Const POS_ATTRVAL_REPLACE As String = "replace"
    Public Const POS_ATTRVAL_DELETE As String = "delete"
    Public Const POS_ATTRVAL_MODSEP As String = "#" '2016/09/21
    Public Const POS_ATTRVAL_INFOTYPE_ADMIN As String = "jp-regional-m1-admin" ' Admin Info-Type
    Public Const POS_ATTRVAL_INFOTYPE_M1 As String = "jp-regional-m1-toc" ' Module1 Info-Type

    'Deleteフラグ
    Public Const ATTRNAME_DELETE As String = "delete"
	''' <summary>
	''' delete and delete-flag are separate attribute names. Their values are the strings true and
	''' false, not Boolean values.
	''' </summary>
	Public Const ATTRNAME_DELFLAG As String = "delete-flag"
    Public Const ATTRNAME_HREF As String = "xlink:href" '2016/08/31
	Public Const ATTRVALUE_TRUE As String = "true"
    Public Const ATTRVALUE_FALSE As String = "false"

    Public Const VAL_MD5 As String = "md5" '2016/09/21 Hash関数名定数を追加

    '関数メソッド定義
    Public Function GetIniFileData(ByRef pstrSection As String, ByRef pstrKey As String) As String
        ' The buffer holds INI_STRLEN (1024) characters, and the same number goes to the API as
        ' nSize. A longer ini value is cut to fit the buffer.
        Dim tsb As New System.Text.StringBuilder(INI_STRLEN)
        Dim reval As Integer
        Dim strFilePath As String
        Dim fs As New Scripting.FileSystemObject

        ' The ini beside the executable wins. The user-profile copy is read only when that file
        ' does not exist, so a present but incomplete local ini yields an empty string and does
        ' not fall back.
        If fs.FileExists(My.Application.Info.DirectoryPath & "\" & INI_FILENAME) Then
            reval = GetPrivateProfileString(pstrSection, pstrKey, "", tsb, INI_STRLEN, My.Application.Info.DirectoryPath & "\" & INI_FILENAME)
            ' The API returns the number of characters copied. With the default of "" a missing
            ' key and an empty value both give 0, and both end at the empty-string return below.
            If reval <> 0 Then
                Return tsb.ToString()
            End If
        Else
            ' Example: this reads %USERPROFILE%\eCTD検証ツール\ValidCheck.ini.
            strFilePath = Environ("USERPROFILE") & "\" & ECTDVALIDTOOL_FOLDER_NAME & "\" & INI_FILENAME
            reval = GetPrivateProfileString(pstrSection, pstrKey, "", tsb, INI_STRLEN, strFilePath)
            If reval <> 0 Then
                Return tsb.ToString()
            End If

        End If

        'Ini File読込不能
        Return ""

    End Function

End Module
