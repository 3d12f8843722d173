''' <summary>
''' The password check before a delete. OK with the current password returns DialogResult.Yes,
''' which the callers take as leave to delete; Cancel returns DialogResult.Cancel.
''' </summary>
Public Class frmPassword

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmPassword_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = g_Setting.Font
        Me.lblMes.Text = g_ClsAppMessage.GetMessage("Message706")
        Me.txtPassword.Text = ""
        Me.btnOK.Text = g_ClsAppMessage.GetMessage("Message702")
        Me.btnCancel.Text = g_ClsAppMessage.GetMessage("Message701") ' "Cancel"
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' An empty or wrong password keeps the dialog open.
        If Me.txtPassword.Text = g_Setting.Password Then
            Me.DialogResult = DialogResult.Yes
        Else
            MessageBox.Show(g_ClsAppMessage.GetMessage("Message009"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txtPassword.SelectAll()
            Me.txtPassword.Focus()
        End If
    End Sub

End Class
