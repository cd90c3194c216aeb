<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
#Region "Windows フォーム デザイナによって生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Text2 As System.Windows.Forms.TextBox
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents Text1 As System.Windows.Forms.TextBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents DB020 As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
      Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
      Me.Command4 = New System.Windows.Forms.Button
      Me.Command3 = New System.Windows.Forms.Button
      Me.Frame3 = New System.Windows.Forms.GroupBox
      Me.Frame2 = New System.Windows.Forms.GroupBox
      Me.Command2 = New System.Windows.Forms.Button
      Me.Text2 = New System.Windows.Forms.TextBox
      Me.Label4 = New System.Windows.Forms.Label
      Me.Label3 = New System.Windows.Forms.Label
      Me.Frame1 = New System.Windows.Forms.GroupBox
      Me.Text1 = New System.Windows.Forms.TextBox
      Me.Label2 = New System.Windows.Forms.Label
      Me.Label1 = New System.Windows.Forms.Label
      Me.Command1 = New System.Windows.Forms.Button
      Me.DB020 = New System.Windows.Forms.Label
      Me.Frame2.SuspendLayout()
      Me.Frame1.SuspendLayout()
      Me.SuspendLayout()
      '
      'Command4
      '
      Me.Command4.BackColor = System.Drawing.SystemColors.Control
      Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
      Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
      Me.Command4.Location = New System.Drawing.Point(320, 248)
      Me.Command4.Name = "Command4"
      Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.Command4.Size = New System.Drawing.Size(121, 25)
      Me.Command4.TabIndex = 4
      Me.Command4.Text = "閉じる"
      Me.Command4.UseVisualStyleBackColor = False
      '
      'Command3
      '
      Me.Command3.BackColor = System.Drawing.SystemColors.Control
      Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
      Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
      Me.Command3.Location = New System.Drawing.Point(184, 248)
      Me.Command3.Name = "Command3"
      Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.Command3.Size = New System.Drawing.Size(121, 25)
      Me.Command3.TabIndex = 3
      Me.Command3.Text = "検証"
      Me.Command3.UseVisualStyleBackColor = False
      '
      'Frame3
      '
      Me.Frame3.BackColor = System.Drawing.SystemColors.Control
      Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
      Me.Frame3.Location = New System.Drawing.Point(16, 224)
      Me.Frame3.Name = "Frame3"
      Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.Frame3.Size = New System.Drawing.Size(425, 9)
      Me.Frame3.TabIndex = 12
      Me.Frame3.TabStop = False
      '
      'Frame2
      '
      Me.Frame2.BackColor = System.Drawing.SystemColors.Control
      Me.Frame2.Controls.Add(Me.Command2)
      Me.Frame2.Controls.Add(Me.Text2)
      Me.Frame2.Controls.Add(Me.Label4)
      Me.Frame2.Controls.Add(Me.Label3)
      Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
      Me.Frame2.Location = New System.Drawing.Point(16, 136)
      Me.Frame2.Name = "Frame2"
      Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.Frame2.Size = New System.Drawing.Size(425, 73)
      Me.Frame2.TabIndex = 9
      Me.Frame2.TabStop = False
      '
      'Command2
      '
      Me.Command2.BackColor = System.Drawing.SystemColors.Control
      Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
      Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
      Me.Command2.Location = New System.Drawing.Point(368, 20)
      Me.Command2.Name = "Command2"
      Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.Command2.Size = New System.Drawing.Size(51, 25)
      Me.Command2.TabIndex = 2
      Me.Command2.Text = "参照..."
      Me.Command2.UseVisualStyleBackColor = False
      '
      'Text2
      '
      Me.Text2.AcceptsReturn = True
      Me.Text2.BackColor = System.Drawing.SystemColors.Window
      Me.Text2.Cursor = System.Windows.Forms.Cursors.IBeam
      Me.Text2.ForeColor = System.Drawing.SystemColors.WindowText
      Me.Text2.Location = New System.Drawing.Point(112, 23)
      Me.Text2.MaxLength = 0
      Me.Text2.Name = "Text2"
      Me.Text2.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.Text2.Size = New System.Drawing.Size(249, 19)
      Me.Text2.TabIndex = 1
      '
      'Label4
      '
      Me.Label4.BackColor = System.Drawing.SystemColors.Control
      Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
      Me.Label4.ForeColor = System.Drawing.Color.Red
      Me.Label4.Location = New System.Drawing.Point(16, 24)
      Me.Label4.Name = "Label4"
      Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.Label4.Size = New System.Drawing.Size(89, 33)
      Me.Label4.TabIndex = 11
      Me.Label4.Text = "入力eCTD受付番号フォルダ ："
      Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      '
      'Label3
      '
      Me.Label3.BackColor = System.Drawing.SystemColors.Control
      Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
      Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
      Me.Label3.Location = New System.Drawing.Point(112, 48)
      Me.Label3.Name = "Label3"
      Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.Label3.Size = New System.Drawing.Size(297, 17)
      Me.Label3.TabIndex = 10
      Me.Label3.Text = "入力例：C:\ectd\180309001"
      '
      'Frame1
      '
      Me.Frame1.BackColor = System.Drawing.SystemColors.Control
      Me.Frame1.Controls.Add(Me.Text1)
      Me.Frame1.Controls.Add(Me.Label2)
      Me.Frame1.Controls.Add(Me.Label1)
      Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
      Me.Frame1.Location = New System.Drawing.Point(16, 48)
      Me.Frame1.Name = "Frame1"
      Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.Frame1.Size = New System.Drawing.Size(425, 73)
      Me.Frame1.TabIndex = 5
      Me.Frame1.TabStop = False
      '
      'Text1
      '
      Me.Text1.AcceptsReturn = True
      Me.Text1.BackColor = System.Drawing.SystemColors.Window
      Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
      Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
      Me.Text1.Location = New System.Drawing.Point(112, 23)
      Me.Text1.MaxLength = 20
      Me.Text1.Name = "Text1"
      Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.Text1.Size = New System.Drawing.Size(249, 19)
      Me.Text1.TabIndex = 0
      '
      'Label2
      '
      Me.Label2.BackColor = System.Drawing.SystemColors.Control
      Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
      Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
      Me.Label2.Location = New System.Drawing.Point(112, 48)
      Me.Label2.Name = "Label2"
      Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.Label2.Size = New System.Drawing.Size(297, 17)
      Me.Label2.TabIndex = 8
      Me.Label2.Text = "入力例：180309001"
      '
      'Label1
      '
      Me.Label1.BackColor = System.Drawing.SystemColors.Control
      Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
      Me.Label1.ForeColor = System.Drawing.Color.Red
      Me.Label1.Location = New System.Drawing.Point(12, 25)
      Me.Label1.Name = "Label1"
      Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.Label1.Size = New System.Drawing.Size(96, 17)
      Me.Label1.TabIndex = 7
      Me.Label1.Text = "eCTD受付番号 ："
      '
      'Command1
      '
      Me.Command1.BackColor = System.Drawing.SystemColors.Control
      Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
      Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
      Me.Command1.Location = New System.Drawing.Point(320, 16)
      Me.Command1.Name = "Command1"
      Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.Command1.Size = New System.Drawing.Size(121, 25)
      Me.Command1.TabIndex = 6
      Me.Command1.Text = "操作マニュアル表示"
      Me.Command1.UseVisualStyleBackColor = False
      '
      'DB020
      '
      Me.DB020.BackColor = System.Drawing.SystemColors.Control
      Me.DB020.Cursor = System.Windows.Forms.Cursors.Default
      Me.DB020.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
      Me.DB020.ForeColor = System.Drawing.SystemColors.ControlText
      Me.DB020.Location = New System.Drawing.Point(16, 264)
      Me.DB020.Name = "DB020"
      Me.DB020.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.DB020.Size = New System.Drawing.Size(41, 9)
      Me.DB020.TabIndex = 13
      Me.DB020.Text = "DB010"
      '
      'frmMain
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.BackColor = System.Drawing.SystemColors.Control
      Me.ClientSize = New System.Drawing.Size(457, 289)
      Me.Controls.Add(Me.Command4)
      Me.Controls.Add(Me.Command3)
      Me.Controls.Add(Me.Frame3)
      Me.Controls.Add(Me.Frame2)
      Me.Controls.Add(Me.Frame1)
      Me.Controls.Add(Me.Command1)
      Me.Controls.Add(Me.DB020)
      Me.Cursor = System.Windows.Forms.Cursors.Default
      Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
      Me.Location = New System.Drawing.Point(4, 30)
      Me.Name = "frmMain"
      Me.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
      Me.Frame2.ResumeLayout(False)
      Me.Frame2.PerformLayout()
      Me.Frame1.ResumeLayout(False)
      Me.Frame1.PerformLayout()
      Me.ResumeLayout(False)

   End Sub
#End Region
End Class
