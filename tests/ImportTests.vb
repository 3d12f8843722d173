''' <summary>Import (btnImport_Click, frmRead, ReadLog, InsertData).</summary>
Public Class ImportTests

    ''' <summary>Writes a folder with two log files of known names and two others.</summary>
    Private Function LogFolderWithTwoLogs() As String()
        ' Removes logs left by earlier tests, so the dialog lists only the files written here.
        If Directory.Exists(LogFolder) Then Directory.Delete(LogFolder, True)
        ' WriteLog names each file SM-2001 plus a 17-digit number plus .TXT, 28 characters in all.
        ' Four PASS/FAIL words give each record four gases.
        Dim names As String() = {WriteLog(Record("S1", "2020/05/12 10:30:00", "CALIBRATION", "PASS FAIL FAIL PASS")),
                                 WriteLog(Record("S2", "2020/06/01 08:00:00", "BUMP TEST", "FAIL FAIL FAIL FAIL"))}
        ' The first file has the right prefix but the wrong length; the next has the right length
        ' but another prefix. Neither is expected in the list.
        File.WriteAllText(Path.Combine(LogFolder, "SM-2001-SHORT.TXT"), Record("S3", "2020/05/12 10:30:00", "CALIBRATION"))
        File.WriteAllText(Path.Combine(LogFolder, "XX-200100000000000000001.TXT"), Record("S4", "2020/05/12 10:30:00", "CALIBRATION"))
        Return names
    End Function

    <Fact>
    Public Sub ImportListsKnownLogFilesAndAppliesEachRecordOnce()
        Fresh()
        Dim names As String() = LogFolderWithTwoLogs()
        Dim listed As String() = Nothing
        Dim applyBefore, applyAfter As Boolean
        ' The same answer serves both imports. It points the folder list at the logs, records that
        ' Read is disabled until all files are ticked, and then reads them.
        Dim importOnce As Reply = Answer(Sub(d)
                                             Dim dialog As frmRead = CType(d, frmRead)
                                             dialog.Dir1.Path = LogFolder
                                             listed = dialog.List1.Items.Cast(Of String)().ToArray()
                                             applyBefore = dialog.cmdRead.Enabled
                                             dialog.chkAll.Checked = True
                                             applyAfter = dialog.cmdRead.Enabled
                                             dialog.cmdRead.PerformClick()
                                         End Sub)
        Dim tree As String() = Nothing
        Dim counts As New List(Of Integer)
        Run(Sub(f)
                f.btnImport.PerformClick()
                tree = Paths(f)
                ' Two records after the first import, and still two after importing the same files
                ' again.
                counts.Add(Count())
                f.btnImport.PerformClick()
                counts.Add(Count())
            End Sub, importOnce, importOnce)

        Assert.Equal(names.OrderBy(Function(n) n), listed.OrderBy(Function(n) n))
        Assert.False(applyBefore)
        Assert.True(applyAfter)
        Assert.Equal({2, 2}, counts.ToArray())
        ' The default grouping is serial, then item, then month.
        Assert.Equal({"S1", "S1\CALIBRATION", "S1\CALIBRATION\2020/05", "S2", "S2\BUMP TEST", "S2\BUMP TEST\2020/06"}, tree)
        ' A mix of PASS and FAIL words is judged "PASS & FAIL"; all FAIL words are judged "FAIL".
        Assert.Equal("PASS & FAIL", Scalar("SELECT JUDGE FROM USB WHERE SERIALNO = 'S1'"))
        Assert.Equal("FAIL", Scalar("SELECT JUDGE FROM USB WHERE SERIALNO = 'S2'"))
        Assert.DoesNotContain(Message("Message000"), Dialogs)
    End Sub

    <Fact>
    Public Sub CancelImportsNothing()
        Fresh()
        LogFolderWithTwoLogs()
        Dim rows As Integer = -1
        Run(Sub(f)
                f.btnImport.PerformClick()
                rows = Count()
            End Sub, Answer(Sub(d)
                                Dim dialog As frmRead = CType(d, frmRead)
                                dialog.Dir1.Path = LogFolder
                                dialog.chkAll.Checked = True
                                ' Cancelling after ticking all files must leave the table empty
                                ' and set g_isCancel.
                                dialog.cmdCancel.PerformClick()
                            End Sub))
        Assert.Equal(0, rows)
        Assert.True(g_isCancel)
    End Sub

    ''' <summary>ReadLog's judge and the gas columns it fills up to six by model.</summary>
    <Fact>
    Public Sub ReadLogJudgesRecordsAndFillsSixGases()
        Fresh()
        ' Reads one column of the row that has the given serial.
        Dim value As Func(Of String, String, Object) = Function(column, serial) Scalar("SELECT " & column & " FROM USB WHERE SERIALNO = '" & serial & "'")
        Dim judges As New Dictionary(Of String, Object)
        Dim gases As New Dictionary(Of String, Object)
        Run(Sub(f)
                ' Record writes one gas name per judge word, so P1 has four gases, C1 two, O1 one,
                ' T1 five and E1 six. The GASNAME columns beyond those are expected to hold "---".
                Import(Record("P1", "2020/05/12 10:30:00", "CALIBRATION"),
                       Record("F1", "2020/05/12 10:31:00", "CALIBRATION", "PASS FLOW TXER PASS"),
                       Record("M1", "2020/05/12 10:32:00", "BUMP TEST", results:="***** 20.8 24.0 48.0"),
                       Record("N1", "2020/05/12 10:33:00", "BUMP TEST", "---- ---- ---- ----"),
                       Record("C1", "2020/05/12 10:34:00", "CALIBRATION", "PASS PASS", "CX-2"),
                       Record("O1", "2020/05/12 10:35:00", "CALIBRATION", "PASS", "OX-03"),
                       Record("T1", "2020/05/12 10:36:00", "CALIBRATION", "PASS PASS PASS PASS PASS", "GX-2012"),
                       Record("E1", "2020/05/12 10:37:00", "CALIBRATION", "PASS PASS PASS PASS PASS PASS", "EAGLE2"),
                       Record("D1", "not a date", "CALIBRATION"))
                For Each serial As String In {"P1", "F1", "M1", "N1"}
                    judges(serial) = value("JUDGE", serial)
                Next
                For Each serial As String In {"P1", "C1", "O1", "T1", "E1"}
                    gases(serial) = String.Join(",", Enumerable.Range(1, 6).Select(Function(i) value("GASNAME" & i, serial)))
                Next
                gases("M1 reading") = value("BUMP_BEFORE1", "M1")
                ' A date that cannot be read is expected to be stored as 1 January 1900.
                gases("D1 date") = value("TIMEDATE", "D1")
            End Sub)
        Assert.Equal("PASS", judges("P1"))
        ' FLOW and TXER are neither PASS nor FAIL, yet the judge is expected to be "PASS & FAIL".
        Assert.Equal("PASS & FAIL", judges("F1"))
        ' Every judge word is PASS, but the first reading is "*****", which makes the judge "PASS
        ' & FAIL" and leaves BUMP_BEFORE1 as "---".
        Assert.Equal("PASS & FAIL", judges("M1"))
        ' When the judge words are only dashes, JUDGE stays null.
        Assert.Null(judges("N1"))
        Assert.Equal("GAS1,GAS2,GAS3,GAS4,---,---", gases("P1"))
        Assert.Equal("GAS1,GAS2,---,---,---,---", gases("C1"))
        Assert.Equal("GAS1,---,---,---,---,---", gases("O1"))
        Assert.Equal("GAS1,GAS2,GAS3,GAS4,GAS5,---", gases("T1"))
        Assert.Equal("GAS1,GAS2,GAS3,GAS4,GAS5,GAS6", gases("E1"))
        Assert.Equal("---", gases("M1 reading"))
        Assert.Equal(#1/1/1900#, gases("D1 date"))
    End Sub
End Class
