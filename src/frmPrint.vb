''' <summary>
''' The print settings dialog opened before each print: the printer and the font of a copy of
''' g_Setting in a property grid. OK copies both back into g_Setting; Cancel returns
''' DialogResult.Cancel and the caller prints nothing.
''' </summary>
Public Class frmPrint
    Private m_Setting As Setting

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmPrint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = g_Setting.Font
        Me.btnOK.Text = g_ClsAppMessage.GetMessage("Message702")
        Me.btnCancel.Text = g_ClsAppMessage.GetMessage("Message701") ' "Cancel"
        m_Setting = g_Setting.Clone()
        Me.pgdSetting.SelectedObject = m_Setting
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Only the printer and the font are edited here, so only they are copied back.
        g_Setting.Printer = m_Setting.Printer
        g_Setting.Font = m_Setting.Font
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
