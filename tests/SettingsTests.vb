''' <summary>Change the password, Compact and Exit.</summary>
Public Class SettingsTests
    ''' <summary>
    ''' The tests read this settings file after a run to check what the program wrote to it.
    ''' </summary>
    Private ReadOnly Ini As String = Path.Combine(Program.Folder, "SMUSBVIEW.ini")

    <Fact>
    Public Sub ChangePasswordChecksTheCurrentOneAndTheRepeatAndGuardsDeletes()
        Fresh()
        Dim passwords As New List(Of String)
        Dim rows As Integer
        ' The responses after the action answer, in order, the dialogs that the run opens. The
        ' expected sequence on the next assertion shows that "wrong" is refused with Message009,
        ' and that two different new passwords bring Message715. The later delete asks through
        ' frmPassword and is cancelled, so the row is kept.
        Run(Sub(f)
                Import(Record("S1", "2020/05/12 10:30:00", "CALIBRATION"))
                PressKey(f, Keys.F5)
                f.tvwHistory.SelectedNode = Node(f, "S1")
                f.mniChangePasswordTree.PerformClick()
                ' The password is captured right after the change and before the delete, so the
                ' list holds only the value the change produced.
                passwords.Add(g_Setting.Password)
                f.mniDeleteTree.PerformClick()
                rows = Count()
            End Sub, Type("wrong"), Type("ABCDE"), Type("NEW1"), Type("NEW2"), Type("NEW1"), Type("ABCDE"), CancelForm())
        Assert.Equal({Message("Message010"), "frmChangePassword", Message("Message009"), "frmChangePassword", "frmChangePassword", "frmChangePassword",
                      Message("Message715"), "frmChangePassword", "frmPassword", Message("Message009"), "frmPassword", Message("Message013")}, Dialogs.ToArray())
        Assert.Equal({"NEW1"}, passwords.ToArray())
        Assert.Equal(1, rows)
        ' The stored entry is PassChypher applied twice, so the expected text is built the same
        ' way.
        Assert.Contains("SMUSB=" & g_Setting.PassChypher(g_Setting.PassChypher("NEW1")), File.ReadAllText(Ini))

        ' A second run starts from the written file, so reading the password again shows that it
        ' survived a restart.
        Run(Sub(f) passwords.Add(g_Setting.Password))
        Assert.Equal("NEW1", passwords.Last())
    End Sub

    <Fact>
    Public Sub DeleteKeyCompactsTheDatabaseAndKeepsTheOldFile()
        Fresh()
        Dim rows As Integer
        Dim tree As String() = Nothing
        Run(Sub(f)
                Import(Record("S1", "2020/05/12 10:30:00", "CALIBRATION"))
                ' Delete compacts the database and leaves the previous file beside it with ".old"
                ' added. The single imported row and the rebuilt tree must come through unchanged.
                PressKey(f, Keys.Delete)
                rows = Count()
                tree = Paths(f)
            End Sub)
        Assert.True(File.Exists(Path.Combine(Program.Folder, "SMUSBVIEWLog.mdb.old")))
        Assert.Equal(1, rows)
        Assert.Equal({"S1", "S1\CALIBRATION", "S1\CALIBRATION\2020/05"}, tree)
        Assert.DoesNotContain(Message("Message000"), Dialogs)
    End Sub

    <Fact>
    Public Sub ExitAsksAndWritesTheSettingsOnClose()
        Fresh()
        Dim stillOpen As Boolean
        Run(Sub(f)
                f.chkUserID.Checked = True
                g_Setting.Printer = "PDF"
                g_Setting.Password = "XYZ"
                f.btnClose.PerformClick()
                stillOpen = f.Visible
                ' Deleting the file after the click means the text read below can only come from a
                ' write made later, when the form closes at the end of the run.
                File.Delete(Ini)
            End Sub, Press(DialogResult.OK), Press(DialogResult.Cancel))
        Assert.True(stillOpen)
        Assert.Equal({Message("Message010"), Message("Message013"), Message("Message013")}, Dialogs.ToArray())
        Dim text As String = File.ReadAllText(Ini)
        ' UserID was ticked and SerialNo is on by default. Base follows rdbType, which is
        ' unchecked at start.
        For Each setting As String In {"Printer=PDF", "SerialNo=True", "StationID=False", "UserID=True", "Base=False",
                                       "SMUSB=" & g_Setting.PassChypher(g_Setting.PassChypher("XYZ"))}
            Assert.Contains(setting, text)
        Next
    End Sub
End Class
