Imports SMUSBVIEW.General

Public Class StartTests
    Private ReadOnly Ini As String = Path.Combine(Program.Folder, "SMUSBVIEW.ini")

    <Fact>
    Public Sub FirstStartWritesIniCreatesDatabaseAndOpensMainWindow()
        Fresh()
        Dim tableState As Integer
        Assert.True(Run(Sub(f)
                            Dim con As New OleDbCon(g_LogDataLocation, MDB_PASSWORD, 1000, 10)
                            tableState = con.chkTable("GASNAME6", "USB")
                            con.Disconnect()
                        End Sub))
        Assert.Equal(Message("Message010"), Dialogs(0))
        Dim text As String = File.ReadAllText(Ini)
        Assert.Contains("FontSize=11.25", text)
        Assert.Contains("SerialNo=True", text)
        Assert.Contains("SMUSB=" & g_Setting.PassChypher(g_Setting.PassChypher("ABCDE")), text)
        Assert.Equal(1, tableState)
    End Sub
End Class
