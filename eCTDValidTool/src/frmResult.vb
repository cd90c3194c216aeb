' Backs the result window's buttons: open the manual PDF beside the executable, open reportFile,
' return to frmMain, or close both forms. Closing asks for confirmation while onValid is set.
Option Strict Off
Option Explicit On
Friend Class frmResult
	Inherits System.Windows.Forms.Form
	
	Private Sub Command1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command1.Click
        CreateObject("WScript.Shell").Run(IO.Path.Combine(My.Application.Info.DirectoryPath, "manual.pdf"))

    End Sub
	
	Private Sub Command2_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command2.Click

        ' A failed Run sets Err instead of throwing, so the lines below can try Notepad.
        On Error Resume Next
        CreateObject("Wscript.Shell").Run(reportFile)

        If Err.Number <> 0 Then Err.Clear() : Shell("notepad " & reportFile, AppWinStyle.NormalFocus)
        ' Reached only if both the associated program and Notepad failed.
        If Err.Number <> 0 Then MsgBox(reportFile & "をメモ帳でオープンできません。", vbCritical)

        Err.Clear()

    End Sub
	
	Private Sub Command3_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command3.Click
		
			Me.Close()

			frmMain.Show()
		
	End Sub
	
	Private Sub Command4_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command4.Click
		
			Me.Close()
			frmMain.Close()
		
	End Sub
	
    Private Sub frmResult_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load

        Me.Text = My.Application.Info.Title & Me.Text

    End Sub

	    Private Sub frmResult_FormClosing(ByVal eventSender As Object, ByVal eventArgs As FormClosingEventArgs) Handles MyBase.FormClosing
        Dim cancel As Boolean = eventArgs.Cancel
        If onValid Then
            ' Yes runs End, which stops the whole process at once; No cancels the close so the
            ' form stays open.
            If MsgBox("本当に検証ツールを終了してよろしいですか？", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then End Else cancel = True
        End If
		eventArgs.Cancel = cancel
	End Sub
End Class
