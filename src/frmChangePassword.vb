''' <summary>
''' Runs a password change through a single button whose caption records the current step: check the
''' current password, enter a new one, then confirm it. Each step clears the text box and sets the
''' label and caption to the next step's messages. Load sets up the first step. The new password is
''' kept in newPass between the second and third clicks. If the confirmation matches, it is written
''' to g_Setting.Password and the dialog closes with OK.
''' </summary>
Public Class frmChangePassword
    ''' <summary>
    ''' Holds the new password from the second step until the confirm step compares against it.
    ''' </summary>
    Dim newPass As String

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmChangePassword_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Me.Font = g_Setting.Font
        Me.lblMes.Text = g_ClsAppMessage.GetMessage("Message706")
        Me.txtPassword.Text = ""
        Me.btnChange.Text = g_ClsAppMessage.GetMessage("Message707")
        Me.btnCancel.Text = g_ClsAppMessage.GetMessage("Message701") ' "Cancel"

    End Sub

    Private Sub btnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChange.Click
        Dim Capt As String
        Capt = btnChange.Text
        ' The caption is the only step marker, so each case compares it with the message text that
        ' the previous step put on the button.
        Select Case Capt
            ' Returns the form to the first step, which asks for the current password again.
            Case g_ClsAppMessage.GetMessage("Message702")
                Me.lblMes.Text = g_ClsAppMessage.GetMessage("Message706")
                Me.txtPassword.Text = ""
                Me.btnChange.Text = g_ClsAppMessage.GetMessage("Message707")
                Me.txtPassword.Focus()
            Case g_ClsAppMessage.GetMessage("Message707") ' Change Password
                ' Empty input gets the same error message as a wrong current password.
                If Len(Me.txtPassword.Text) <> 0 Then
                    If Me.txtPassword.Text = g_Setting.Password Then
                        Me.lblMes.Text = g_ClsAppMessage.GetMessage("Message708")
                        Me.txtPassword.Text = ""
                        Me.btnChange.Text = g_ClsAppMessage.GetMessage("Message703")
                        Me.txtPassword.Focus()
                    Else
                        MessageBox.Show(g_ClsAppMessage.GetMessage("Message009"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Me.txtPassword.SelectAll()
                    End If
                Else
                    MessageBox.Show(g_ClsAppMessage.GetMessage("Message009"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.txtPassword.Focus()
                End If
            Case g_ClsAppMessage.GetMessage("Message703")
                If Len(Me.txtPassword.Text) <> 0 Then
                    Me.lblMes.Text = g_ClsAppMessage.GetMessage("Message709")
                    newPass = Me.txtPassword.Text
                    Me.txtPassword.Text = ""
                    Me.btnChange.Text = g_ClsAppMessage.GetMessage("Message704")
                    Me.txtPassword.Focus()
                Else
                    MessageBox.Show(g_ClsAppMessage.GetMessage("Message009"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.txtPassword.Focus()
                End If
            Case g_ClsAppMessage.GetMessage("Message704")
                ' On a mismatch the caption stays on the confirm step, so the next click compares
                ' against the same newPass again.
                If Me.txtPassword.Text = newPass Then
                    g_Setting.Password = Me.txtPassword.Text
                    ' Setting DialogResult closes a form shown with ShowDialog and returns OK to
                    ' the caller.
                    Me.DialogResult = DialogResult.OK
                Else
                    MsgBox(g_ClsAppMessage.GetMessage("Message715"), MsgBoxStyle.Critical, g_ClsAppMessage.GetMessage("Message714"))
                    Me.txtPassword.Text = ""
                End If
        End Select

    End Sub

End Class
