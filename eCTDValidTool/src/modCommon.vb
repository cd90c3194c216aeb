' Shared helpers for the validation tool. Settings are read from INI-format files through the
' Win32 profile API: the executable's folder is tried first, then a per-user folder under
' USERPROFILE. The module also splits a string around two markers, opens a file in Internet
' Explorer through COM, reads the OS caption through WMI, and checks the registry compatibility
' layers for the executable. The constants here supply the file names, hive handles and access
' masks passed to the native calls. The untyped public variables are state that the rest of the
' program shares.
Imports System.Text
Imports IWshRuntimeLibrary
Module modCommon
    ''' <summary>
    ''' Interval timer
    ''' </summary>
    Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)

    ''' <summary>
    ''' ANSI profile reader. It returns the count of characters copied into the buffer, which is
    ''' zero when the section or key is absent or the value is empty.
    ''' </summary>
    Private Declare Function GetPrivateProfileString _
        Lib "kernel32" _
        Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, _
                                          ByVal lpKeyName As String, _
                                          ByVal lpDefault As String, _
                                          ByVal lpReturnedString As StringBuilder, _
                                          ByVal nSize As Integer, _
                                          ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' A zero result means success, and the opened handle comes back through phkResult. Any other
    ''' result is a Win32 error code.
    ''' </summary>
    Private Declare Function RegOpenKeyEx Lib "advapi32.dll" Alias "RegOpenKeyExA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer

    Private Declare Function RegCloseKey Lib "advapi32.dll" (ByVal hKey As Integer) As Integer

    ''' <summary>
    ''' lpcbData is in-out: the buffer size in bytes goes in, and the byte count written comes out.
    ''' </summary>
    Private Declare Function RegQueryValueEx Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As StringBuilder, ByRef lpcbData As Integer) As Integer
    ''' <summary>
    ''' ini file length
    ''' </summary>
    Private Const INI_STRLEN As Short = 1024
    ''' <summary>
    ''' Ini file name
    ''' </summary>
    Public Const INI_FILENAME As String = "ValidCheck.ini"
    Public Const INI_PATHSTRUCT_FILENAME As String = "PathStruct.txt"
    ''' <summary>
    ''' Dtd version
    ''' </summary>
    Public Const INI_DTD_VERSION As String = "3.2"
    Public Const INI_VIEWER_PATH As String = "C:\inetpub\wwwroot\ectd\viewer"
    Public Const ECTDVALIDTOOL_FOLDER_NAME As String = "eCTD検証ツール"
    ''' <summary>
    ''' These variables are declared without types, so each is an Object that starts as Nothing and
    ''' is visible to every caller of the module.
    ''' </summary>
    Public onValid, eCTDNo, folderName, reportFile
    ''' <summary>
    ''' ValidCheck's PDF annotation check flag: run it / skip it
    ''' </summary>
    Public Const PDF_CHECK_TRUE As String = "0"
    Public Const PDF_CHECK_FALSE As String = "1"
    Public Const ACRO_REG_KEY As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\Acrobat.exe\"
    ''' <summary>
    ''' These hex literals are negative Integer values, which matches the Integer hKey parameter of
    ''' the registry declarations.
    ''' </summary>
    Private Const HKEY_CLASSES_ROOT = &H80000000
    Private Const HKEY_CURRENT_CONFIG = &H80000005
    Private Const HKEY_CURRENT_USER = &H80000001
    Private Const HKEY_DYN_DATA = &H80000006
    Private Const HKEY_LOCAL_MACHINE = &H80000002
    Private Const HKEY_USERS = &H80000003
    Private Const HKEY_PERFORMANCE_DATA = &H80000004

    ''' <summary>
    ''' Registry value type codes, as returned through lpType.
    ''' </summary>
    Private Const REG_NONE As Short = 0
    Private Const REG_SZ As Short = 1
    Private Const REG_EXPAND_SZ As Short = 2
    Private Const REG_BINARY As Short = 3
    Private Const REG_DWORD As Short = 4
    Private Const REG_DWORD_LITTLE_ENDIAN As Short = 4
    Private Const REG_DWORD_BIG_ENDIAN As Short = 5
    Private Const REG_LINK As Short = 6
    Private Const REG_MULTI_SZ As Short = 7
    ''' <summary>
    ''' Access-mask bits that are combined below into the samDesired argument.
    ''' </summary>
    Private Const SYNCHRONIZE = &H100000
    Private Const READ_CONTROL = &H20000
    Private Const STANDARD_RIGHTS_READ = (READ_CONTROL)
    Private Const STANDARD_RIGHTS_WRITE = (READ_CONTROL)
    Private Const STANDARD_RIGHTS_ALL = &H1F0000
    Private Const KEY_CREATE_LINK As Short = &H20
    Private Const KEY_CREATE_SUB_KEY As Short = &H4
    Private Const KEY_ENUMERATE_SUB_KEYS As Short = &H8
    Private Const KEY_NOTIFY As Short = &H10
    Private Const KEY_QUERY_VALUE As Short = &H1
    Private Const KEY_SET_VALUE As Short = &H2
    Private Const KEY_WRITE As Boolean = ((STANDARD_RIGHTS_WRITE Or KEY_SET_VALUE Or KEY_CREATE_SUB_KEY) And (Not SYNCHRONIZE))
    ''' <summary>
    ''' (&amp;H20000 Or &amp;H1 Or &amp;H8 Or &amp;H10) And Not &amp;H100000 gives &amp;H20019, the
    ''' read mask used by CheckCompatibilityMode.
    ''' </summary>
    Private Const KEY_READ As Integer = ((STANDARD_RIGHTS_READ Or KEY_QUERY_VALUE Or KEY_ENUMERATE_SUB_KEYS Or KEY_NOTIFY) And (Not SYNCHRONIZE))
    Private Const KEY_ALL_ACCESS As Boolean = ((STANDARD_RIGHTS_ALL Or KEY_QUERY_VALUE Or KEY_SET_VALUE Or KEY_CREATE_SUB_KEY Or KEY_ENUMERATE_SUB_KEYS Or KEY_NOTIFY Or KEY_CREATE_LINK) And (Not SYNCHRONIZE))
    Private Const KEY_EXECUTE As Boolean = ((KEY_READ) And (Not SYNCHRONIZE))
    Private Const KEY_WOW64_64KEY = &H100
    Private Const KEY_WOW64_32KEY = &H200
    Private Const ERROR_SUCCESS As Short = 0

    ''' <summary>
    ''' Starts Internet Explorer through late-bound COM, navigates to the file and makes the window
    ''' visible. The window stays open after the reference is dropped. The function assigns no
    ''' return value.
    ''' </summary>
    Function showHTML(ByRef fileName) 'バックにはHTMLを表示するft。（chk1Click()を参照)
        On Error Resume Next
        Dim HTMLobj
        HTMLobj = CreateObject("InternetExplorer.application") ' ins. Reference Control for "IE"
        HTMLobj.navigate(fileName)
        HTMLobj.Visible = True
        HTMLobj = Nothing
        ' With Resume Next every step above runs even after a failure, so one nonzero Err.Number
        ' check covers creation, navigation and display.
        If Err.Number <> 0 Then
            MsgBox(fileName & "をInternetExplorerでオープンできません。", MsgBoxStyle.Critical)      ' limit over
        End If
        Err.Clear()
    End Function

    ''' <summary>
    ''' Finds the first sStart, then the first sEnd after it, and writes the text before, between
    ''' and after them to the ByRef outputs. It returns True only when both markers are found;
    ''' otherwise it returns False and leaves the outputs untouched. Example: "a&lt;b&gt;c" with
    ''' "&lt;" and "&gt;" gives start 2 and end 4, so the parts are "a", "b" and "c".
    ''' </summary>
    Function divRange(ByRef sSource As String, ByRef sStart As String, ByRef sEnd As String, ByRef sFront As String, ByRef sMid As String, ByRef sBack As String) As Boolean
        Dim lStartPos As Integer
        Dim lEndPos As Integer

        lStartPos = InStr(sSource, sStart)

        If lStartPos <> 0 Then
            ' The search begins just past the start marker, so an end marker that overlaps it
            ' cannot match.
            lEndPos = InStr(lStartPos + Len(sStart), sSource, sEnd)
        End If

        ' lEndPos stays 0 when the start marker is missing, so this one test covers both failures.
        If lEndPos = 0 Then
            Exit Function
        End If

        sFront = Mid(sSource, 1, lStartPos - 1)
        ' Length = 4 - 2 - 1 = 1 in the "a<b>c" example, which excludes both markers.
        sMid = Mid(sSource, lStartPos + Len(sStart), lEndPos - lStartPos - Len(sStart))
        sBack = Mid(sSource, lEndPos + Len(sEnd))

        divRange = True

    End Function

    ''' <summary>
    ''' Picks the file by existence: ValidCheck.ini beside the executable, otherwise the same name
    ''' in the tool folder under the user profile. It returns the value, or an empty string when
    ''' nothing is read.
    ''' </summary>
    Public Function GetIniFileData(ByRef pstrSection As String, _
                                   ByRef pstrKey As String) As String

        Dim lngStringLength As Integer
        ' The capacity is the INI_STRLEN passed as nSize; longer values come back cut short.
        Dim strBuf As New StringBuilder(INI_STRLEN)
        Dim oFS As New FileSystemObject
        Dim strBaseFilePath As String
        If oFS.FileExists(My.Application.Info.DirectoryPath & "\" & INI_FILENAME) Then   '実行ファイルのパスからiniファイルを読み込む
            lngStringLength = GetPrivateProfileString(pstrSection, _
                                                         pstrKey, _
                                                         "", _
                                                         strBuf, _
                                                         INI_STRLEN, _
                                                         My.Application.Info.DirectoryPath & "\" & INI_FILENAME)
            If lngStringLength <> 0 Then                '指定したセクションがある場合、
                GetIniFileData = strBuf.ToString  '文字列を抽出
            Else                                        '指定したセクションがない場合、
                GetIniFileData = ""                  'からの文字列を返す
            End If
        Else
            ' The fallback path is not checked for existence. When the file is absent the API
            ' copies nothing and returns 0, so the caller gets an empty string rather than an
            ' error.
            strBaseFilePath = Environ("USERPROFILE")
            lngStringLength = GetPrivateProfileString(pstrSection, _
                                                         pstrKey, _
                                                         "", _
                                                         strBuf, _
                                                         INI_STRLEN, _
                                                         strBaseFilePath & "\" & ECTDVALIDTOOL_FOLDER_NAME & "\" & INI_FILENAME)
            If lngStringLength <> 0 Then                '指定したセクションがある場合、
                GetIniFileData = strBuf.ToString  '文字列を抽出
            Else                                        '指定したセクションがない場合、
                GetIniFileData = ""                  'からの文字列を返す
            End If
        End If
    End Function

    ''' <summary>
    ''' Same lookup as GetIniFileData, but for any file name. It takes its arguments ByVal, so
    ''' callers' variables are never rebound.
    ''' </summary>
    Public Function GetFileData(ByVal pstrSection As String, _
                                   ByVal pstrKey As String, _
                                   ByVal pfileName As String) As String

        Dim lngStringLength As Integer
        Dim strBuf As New StringBuilder(INI_STRLEN)
        Dim oFS As New FileSystemObject
        Dim strBaseFilePath As String

        If oFS.FileExists(My.Application.Info.DirectoryPath & "\" & pfileName) Then   '実行ファイルのパスからiniファイルを読み込む
            lngStringLength = GetPrivateProfileString(pstrSection, _
                                                         pstrKey, _
                                                         "", _
                                                         strBuf, _
                                                         INI_STRLEN, _
                                                         My.Application.Info.DirectoryPath & "\" & pfileName)
            If lngStringLength <> 0 Then                '指定したセクションがある場合、
                GetFileData = strBuf.ToString  '文字列を抽出
            Else                                        '指定したセクションがない場合、
                GetFileData = ""                  'からの文字列を返す
            End If
        Else
            strBaseFilePath = Environ("USERPROFILE")
            lngStringLength = GetPrivateProfileString(pstrSection, _
                                                         pstrKey, _
                                                         "", _
                                                         strBuf, _
                                                         INI_STRLEN, _
                                                         strBaseFilePath & "\" & ECTDVALIDTOOL_FOLDER_NAME & "\" & pfileName)
            If lngStringLength <> 0 Then                '指定したセクションがある場合、
                GetFileData = strBuf.ToString  '文字列を抽出
            Else                                        '指定したセクションがない場合、
                GetFileData = ""                  'からの文字列を返す
            End If
        End If
    End Function

    ''' <summary>
    ''' Queries WMI for the operating system and keeps the Caption of the last item returned. It
    ''' returns the third space-separated word. Example: "Microsoft Windows 7 Professional" gives
    ''' "7". A caption with fewer than three words raises an index exception.
    ''' </summary>
    Function GetOSType() As String
        Dim objSWbemLocator
        Dim objSWbemServices
        Dim objItems
        Dim objItem
        Dim OSversion As String = String.Empty
        objSWbemLocator = CreateObject("WbemScripting.SWbemLocator")
        ' ConnectServer with no arguments connects to the local machine.
        objSWbemServices = objSWbemLocator.ConnectServer()
        objItems = objSWbemServices.ExecQuery("Select * From Win32_OperatingSystem")
        For Each objItem In objItems
            OSversion = objItem.Caption
        Next
        Dim arrOsType() As String = Split(OSversion, " ")
        Dim osType As String = arrOsType(2)
        Return osType
    End Function

    ''' <summary>
    ''' Looks up a value named by the executable's full path under AppCompatFlags\Layers, first in
    ''' HKCU and then in HKLM. It returns True if either value contains WIN7RTM. The path is built
    ''' from the current directory, so a match depends on the process running with the directory
    ''' under which the layer was registered.
    ''' </summary>
    Function CheckCompatibilityMode() As Boolean
        Dim hKey As Integer
        Dim strExePath As String
        strExePath = CurDir() & "\" & "eCTDValidTool.exe"
        Dim bCurentUser As String = "Software\Microsoft\Windows NT\CurrentVersion\AppCompatFlags\Layers"
        Dim bLocalMachine As String = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\AppCompatFlags\Layers"
        Dim sdefault As StringBuilder = New StringBuilder(50)
        Dim stringBytes As StringBuilder = New StringBuilder(50)
        Dim messageLength As Integer
        ' The constant is given to a ByRef parameter, so VB passes a temporary copy and discards
        ' the type the API reports.
        Const REG_SZ As Integer = 1
        Dim ret As Integer
        Dim bResult1 As Boolean
        Dim bResult2 As Boolean
        ret = RegOpenKeyEx(HKEY_CURRENT_USER, bCurentUser, 0, KEY_READ, hKey)
        If ret <> 0 Then
            bResult1 = False
        Else
            ' The byte count is the 50-character capacity. A longer value makes the query return a
            ' nonzero code, which is treated as no match.
            messageLength = sdefault.Capacity
            ret = RegQueryValueEx(hKey, strExePath, 0, REG_SZ, sdefault, messageLength)
            If ret <> 0 Then
                bResult1 = False
            Else
                Dim iPos1 As Short = InStr(1, sdefault.ToString(), "WIN7RTM")
                If iPos1 = 0 Then
                    bResult1 = False
                Else
                    bResult1 = True
                End If
            End If
            ' The handle is closed only on the path where the open succeeded.
            ret = RegCloseKey(hKey)
        End If
        ' The HKLM lookup runs whatever the HKCU result was and reuses hKey for the new handle.
        ret = RegOpenKeyEx(HKEY_LOCAL_MACHINE, bLocalMachine, 0, KEY_READ, hKey)
        If ret <> 0 Then
            bResult2 = False
        Else
            messageLength = stringBytes.Capacity
            ret = RegQueryValueEx(hKey, strExePath, 0, REG_SZ, stringBytes, messageLength)
            If ret <> 0 Then
                bResult2 = False
            Else
                Dim iPos2 As Short = InStr(1, stringBytes.ToString(), "WIN7RTM")
                If iPos2 = 0 Then
                    bResult2 = False
                Else
                    bResult2 = True
                End If
            End If
            ret = RegCloseKey(hKey)
        End If
        ' Both flags start False and are set True only on a found marker, so False here means
        ' neither hive had it.
        If bResult1 = False And bResult2 = False Then
            Return False
        Else
            Return True
        End If

    End Function
End Module
