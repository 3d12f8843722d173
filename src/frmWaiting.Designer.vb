Partial Class frmWaiting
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

	Friend WithEvents lblMsg As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.lblMsg = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'lblMsg
		'
		Me.lblMsg.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.lblMsg.Location = New System.Drawing.Point(28, 26)
		Me.lblMsg.Name = "lblMsg"
		Me.lblMsg.Size = New System.Drawing.Size(336, 24)
		Me.lblMsg.TabIndex = 0
		Me.lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'frmWaiting
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(8, 20)
		Me.ClientSize = New System.Drawing.Size(392, 77)
		Me.ControlBox = False
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblMsg})
		Me.Font = New System.Drawing.Font("Tahoma", 12.0!)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmWaiting"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Single Module Data Viewer"
		Me.TopMost = True
		Me.ResumeLayout(False)

	End Sub
End Class
