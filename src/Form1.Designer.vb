Partial Public Class Form1
	Inherits System.Windows.Forms.Form

	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer

	'メモ : 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	Friend WithEvents but_Go As System.Windows.Forms.Button
	Friend WithEvents but_Cancel As System.Windows.Forms.Button
	Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Friend WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents lbl_Path As System.Windows.Forms.Label
	Friend WithEvents Label1 As System.Windows.Forms.Label
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form1))
		Me.but_Go = New System.Windows.Forms.Button()
		Me.but_Cancel = New System.Windows.Forms.Button()
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
		Me.lbl_Path = New System.Windows.Forms.Label()
		Me.Button1 = New System.Windows.Forms.Button()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.SuspendLayout()
		'
		'but_Go
		'
		Me.but_Go.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.but_Go.Location = New System.Drawing.Point(136, 192)
		Me.but_Go.Name = "but_Go"
		Me.but_Go.Size = New System.Drawing.Size(112, 32)
		Me.but_Go.TabIndex = 0
		Me.but_Go.Text = "実行"
		'
		'but_Cancel
		'
		Me.but_Cancel.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.but_Cancel.Location = New System.Drawing.Point(256, 192)
		Me.but_Cancel.Name = "but_Cancel"
		Me.but_Cancel.Size = New System.Drawing.Size(112, 32)
		Me.but_Cancel.TabIndex = 1
		Me.but_Cancel.Text = "閉じる"
		'
		'ProgressBar1
		'
		Me.ProgressBar1.Location = New System.Drawing.Point(8, 160)
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(360, 24)
		Me.ProgressBar1.TabIndex = 2
		'
		'lbl_Path
		'
		Me.lbl_Path.BackColor = System.Drawing.Color.White
		Me.lbl_Path.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lbl_Path.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lbl_Path.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.lbl_Path.Location = New System.Drawing.Point(8, 32)
		Me.lbl_Path.Name = "lbl_Path"
		Me.lbl_Path.Size = New System.Drawing.Size(360, 80)
		Me.lbl_Path.TabIndex = 3
		Me.lbl_Path.Text = "C:\Dornenia\SpVer5\Database\Sp_dbv50.mdb"
		'
		'Button1
		'
		Me.Button1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Button1.Location = New System.Drawing.Point(280, 120)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(88, 32)
		Me.Button1.TabIndex = 4
		Me.Button1.Text = "参照"
		'
		'Label1
		'
		Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label1.ForeColor = System.Drawing.Color.Red
		Me.Label1.Location = New System.Drawing.Point(8, 8)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(112, 24)
		Me.Label1.TabIndex = 5
		Me.Label1.Text = "※ファイルパス"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Form1
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
		Me.ClientSize = New System.Drawing.Size(376, 230)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.Button1)
		Me.Controls.Add(Me.lbl_Path)
		Me.Controls.Add(Me.ProgressBar1)
		Me.Controls.Add(Me.but_Cancel)
		Me.Controls.Add(Me.but_Go)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.Name = "Form1"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "媒体種別変換"
		Me.ResumeLayout(False)

	End Sub

End Class
