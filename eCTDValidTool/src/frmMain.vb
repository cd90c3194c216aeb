' Main window of a validator: the user picks an input folder and enters a receipt number, and the
' validate button checks them, decides whether to run the PDF annotation check, starts
' ValidCheck.exe and waits for its CSV report. The decision uses whether the Acrobat automation
' object can be created, the registry path and file version of Acrobat, the OS type and the
' CheckExec and CheckAcro settings. The result status is parsed out of the report, and frmResult
' is filled and shown. State is shared with other code through the module-level eCTDNo,
' folderName, reportFile and onValid, which Load reads back into the text boxes.
Option Strict Off
Option Explicit On

Imports System.Configuration
Imports eCTDValidTool.My

Friend Class frmMain
	Inherits System.Windows.Forms.Form
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		' Opens manual.pdf from the program folder with its default viewer (Mono's Process.Start opens no document).
		CreateObject("WScript.Shell").Run(IO.Path.Combine(My.Application.Info.DirectoryPath, "manual.pdf"))
   End Sub

   Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
      On Error Resume Next
      'UPGRADE_WARNING: オブジェクト Me.hWnd の既定プロパティを解決できませんでした。 詳細は、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
      'UPGRADE_WARNING: オブジェクト CreateObject(Shell.Application).BrowseForFolder の既定プロパティを解決できませんでした。 詳細は、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
      'UPGRADE_WARNING: オブジェクト CreateObject(Shell.Application).BrowseForFolder(CreateObject(Shell...owser*.Self).Path の既定プロパティを解決できませんでした。 詳細は、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
      Text2.Text = CreateObject("Shell.Application").BrowseForFolder(Handle.ToInt32(), "入力eCTD受付番号フォルダを選択して下さい。", &H1201S, &H11).self.Path
      ' A result without a backslash is not taken as a file-system path and is cleared.
      If InStr(Text2.Text, "\") = 0 Then Text2.Text = ""
      Err.Clear()

   End Sub

   Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
      Dim reportContents, tempString As String
      Dim ValidMessage As String = String.Empty
      Dim Result As String = String.Empty
      Dim noFolder As Boolean
      On Error GoTo ErrorHandler
    Dim FSO As IWshRuntimeLibrary.FileSystemObject = New IWshRuntimeLibrary.FileSystemObject
      If FSO.FolderExists(Text2.Text) = False Then
         MsgBox("入力eCTD受付番号フォルダが見つかりません。以下を確認してから検証を開始してください。" & vbCrLf & "　・入力eCTD受付番号フォルダが存在すること" & vbCrLf & "　・入力eCTD受付番号フォルダに読み取り権限があること", MsgBoxStyle.Critical)
         Exit Sub
      End If
      ' The receipt number must equal the last folder name, so a folder ending in \X1 needs
      ' receipt number X1; the message is shown here and the exit follows separately.
      If Text1.Text <> FSO.GetBaseName(Text2.Text) Then
         MsgBox("eCTD受付番号と入力eCTD受付番号フォルダの最下位のフォルダ名が一致しません。", MsgBoxStyle.Critical)
      End If
      If Text1.Text <> FSO.GetBaseName(Text2.Text) Then Exit Sub
      If InStr(Text1.Text, " ") <> 0 Then
         MsgBox("eCTD受付番号にスペースが含まれています。", MsgBoxStyle.Critical)
      End If
      If InStr(Text1.Text, " ") <> 0 Then Exit Sub
      Dim seq1 As Object
      ' Scans sequence folders from 9999 down: noFolder turns True at the highest existing one,
      ' and the first gap below it is reported. With folders 0000, 0001 and 0003, the scan finds
      ' 0003 and then stops at 0002. If none exist, the scan reaches 0 and reports 0000, so 0000
      ' and a contiguous run above it are required.
      For seq1 = 9999 To 0 Step -1
         If FSO.FolderExists(Text2.Text & "\" & Format(seq1, "0000")) Then
            noFolder = True
         ElseIf noFolder = True Or seq1 = 0 Then
            Dim seq As String = Format(seq1, "0000")
            MsgBox("入力eCTD受付番号フォルダ直下に" & seq & "フォルダが見つかりません。以下を確認してから検証を開始してください。" & vbCrLf & "　・" & seq & "フォルダが存在すること" & vbCrLf & "　・" & seq & "フォルダに読み取り権限があること", MsgBoxStyle.Critical)
            Exit Sub
         End If
      Next seq1
    Dim exitAcrMSG As String = "このコンピュータには Adobe Acrobat がインストールされていないため、PDF 注釈チェック機能を使用することができません。" & vbCrLf & vbCrLf & "PDF 注釈チェック機能を使用するためには、サポート対象のAdobe Acrobat をインストールしてください。" & vbCrLf & "（正式サポートは、Adobe Acrobat Standard DC(Classic)(日本語版)以上です。）" & vbCrLf & vbCrLf & vbCrLf & "PDF 注釈チェック以外の検証を開始しますか？"

    Dim confMSG As String = "PDF 注釈チェック機能を使用すると、ファイルサイズ等により検証に時間がかかる場合があります。" & vbCrLf & vbCrLf & "PDF注釈チェックを実行しますか？" & vbCrLf & vbCrLf & vbCrLf & "PDF 注釈チェックを実行して検証を開始する場合は「はい」を、" & vbCrLf & vbCrLf & "PDF 注釈チェックを実行せずに検証を開始する場合は「いいえ」を、" & vbCrLf & vbCrLf & "検証を中止する場合は「キャンセル」をクリックしてください。"

    Dim exitAcrMSG2 As String = "eCTD 検証ツールは、Adobe Acrobat Standard DC(Classic)(日本語版)以上 をサポート対象としています。" & vbCrLf & vbCrLf & "ご使用のバージョンはPDF注釈チェック機能を使用することができません。" & vbCrLf & "PDF注釈チェック機能を使用するためには、Adobe Acrobat Standard DC(Classic)(日本語版)以上 をインストールしてください。" & vbCrLf & vbCrLf & vbCrLf & "PDF 注釈チェック以外の検証を開始しますか？"

    Dim OSVal As String = modCommon.GetOSType()
    Dim checkExec As String
    Dim toolFolder As Object
    Dim WshShell, FSOL, acrobatPath As Object
    Dim pdfCheck As String
    Dim isExistAcro As Boolean
    Dim USERPROFILE As Object
    USERPROFILE = Environ("USERPROFILE")
    toolFolder = USERPROFILE & "\" & ECTDVALIDTOOL_FOLDER_NAME
    ' The tool folder under the user profile holds the settings file and the report tree.
    If FSO.FolderExists(toolFolder) = False Then FSO.CreateFolder(toolFolder)
    ' CheckExec and CheckAcro are read before the settings file is rewritten below, so their
    ' values survive the overwrite; empty values default to "2" and "0".
    Dim pdfCheckExec As Object = modCommon.GetIniFileData("PDFCheck", "CheckExec")
    If Len(pdfCheckExec) = 0 Then pdfCheckExec = "2"
    Dim CheckAcro As String = modCommon.GetIniFileData("ACRO_VARCheck", "CheckAcro")
    If Len(CheckAcro) = 0 Then CheckAcro = "0"
    ' Mode 2 with create True replaces the whole file, so every key not written here is lost.
    With FSO.OpenTextFile(toolFolder & "\" & INI_FILENAME, 2, True)
      .WriteLine("[PathStruct]")
      .WriteLine("FileName=" & My.Application.Info.DirectoryPath & "\" & INI_PATHSTRUCT_FILENAME)
      .WriteLine("[DTD]")
      .WriteLine("Version = " & INI_DTD_VERSION)
      .WriteLine("SystemDTDFolder=" & My.Application.Info.DirectoryPath)
      .WriteLine("[Viewer]")
      .WriteLine("Path=" & toolFolder & "\report")
      .WriteLine("[PDFCheck]")
      .WriteLine("CheckExec=" & pdfCheckExec)
      .WriteLine("[ACRO_VARCheck]")
      .WriteLine("CheckAcro=" & CheckAcro)
      .Close()
    End With

    isExistAcro = True
    pdfCheck = ""
    Dim AcroApp1 As Acrobat.CAcroApp
    On Error Resume Next

    ' Error 429 means the automation object could not be created, which is taken as Acrobat being
    ' absent; the user may then go on without the annotation check.
    AcroApp1 = CreateObject("AcroExch.App")
    If Err.Number = 429 Then
      isExistAcro = False
      If MsgBox(exitAcrMSG, MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "PDF 注釈チェック") = MsgBoxResult.No Then Exit Sub
      pdfCheck = PDF_CHECK_FALSE
    End If
    ' When creation failed, AcroApp1 is Nothing, and the Resume Next still in force from above
    ' swallows the error from Exit.
    AcroApp1.Exit()
    AcroApp1 = Nothing
    On Error GoTo ErrorHandler
    If isExistAcro = True Then

      WshShell = CreateObject("WScript.Shell")
      FSOL = CreateObject("Scripting.FileSystemObject")
      On Error Resume Next
      ' If the registry read fails, acrobatPath stays empty and the no-Acrobat prompt below
      ' follows.
      acrobatPath = WshShell.RegRead(ACRO_REG_KEY)
      On Error GoTo ErrorHandler
      If Not acrobatPath = "" Then

        ' CheckAcro "1" skips the OS and version test and goes straight to the CheckExec decision.
        If CheckAcro = "1" Then

          ' pdfCheck "0" runs the annotation check and "1" skips it. CheckExec "1" always runs it,
          ' "3" never does, any other value asks, and an empty value skips it.
          checkExec = modCommon.GetIniFileData("PDFCheck", "CheckExec")
          If Not Len(checkExec) = 0 Then
            If checkExec = "1" Then
              pdfCheck = PDF_CHECK_TRUE
            Else
              If checkExec = "3" Then
                pdfCheck = PDF_CHECK_FALSE
              Else
                Dim rec As MsgBoxResult
                ' DefaultButton3 makes Cancel the default.
                rec = MsgBox(confMSG, MsgBoxStyle.YesNoCancel + MsgBoxStyle.Information + MsgBoxStyle.DefaultButton3, "PDF 注釈チェック")
                If rec = MsgBoxResult.Yes Then
                  pdfCheck = PDF_CHECK_TRUE
                Else
                  If rec = MsgBoxResult.No Then
                    pdfCheck = PDF_CHECK_FALSE
                  ElseIf rec = MsgBoxResult.Cancel Then
                    Exit Sub
                  End If
                End If
              End If
            End If
          Else
            pdfCheck = PDF_CHECK_FALSE
          End If
        Else
          ' The major version is the first dot-separated field of the file version, so a version
          ' starting "15." gives 15.
          Dim verAcro As Object = FSOL.GetFileVersion(acrobatPath)

          Dim acrobatMajorVer As Short = CShort(Split(verAcro, ".")(0))

          ' The three OS branches run the same CheckExec handling, and any major version of 15 or
          ' more enters one of them; only a lower version reaches the final Else, which offers to
          ' continue without the annotation check.
          If OSVal = "8.1" And acrobatMajorVer >= 15 Then


            checkExec = modCommon.GetIniFileData("PDFCheck", "CheckExec")
            If Not Len(checkExec) = 0 Then
              If checkExec = "1" Then
                pdfCheck = PDF_CHECK_TRUE
              Else
                If checkExec = "3" Then
                  pdfCheck = PDF_CHECK_FALSE
                Else
                  Dim rec As MsgBoxResult
                  rec = MsgBox(confMSG, MsgBoxStyle.YesNoCancel + MsgBoxStyle.Information + MsgBoxStyle.DefaultButton3, "PDF 注釈チェック")
                  If rec = MsgBoxResult.Yes Then
                    pdfCheck = PDF_CHECK_TRUE
                  Else
                    If rec = MsgBoxResult.No Then
                      pdfCheck = PDF_CHECK_FALSE
                    ElseIf rec = MsgBoxResult.Cancel Then
                      Exit Sub
                    End If
                  End If
                End If
              End If
            Else
              pdfCheck = PDF_CHECK_FALSE
            End If
          ElseIf OSVal = "10" And acrobatMajorVer >= 15 Then
            checkExec = modCommon.GetIniFileData("PDFCheck", "CheckExec")
            If Not Len(checkExec) = 0 Then
              If checkExec = "1" Then
                pdfCheck = PDF_CHECK_TRUE
              Else
                If checkExec = "3" Then
                  pdfCheck = PDF_CHECK_FALSE
                Else
                  Dim rec As MsgBoxResult
                  rec = MsgBox(confMSG, MsgBoxStyle.YesNoCancel + MsgBoxStyle.Information + MsgBoxStyle.DefaultButton3, "PDF 注釈チェック")
                  If rec = MsgBoxResult.Yes Then
                    pdfCheck = PDF_CHECK_TRUE
                  Else
                    If rec = MsgBoxResult.No Then
                      pdfCheck = PDF_CHECK_FALSE
                    ElseIf rec = MsgBoxResult.Cancel Then
                      Exit Sub
                    End If
                  End If
                End If
              End If
            Else
              pdfCheck = PDF_CHECK_FALSE
            End If
          ElseIf (OSVal <> "8.1" Or OSVal <> "10") And acrobatMajorVer >= 15 Then

            checkExec = modCommon.GetIniFileData("PDFCheck", "CheckExec")
            If Not Len(checkExec) = 0 Then
              If checkExec = "1" Then
                pdfCheck = PDF_CHECK_TRUE
              Else
                If checkExec = "3" Then
                  pdfCheck = PDF_CHECK_FALSE
                Else
                  Dim rec As MsgBoxResult
                  rec = MsgBox(confMSG, MsgBoxStyle.YesNoCancel + MsgBoxStyle.Information + MsgBoxStyle.DefaultButton3, "PDF 注釈チェック")
                  If rec = MsgBoxResult.Yes Then
                    pdfCheck = PDF_CHECK_TRUE
                  Else
                    If rec = MsgBoxResult.No Then
                      pdfCheck = PDF_CHECK_FALSE
                    ElseIf rec = MsgBoxResult.Cancel Then
                      Exit Sub
                    End If
                  End If
                End If
              End If
            Else
              pdfCheck = PDF_CHECK_FALSE
            End If
          Else
            If MsgBox(exitAcrMSG2, MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "PDF 注釈チェック") = MsgBoxResult.No Then Exit Sub
            pdfCheck = PDF_CHECK_FALSE
          End If
        End If
      Else
        If MsgBox(exitAcrMSG, MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "PDF 注釈チェック") = MsgBoxResult.No Then Exit Sub
        pdfCheck = PDF_CHECK_FALSE
      End If
      WshShell = Nothing
      FSOL = Nothing
    End If
		' eCTDNo and folderName are kept at module level, and frmMain_Load copies them back into
		' the text boxes.
		eCTDNo = Text1.Text
		folderName = Text2.Text
		frmResult.Show()
		frmResult.Cursor = System.Windows.Forms.Cursors.WaitCursor
		' onValid stays 1 while ValidCheck.exe runs and is reset to 0 on success and in
		' ErrorHandler.
		onValid = 1
		On Error Resume Next
		' Errors are ignored because these folders usually exist after the first run.
		FSO.CreateFolder((toolFolder & "\report"))
		FSO.CreateFolder((toolFolder & "\report\" & Text1.Text))
        On Error GoTo ErrorHandler
        Dim netUserName As Object = CreateObject("WScript.Network").UserName
    ' Slashes and colons from the date and time are replaced because they cannot appear in a file
    ' name, and this path is passed to ValidCheck.exe as the file to write.
    reportFile = toolFolder & "\report\" & Text1.Text & "\" & Replace(Today, "/", "-") & "_" & Replace(TimeOfDay, ":", "-") & ".csv"
    ' The five values are joined with "|" in this order: user, receipt number, folder, report
    ' path, pdfCheck.
    Shell("ValidCheck.exe " & netUserName & "|" & eCTDNo & "|" & folderName & "|" & reportFile & "|" & pdfCheck)
    Dim waitTime As Object

    ' Polls once per Sleep(1000) for up to 86400 rounds. Finding the file sets waitTime to 86400,
    ' and Next then moves past the limit, so the raise fires only when the count reaches 86400
    ' without the file.
    For waitTime = 1 To 86400

      System.Windows.Forms.Application.DoEvents()

      If waitTime = 86400 Then Err.Raise(513, , "レポートファイルを作成できませんでした。")

      If FSO.FileExists(reportFile) = True Then waitTime = 86400
        modCommon.Sleep(1000)
      Next

    On Error Resume Next
    ' The wildcard deletes every four-character subfolder of this receipt number's report folder;
    ' Resume Next covers the case where none match.
    FSO.DeleteFolder(toolFolder & "\report\" & eCTDNo & "\????", True)
    On Error GoTo ErrorHandler

    Dim tailMessage As String = "バリデーション結果：,"
    reportContents = String.Empty

    Dim reportData As Object = FSO.OpenTextFile(reportFile, 1)

    tempString = reportData.ReadAll
    reportData.Close()

    ' The report text is split around the result marker, and reportContents receives the status
    ' compared below; a False return means the report lacks the expected shape.
    If modCommon.divRange(tempString, tailMessage, vbCrLf, Result, reportContents, ValidMessage) = False Then
      Err.Raise(513, , "レポートファイルを正常に作成できませんでした。")
    ElseIf reportContents = "システムエラー" Then
      Err.Raise(513, , "バリデーション中にシステムエラーが発生しました。")
    ElseIf reportContents = "エラー" Or reportContents = "NG" Then
      ' OLE colour &HFF is red, because OLE colours are stored as blue-green-red.
      frmResult.Label3.ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF&)
    End If

    Dim reportTitle As String = System.Configuration.ConfigurationManager.AppSettings("reportTitle")
    ' Mode 2 overwrites the report, so it ends up holding the configured title line followed by
    ' the original content.
    reportData = FSO.OpenTextFile(reportFile, 2)
    reportData.WriteLine(reportTitle & vbCrLf & tempString)
    reportData.Close()
    onValid = 0
		'-- frmResult の項目設定
		frmResult.Command1.Enabled = True
		frmResult.Command2.Enabled = True
		frmResult.Command3.Enabled = True
		frmResult.Command4.Enabled = True
		frmResult.Label1.Text = "検証完了    " & "検証結果は以下の通りです。"
    frmResult.Label3.Text = reportContents
    frmResult.Cursor = System.Windows.Forms.Cursors.Default
    ' Only the main window is hidden, leaving frmResult on screen with its buttons enabled.
    Hide()
    FSO = Nothing
    Exit Sub
' Every raised error ends here, restoring the idle state and cursor before the description is
' shown.
ErrorHandler:
    onValid = 0
    frmResult.Cursor = System.Windows.Forms.Cursors.Default
    MsgBox(Err.Description)
  End Sub

  Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
    Close()
  End Sub


  Private Sub frmMain_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
    On Error Resume Next

      ' GetProcessesByName returns every process with this name, including this one, so an upper
      ' bound other than 0 means another copy is running and this one ends.
      If UBound(Diagnostics.Process.GetProcessesByName(Diagnostics.Process.GetCurrentProcess.ProcessName)) <> 0 Then End

      ' Creating the MSXML 6.0 document only probes that it is installed; under Resume Next, a
      ' failure is seen in Err.Number.
      CreateObject("MSXML2.DOMDocument.6.0")
      If Err.Number <> 0 Then
        MsgBox("MSXML6.0をインストールしてから再度実行してください。", MsgBoxStyle.Critical)
      End If

    ' Err.Number is still set after the message box, so the program ends when MSXML 6.0 is
    ' missing.
    If Err.Number <> 0 Then End
    Text1.Text = eCTDNo
    Text2.Text = folderName
    Dim val As Object
        If Command() = "-forScreenCapture" Then
            val = "XX.XX"
        Else
            val = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor
        End If
        Me.Text = My.Application.Info.Title
    End Sub
End Class
