Imports System.Drawing
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' The window program started as its user starts it (from the program folder, with USERPROFILE set),
''' driven through its forms. Needs an X display (DISPLAY).
''' </summary>
Public Class WindowTests
    ''' <summary>
    ''' Runs the program in a domain of its own, based in the program folder, on a receipt folder, with
    ''' the Acrobat stand-in registered (as the README says) and CheckExec=3, so that 検証 asks nothing.
    ''' </summary>
    Private Shared Sub WithProgram(test As Action(Of Receipt, Window, Thread), Optional setup As Action(Of Receipt) = Nothing)
        Dim r As New Receipt()
        setup?.Invoke(r)
        r.Run()
        File.WriteAllText(Path.Combine(r.Home, "eCTD検証ツール", "ValidCheck.ini"), "[PDFCheck]" & vbCrLf & "CheckExec=3" & vbCrLf)
        Dim acro = Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\Acrobat.exe")
        Dim oldAcro = acro.GetValue(""), oldDir = Environment.CurrentDirectory, oldHome = Environment.GetEnvironmentVariable("USERPROFILE")
        acro.SetValue("", Path.Combine(Receipt.ProgramFolder, "Stubs.dll"))
        acro.Flush()
        Environment.CurrentDirectory = Receipt.ProgramFolder
        Environment.SetEnvironmentVariable("USERPROFILE", r.Home)
        Dim domain = AppDomain.CreateDomain("eCTDValidTool", Nothing, New AppDomainSetup With {
            .ApplicationBase = Receipt.ProgramFolder, .ConfigurationFile = Path.Combine(Receipt.ProgramFolder, "eCTDValidTool.exe.config")})
        Dim program As New Thread(Sub() domain.ExecuteAssembly(Path.Combine(Receipt.ProgramFolder, "eCTDValidTool.exe")))
        program.SetApartmentState(ApartmentState.STA)
        program.IsBackground = True
        program.Start()
        Dim w = CType(domain.CreateInstanceFromAndUnwrap(GetType(Window).Assembly.Location, GetType(Window).FullName), Window)
        Try
            test(r, w, program)
        Finally
            If program.IsAlive Then w.Quit()
            program.Join(10000)
            If oldAcro Is Nothing Then acro.DeleteValue("") Else acro.SetValue("", oldAcro)
            acro.Flush()
            Environment.CurrentDirectory = oldDir
            Environment.SetEnvironmentVariable("USERPROFILE", oldHome)
            Directory.Delete(r.Home, True)
        End Try
    End Sub

    <Fact>
    Public Sub ValidationShowsTheVerdictAndWritesTheReport()
        ' A wrong checksum makes the verdict NG, shown in red.
        WithProgram(Sub(r, w, program)
                        Dim shown = w.Validate("180309001", r.Folder.Replace("/", "\"))
                        Assert.Equal({"eCTDValidTool", "False", "eCTDValidTool - 検証結果", "検証完了    検証結果は以下の通りです。", "NG", "True"}, shown.Take(6))
                        Dim report = File.ReadAllLines(shown(6).Replace("\", "/"))
                        Dim title = XDocument.Load(Path.Combine(Receipt.ProgramFolder, "eCTDValidTool.exe.config")).Descendants("add").Single(Function(a) a.@key = "reportTitle").@value
                        Assert.Equal(title, report(0))
                        Assert.Equal("NG", Receipt.Verdict(report))
                        Assert.Equal({"0000:16_01"}, Receipt.Found(report, "16_01"))
                    End Sub, Sub(r) r.Index(0).Descendants("leaf").Last().@checksum = "0")
    End Sub

    <Fact>
    Public Sub BackShowsTheMainWindowWithItsInputs()
        WithProgram(Sub(r, w, program)
                        Dim folder = r.Folder.Replace("/", "\")
                        Assert.Equal("ワーニング", w.Validate("180309001", folder)(4))
                        Assert.Equal({"True", "180309001", folder}, w.Back())
                    End Sub)
    End Sub

    <Fact>
    Public Sub CloseEndsTheProgram()
        WithProgram(Sub(r, w, program)
                        w.Validate("180309001", r.Folder.Replace("/", "\"))
                        w.Close()
                        Assert.True(program.Join(10000))
                    End Sub)
    End Sub

    <Fact>
    Public Sub SystemErrorIsShownAndEndsTheValidation()
        WithProgram(Sub(r, w, program)
                        ' index-md5.txt is a folder: ValidCheck reports システムエラー.
                        File.Delete(Path.Combine(r.Seq(0), "index-md5.txt"))
                        Directory.CreateDirectory(Path.Combine(r.Seq(0), "index-md5.txt"))
                        Assert.Equal({"バリデーション中にシステムエラーが発生しました。", "0", "True", "True"}, w.ValidateToMessage("180309001", r.Folder.Replace("/", "\")))
                    End Sub)
    End Sub

    <Fact>
    Public Sub SecondStartEndsAtOnce()
        ' Started as the README says: Mono under the program's name, from the program folder.
        Dim start = Function() Process.Start(New ProcessStartInfo(Path.Combine(Receipt.ProgramFolder, "eCTDValidTool"), "eCTDValidTool.exe") With {
            .WorkingDirectory = Receipt.ProgramFolder, .UseShellExecute = False})
        Using first = start()
            Thread.Sleep(5000)
            Using second = start()
                Assert.True(second.WaitForExit(10000))
            End Using
            Assert.False(first.HasExited)
            first.Kill()
        End Using
    End Sub
End Class

''' <summary>In the program's domain: each step runs on the program's thread, where its default form instances live.</summary>
Public Class Window
    Inherits MarshalByRefObject
    Private main As Form

    Private Function OnProgram(Of T)(steps As Func(Of T)) As T
        ' Mono marks the form as the program thread's once its window is made, after frmMain_Load.
        For i = 1 To 300
            main = If(main, Application.OpenForms("frmMain"))
            If main IsNot Nothing AndAlso main.InvokeRequired Then Exit For
            Thread.Sleep(100)
        Next
        Return CType(main.Invoke(steps), T)
    End Function

    ''' <summary>Enters the inputs and presses 検証: the titles, main window shown, result texts, red verdict, report file.</summary>
    Public Function Validate(number As String, folder As String) As String()
        Return OnProgram(Function()
                             Dim m = eCTDValidTool.My.MyProject.Forms.frmMain, r = eCTDValidTool.My.MyProject.Forms.frmResult
                             Dim title = m.Text
                             m.Text1.Text = number
                             m.Text2.Text = folder
                             m.Command3.PerformClick()
                             Return {title, m.Visible.ToString(), r.Text, r.Label1.Text, r.Label3.Text,
                                     (r.Label3.ForeColor.ToArgb() = Color.Red.ToArgb()).ToString(), CStr(eCTDValidTool.modCommon.reportFile)}
                         End Function)
    End Function

    ''' <summary>Presses 検証 where it ends in a message box and closes that: its text, onValid, the result window's cursor the default one, main window shown.</summary>
    Public Function ValidateToMessage(number As String, folder As String) As String()
        OnProgram(Function()
                      Dim m = eCTDValidTool.My.MyProject.Forms.frmMain
                      m.Text1.Text = number
                      m.Text2.Text = folder
                      m.BeginInvoke(New MethodInvoker(AddressOf m.Command3.PerformClick))
                      Return True
                  End Function)
        Dim box As Form = Nothing
        For i = 1 To 600
            box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
            If box IsNot Nothing Then Exit For
            Thread.Sleep(100)
        Next
        Dim text = CStr(box.Invoke(Function()
                                       box.Close()
                                       Return box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)
                                   End Function))
        Return OnProgram(Function() {text, CStr(eCTDValidTool.modCommon.onValid), (eCTDValidTool.My.MyProject.Forms.frmResult.Cursor = Cursors.Default).ToString(),
                                     eCTDValidTool.My.MyProject.Forms.frmMain.Visible.ToString()})
    End Function

    ''' <summary>Presses 戻る: the main window shown, its inputs.</summary>
    Public Function Back() As String()
        Return OnProgram(Function()
                             eCTDValidTool.My.MyProject.Forms.frmResult.Command3.PerformClick()
                             Dim m = eCTDValidTool.My.MyProject.Forms.frmMain
                             Return {m.Visible.ToString(), m.Text1.Text, m.Text2.Text}
                         End Function)
    End Function

    ''' <summary>Presses 閉じる on the result window.</summary>
    Public Sub Close()
        OnProgram(Function()
                      eCTDValidTool.My.MyProject.Forms.frmResult.Command4.PerformClick()
                      Return True
                  End Function)
    End Sub

    Public Sub Quit()
        main?.BeginInvoke(New MethodInvoker(AddressOf Application.Exit))
    End Sub
End Class
