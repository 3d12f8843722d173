''' <summary>Start (mdlSMUSBVIEW.Main).</summary>
Public Class StartTests
    Private ReadOnly Ini As String = Path.Combine(Program.Folder, "SMUSBVIEW.ini")
    Private ReadOnly LogFile As String = Path.Combine(Program.Folder, "log", "SMUSBVIEW.log")

    ''' <summary>
    ''' In these tests chkTable gives 1 while USB has a GASNAME6 column and -1 once that column is
    ''' dropped.
    ''' </summary>
    Private Function TableState() As Integer
        Return Database(Function(con) con.chkTable("GASNAME6", "USB"))
    End Function

    <Fact>
    Public Sub FirstStartWritesIniCreatesDatabaseAndOpensMainWindow()
        Fresh()
        Dim state As Integer
        ' Run returns True only when the start reached the main window.
        Assert.True(Run(Sub(f) state = TableState()))
        ' On a fresh folder the first dialog is Message010, and it does not appear on a later
        ' start over an existing database.
        Assert.Equal(Message("Message010"), Dialogs(0))
        Dim text As String = File.ReadAllText(Ini)
        Assert.Contains("FontSize=11.25", text)
        Assert.Contains("SerialNo=True", text)
        ' With no settings file, the password defaults to ABCDE, stored under PassChypher applied
        ' twice.
        Assert.Contains("SMUSB=" & g_Setting.PassChypher(g_Setting.PassChypher("ABCDE")), text)
        Assert.Equal(1, state)

        ' A second Setting reads the same values back.
        Dim again As New Setting(g_Setting.IniFileName)
        ' ReadSetting returns 0 when the file was read, and the asserts below check the values it
        ' loaded.
        Assert.Equal(0, again.ReadSetting())
        Assert.Equal(11.25F, again.Font.Size)
        Assert.True(again.frmLog_chkSerialNo)
        Assert.False(again.frmLog_rdbType)
        Assert.Equal("ABCDE", again.Password)
    End Sub

    <Fact>
    Public Sub LaterStartAddsTheSixthGasToAnOldDatabase()
        Fresh()
        Run(Nothing)
        ' Dropping the four sixth-gas columns makes the database look like one without them.
        ' TableState then reports -1, and the next start must add them back.
        Database(Function(con) {"GASNAME6", "CONCENTRATION6", "BUMP_BEFORE6", "RESULT6"}.Select(Function(column) con.DDL("ALTER TABLE USB DROP COLUMN " & column)).ToArray())
        Assert.Equal(-1, TableState())

        Dim state As Integer
        Assert.True(Run(Sub(f) state = TableState()))
        Assert.Equal(1, state)
        Assert.DoesNotContain(Message("Message010"), Dialogs)
    End Sub

    <Fact>
    Public Sub IniWithoutFontNameStopsWithMessage002()
        Fresh()
        ' An empty FontName makes Run return False, and Message002 is the only dialog shown.
        File.WriteAllText(Ini, "[DisplaySetting]" & vbCrLf & "FontName=" & vbCrLf & "FontSize=11" & vbCrLf)
        Assert.False(Run(Nothing))
        Assert.Equal({Message("Message002")}, Dialogs.ToArray())
    End Sub

    ''' <summary>An error before the log and the messages are ready, in a fresh process.</summary>
    <Fact>
    Public Sub AnErrorBeforeTheLogIsOpenShowsMessage000()
        Fresh()
        Dim logFolder As String = Path.GetDirectoryName(LogFile)
        If Directory.Exists(logFolder) Then Directory.Delete(logFolder, True)
        ' A plain file placed at the log folder's path makes creating the log fail. Clearing the
        ' two globals puts the process back to its state before any start, so the error happens
        ' before logging and messages are set up.
        File.WriteAllText(logFolder, "a file where the log folder goes")
        g_AppLog = Nothing
        g_ClsAppMessage = Nothing
        Try
            Assert.False(Run(Nothing))
        Finally
            ' The file is removed even when the assert throws, so later tests can create the log
            ' folder again.
            File.Delete(logFolder)
        End Try
        Assert.Equal({Message("Message000")}, Dialogs.ToArray())
    End Sub

    ''' <summary>The switches, as the program is started from a shell.</summary>
    <Fact>
    Public Sub SwitchesSetTheLogMode()
        Fresh()
        Run(Nothing)
        ' The time /L2 needs to write its SQL line sets how long the /l0 run is watched. That way
        ' a missing log is not just a log that has not been written yet.
        Dim watch As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        Using debug As Diagnostics.Process = StartExe("/L2")
            Do Until File.Exists(LogFile) AndAlso ReadLog().Contains("SELECT DISTINCT SERIALNO, MODEL, ITEM")
                ' This gives up after 60 seconds instead of waiting forever for a process that
                ' never logs.
                Assert.True(watch.Elapsed.TotalSeconds < 60, "no SQL line in the log")
                Threading.Thread.Sleep(100)
            Loop
            ' The program does not exit on its own, so each started process is killed once it has
            ' been observed.
            debug.Kill()
        End Using

        File.Delete(LogFile)
        Using none As Diagnostics.Process = StartExe("/l0")
            Threading.Thread.Sleep(Math.Max(3000, 2 * watch.ElapsedMilliseconds))
            ' The process must still be running, so an absent log cannot be explained by an early
            ' crash.
            Assert.False(none.HasExited)
            none.Kill()
        End Using
        Assert.False(File.Exists(LogFile))
    End Sub

    Private Function ReadLog() As String
        ' FileShare.ReadWrite lets the log be read while the running process still has it open for
        ' writing.
        Using reader As New StreamReader(New FileStream(LogFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            Return reader.ReadToEnd()
        End Using
    End Function

    Private Function StartExe(ByVal switch As String) As Diagnostics.Process
        ' The exe runs under mono from Program.Folder, the folder whose settings file and log
        ' folder the tests inspect.
        Dim info As New Diagnostics.ProcessStartInfo("mono", "SMUSBVIEW.exe " & switch) With {.WorkingDirectory = Program.Folder, .UseShellExecute = False}
        Return Diagnostics.Process.Start(info)
    End Function
End Class
