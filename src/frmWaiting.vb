''' <summary>
''' Shows a message from the shared message catalog, in the application font, while files are read.
''' </summary>
Public Class frmWaiting
	Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()

		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()

	End Sub

	Private Sub frmWaiting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Me.Font = g_Setting.Font
		lblMsg.Text = g_ClsAppMessage.GetMessage("Message612")
	End Sub
End Class
