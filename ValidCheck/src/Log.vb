' Collects validation messages during a run and writes them out as one comma-separated report.
' SetBaseInfo records the header fields. SetLogContent routes each message: FATAL entries go to a
' plain collection, lifecycle-less ones to the shared 全体 log, and the rest to a LogEachLifecycle
' per lifecycle, created on first use. OutputReport folds the worst handle across all those logs
' into one result line, then writes everything out. GetLifeCycle derives the lifecycle from a file
' path when the caller gives none. LogOutputMessage is separate: it appends a timestamped trace
' line to a file named per day and per process, in a folder taken from the application settings.
Option Strict Off
Option Explicit On
Partial Friend Class Log
	'宣言セクション=================================================================
	Private mobjFs As Scripting.FileSystemObject
	
	'ベース情報
	Private mstrBase_Checker As String
	Private mstrBase_Date As String 'INIFileから読み込み(YYYYMMDD)
	Private mstrBase_ManageNum As String
	Private mstrBase_LifeCycle As String
	
	'FATAL内容を格納
	Private mcolFatalError As Collection
	
	'全体のログを管理するクラス
	Private mclsLogAll As LogEachLifecycle
	
	'各LIFECYCLEのログを管理するクラス
	Private mobjDicLogLifecycle As Scripting.Dictionary
	
	'content-blockのレベルエラーを出力するかのフラグ
    Private mblnContentBlockLevelMessage As Boolean
    ''' <summary>
    ''' Second FileSystemObject, used only by LogOutputMessage. The report itself is written through
    ''' mobjFs.
    ''' </summary>
    Dim logfile As New Scripting.FileSystemObject

	'クラスイベントセクション=======================================================
	Private Sub Class_Initialize_Renamed()
        'ファイルシステムオブジェクト生成
        mobjFs = New Scripting.FileSystemObject

        mcolFatalError = New Collection
        mclsLogAll = New LogEachLifecycle
        ' Tagged with the same LIFECYCLE_ALL value that SetLogContent treats as the overall
        ' lifecycle.
        mclsLogAll.SetLifeCycle(LIFECYCLE_ALL)

        ' Keyed by lifecycle string. SetLogContent adds entries lazily.
        mobjDicLogLifecycle = New Scripting.Dictionary

        'content-block mode初期化
        mblnContentBlockLevelMessage = False
    End Sub

    ''' <summary>
    ''' Runs the field setup so that the collections exist before any SetLogContent call.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'クラス初期化
        Class_Initialize_Renamed()

    End Sub

    Private Sub Class_Terminate_Renamed()
        'オブジェクト解放
        mobjFs = Nothing

        'プロパティの初期化
        InitDatas()

    End Sub
	
	''' <summary>
	''' Leaves the collections as Nothing, so SetLogContent and OutputReport cannot run on this
	''' instance afterwards.
	''' </summary>
	Private Sub InitDatas()
		'プロパティの初期化
		mstrBase_Checker = ""
		mstrBase_Date = ""
		mstrBase_ManageNum = ""
		mstrBase_LifeCycle = ""

        'コレクション解放
		While ((mcolFatalError.Count) <> 0)
			mcolFatalError.Remove(1)
		End While
		mcolFatalError = Nothing
		mclsLogAll = Nothing
		mobjDicLogLifecycle = Nothing
	End Sub
	
	'関数メソッド定義===============================================================
	'=============================================
	'システム情報設定関数
	'=============================================
	Public Sub SetBaseInfo(ByRef pstrBase_Checker As String, ByRef pstrBase_Date As String, ByRef pstrBase_ManageNum As String, ByRef pstrBase_LifeCycle As String)
		'運用情報を設定
		mstrBase_Checker = pstrBase_Checker 'チェッカー
		mstrBase_Date = pstrBase_Date 'チェック日付
        mstrBase_ManageNum = pstrBase_ManageNum '管理番号
        mstrBase_LifeCycle = pstrBase_LifeCycle 'ライフサイクル
    End Sub

    ''' <summary>
    ''' Passes Nothing as the lifecycle, which makes the four-argument overload derive it from
    ''' pstrFileName.
    ''' </summary>
    Public Function SetLogContent(ByRef plngKindOfLog As Integer, ByRef pstrLogContent As String, ByRef pstrFileName As String) As Boolean
        Return SetLogContent(plngKindOfLog, pstrLogContent, pstrFileName, Nothing)
    End Function

    '=============================================
    'ログ内容を設定(ライフサイクルの指定がなければファイルのパスから求める)
    '=============================================
    Public Function SetLogContent(ByRef plngKindOfLog As Integer, ByRef pstrLogContent As String, ByRef pstrFileName As String, ByRef pstrLifeCycle As String) As Boolean
        Dim strLC As String = pstrLifeCycle

        ' FATAL messages skip lifecycle handling and ignore the file name. OutputReport prints
        ' them under 全体, and any one of them forces the システムエラー result.
        If plngKindOfLog = LOG_FATAL Then
            mcolFatalError.Add(pstrLogContent)
            Return True
        End If

        ' Only Nothing triggers path derivation. An explicit empty string goes straight to the
        ' overall log, as does a path that GetLifeCycle resolves to "".
        If strLC Is Nothing Then strLC = GetLifeCycle(pstrFileName)
        If strLC = "" OrElse strLC = LIFECYCLE_ALL Then
            mclsLogAll.SetLogContent(pstrLogContent)
            Return True
        End If

        ' The first message for a lifecycle creates its log and later ones reuse it, so each
        ' lifecycle has exactly one entry.
        If Not mobjDicLogLifecycle.Exists(strLC) Then
            Dim clsLog As New LogEachLifecycle
            clsLog.SetLifeCycle(strLC)
            mobjDicLogLifecycle.Add(strLC, clsLog)
        End If
        ' Item returns Object, so this SetLogContent call binds late, which Option Strict Off
        ' permits.
        mobjDicLogLifecycle.Item(strLC).SetLogContent(pstrLogContent)
        Return True
    End Function

    '=============================================
    'レポート(CSV)を出力
    '=============================================
    Public Sub OutputReport(ByRef pstrReportPath As String)
        Dim objLog As Scripting.TextStream
        Dim astrLC() As Object = mobjDicLogLifecycle.Keys()
        ' Starting from -1, each log's GetWorstHandle receives the running value and returns the
        ' new one. A final value below zero maps to OK; any other value indexes
        ' LogEachLifecycle.HANDLE_ORDER.
        Dim lngWorst As Integer = mclsLogAll.GetWorstHandle(-1)
        Dim strResult As String

        ' Sorting puts lifecycle sections in string order. For zero-padded keys this matches
        ' numeric order, e.g. 0002 comes before 0010.
        Array.Sort(astrLC)
        For Each strLC As String In astrLC
            lngWorst = mobjDicLogLifecycle.Item(strLC).GetWorstHandle(lngWorst)
        Next
        If mcolFatalError.Count <> 0 Then
            strResult = "システムエラー"
        ElseIf lngWorst < 0 Then
            strResult = "OK"
        Else
            strResult = LogEachLifecycle.HANDLE_ORDER(lngWorst)
        End If

        ' Mode 2 is ForWriting with create enabled, so an existing report at this path is
        ' overwritten.
        objLog = mobjFs.OpenTextFile(pstrReportPath, 2, True)
        objLog.WriteLine("検証者," & mstrBase_Checker)
        objLog.WriteLine("検証日," & mstrBase_Date)
        objLog.WriteLine("eCTD受付番号," & mstrBase_ManageNum)
        objLog.WriteLine("ライフサイクル," & mstrBase_LifeCycle)
        objLog.WriteLine("バリデーション結果：," & strResult)
        For Each strFatal As String In mcolFatalError
            objLog.WriteLine(LIFECYCLE_ALL & "," & strFatal)
        Next
        mclsLogAll.OutputLog(objLog)
        For Each strLC As String In astrLC
            mobjDicLogLifecycle.Item(strLC).OutputLog(objLog)
        Next
        ' The content-block notice is written last, after all lifecycle sections.
        If mblnContentBlockLevelMessage Then OutputContentBlockReportMessage(objLog)
        objLog.Close()
    End Sub

    Public Function GetLifeCycle(ByRef pstrPath As String) As String

        'ライフサイクルの取得
        Dim strLC As String
        Dim blnm1 As Boolean


        '**ライフサイクルの関してのパス構造を完全に把握していないため以下は暫定対応**
        'm1が期間名に含まれる
        'm1が2つ存在するになる可能性があるため最後のm1で区切る
        If InStrRev(pstrPath, "\m1\") = 0 Then
            ' Without \m1\, takes the 4 characters before the last backslash. For
            ' C:\a\0003\index.xml this is 0003, but blnm1 False still sends it to the fallback
            ' below.
            strLC = Mid(pstrPath, InStrRev(pstrPath, "\") - 4, 4)
            blnm1 = False
        Else
            ' Takes the 4 characters just before the last \m1\. For C:\a\0003\m1\jp\x.xml this is
            ' 0003, which passes the check below and is returned as is.
            strLC = Mid(pstrPath, InStrRev(pstrPath, "\m1\") - 4, 4)
            blnm1 = True
        End If

        ' A failed CInt then sets Err instead of throwing, which both checks below rely on.
        On Error Resume Next

        '数字
        Dim lngCheck As Integer
        lngCheck = CInt(strLC)

        ' The fallback runs when the slice is not an integer in 0 to 9999, or when no \m1\ segment
        ' was found.
        If Err.Number <> 0 OrElse lngCheck < 0 OrElse lngCheck > 9999 OrElse blnm1 = False Then
            '禁則を含む場合
            Dim astrLifeCycle() As String
            Dim iCnt As Integer
            astrLifeCycle = Split(pstrPath, "\")

            '後ろからチェック
            For iCnt = UBound(astrLifeCycle) To 0 Step -1
                ' Clears any earlier failure so it cannot be taken for a failure of this
                ' conversion.
                Err.Clear()
                lngCheck = CInt(astrLifeCycle(iCnt))
                If Err.Number = 0 AndAlso 0 <= lngCheck AndAlso lngCheck <= 9999 Then
                    strLC = Format(lngCheck, "0000")
                    Return strLC
                End If
            Next iCnt
            strLC = ""
        End If

        On Error GoTo 0

        Return strLC
    End Function



    '=============================================
    'Contentblockレベルのエラーを出力するかのフラグをセット
    'pblnMod True:出力
    '=============================================
    Public Sub SetContentBlockReportMessage(ByRef output As Boolean)
        mblnContentBlockLevelMessage = output
    End Sub
    '=============================================
    'Contentblockレベルのエラーを出力するかのフラグを出力
    '=============================================
    Public Function OutputContentBlockReportMessage(ByRef pobjLog As Scripting.TextStream) As Boolean
        ' Fixed notice written when SetContentBlockReportMessage(True) was called. The function
        ' returns True in every case.
        pobjLog.WriteLine("※ jp-regional-index.xmlに6階層以上のcontent-block構造が存在します。")
        pobjLog.WriteLine(vbTab & "当該システムでは6階層以上のcontent-blockについてはエラーを検知できない可能性があります。")
        pobjLog.WriteLine(vbTab & "以下のチェック項目については念のため目視でもご確認ください。")
        pobjLog.WriteLine(vbTab & "8.content-blockチェック、9.添付ファイル情報チェック、10.削除情報チェック、17.未参照リーフファイルチェック、18.Module1差分チェック")

        Return True
    End Function

    Public Sub LogOutputMessage(ByVal fName As String, ByVal dName As String, ByVal messages As String)

        ' A failure while tracing is caught here and does not reach the caller.
        Try
            Dim logPath As String
            logPath = System.Configuration.ConfigurationManager.AppSettings("PathValidCheckLog")
            If IsNothing(logPath) Then Return
            ' A missing setting or a folder that does not exist turns tracing off silently.
            If String.IsNullOrEmpty(logPath) OrElse Not System.IO.Directory.Exists(logPath) Then
                Return
            End If

            Dim p As System.Diagnostics.Process
            p = System.Diagnostics.Process.GetCurrentProcess()

            Dim sv_filename As String
            ' One file per day and process, named ValidCheck<yyyyMMdd>_<process id>.log in the
            ' configured folder.
            sv_filename = logPath & "\ValidCheck" & DateTime.Now.ToString("yyyyMMdd") & "_" & p.Id & ".log"
            Dim user As String = System.Windows.Forms.SystemInformation.UserName

            Dim svo As Scripting.TextStream
            ' Mode 8 is ForAppending with create enabled, and TristateFalse writes ASCII, so
            ' repeated calls add lines to the same file.
            svo = logfile.OpenTextFile(sv_filename, 8, True, Scripting.Tristate.TristateFalse)
            svo.WriteLine(DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss") & "," & fName & "," & user & "," & dName & "," & messages)
            'ログファイル(SV) クローズ
            svo.Close()
            svo = Nothing

        Catch ex As Exception

        End Try

    End Sub
End Class
