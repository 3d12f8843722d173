Partial Class frmRead
  Inherits System.Windows.Forms.Form

  'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Windows フォーム デザイナーで必要です。
  Private components As System.ComponentModel.IContainer

  Friend WithEvents List1 As System.Windows.Forms.CheckedListBox
  Friend WithEvents Dir1 As Microsoft.VisualBasic.Compatibility.VB6.DirListBox
  Friend WithEvents Drive1 As Microsoft.VisualBasic.Compatibility.VB6.DriveListBox
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents chkAll As System.Windows.Forms.CheckBox
  Friend WithEvents cmdRead As System.Windows.Forms.Button
  Friend WithEvents cmdCancel As System.Windows.Forms.Button

  '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
  'Windows フォーム デザイナを使用して変更できます。  
  'コード エディタは使用しないでください。
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.List1 = New System.Windows.Forms.CheckedListBox
    Me.Dir1 = New Microsoft.VisualBasic.Compatibility.VB6.DirListBox
    Me.Drive1 = New Microsoft.VisualBasic.Compatibility.VB6.DriveListBox
    Me.GroupBox1 = New System.Windows.Forms.GroupBox
    Me.cmdCancel = New System.Windows.Forms.Button
    Me.cmdRead = New System.Windows.Forms.Button
    Me.chkAll = New System.Windows.Forms.CheckBox
    Me.GroupBox1.SuspendLayout()
    Me.SuspendLayout()
    '
    'List1
    '
    Me.List1.Location = New System.Drawing.Point(240, 12)
    Me.List1.Name = "List1"
    Me.List1.Size = New System.Drawing.Size(272, 290)
    Me.List1.TabIndex = 2
    '
    'Dir1
    '
    Me.Dir1.IntegralHeight = False
    Me.Dir1.Location = New System.Drawing.Point(11, 42)
    Me.Dir1.Name = "Dir1"
    Me.Dir1.Size = New System.Drawing.Size(218, 260)
    Me.Dir1.TabIndex = 4
    '
    'Drive1
    '
    Me.Drive1.Location = New System.Drawing.Point(11, 12)
    Me.Drive1.Name = "Drive1"
    Me.Drive1.Size = New System.Drawing.Size(219, 28)
    Me.Drive1.TabIndex = 5
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdCancel, Me.cmdRead, Me.chkAll})
    Me.GroupBox1.Location = New System.Drawing.Point(11, 305)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(499, 79)
    Me.GroupBox1.TabIndex = 6
    Me.GroupBox1.TabStop = False
    '
    'cmdCancel
    '
    Me.cmdCancel.Location = New System.Drawing.Point(369, 44)
    Me.cmdCancel.Name = "cmdCancel"
    Me.cmdCancel.Size = New System.Drawing.Size(89, 25)
    Me.cmdCancel.TabIndex = 2
    Me.cmdCancel.Text = "Cancel"
    '
    'cmdRead
    '
    Me.cmdRead.Enabled = False
    Me.cmdRead.Location = New System.Drawing.Point(255, 44)
    Me.cmdRead.Name = "cmdRead"
    Me.cmdRead.Size = New System.Drawing.Size(89, 25)
    Me.cmdRead.TabIndex = 1
    Me.cmdRead.Text = "Apply"
    '
    'chkAll
    '
    Me.chkAll.Location = New System.Drawing.Point(235, 18)
    Me.chkAll.Name = "chkAll"
    Me.chkAll.Size = New System.Drawing.Size(134, 20)
    Me.chkAll.TabIndex = 0
    Me.chkAll.Text = "Check All"
    '
    'frmRead
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(8, 20)
    Me.ClientSize = New System.Drawing.Size(525, 391)
    Me.ControlBox = False
    Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox1, Me.Drive1, Me.Dir1, Me.List1})
    Me.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.Name = "frmRead"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Import"
    Me.TopMost = True
    Me.GroupBox1.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
End Class
