''' <summary>
''' Grouping, Browse, Record detail, Sort and Refresh (F5).
''' </summary>
Public Class TreeTests
    Private ReadOnly Ini As String = Path.Combine(Program.Folder, "SMUSBVIEW.ini")

    <Fact>
    Public Sub GroupingRebuildsTheTreeInOrderAndIsWrittenOnExit()
        Fresh()
        Dim trees As New List(Of String())
        Dim baseShown As Boolean
        Run(Sub(f)
                Import(Record("S1", "2020/05/12 10:30:00", "CALIBRATION"))
                ' Each grouping checkbox rebuilds the tree at once, with no F5. The levels run
                ' serial number, station, user, type and then month. Unticking a level removes it,
                ' and SerialNo is ticked by default.
                f.chkStationID.Checked = True
                trees.Add(Paths(f))
                f.chkUserID.Checked = True
                trees.Add(Paths(f))
                f.chkSerialNo.Checked = False
                f.chkStationID.Checked = False
                f.chkUserID.Checked = False
                ' With all three groupings off the base choice is shown. Date puts the month above
                ' the type, and rdbType reverses that order.
                baseShown = f.grpBase.Visible AndAlso f.rdbDate.Checked
                trees.Add(Paths(f))
                f.rdbType.Checked = True
                trees.Add(Paths(f))
            End Sub)
        Assert.Equal({"S1", "S1\ST1", "S1\ST1\CALIBRATION", "S1\ST1\CALIBRATION\2020/05"}, trees(0))
        Assert.Equal("S1\ST1\U1\CALIBRATION\2020/05", trees(1).Last())
        Assert.True(baseShown)
        Assert.Equal({"2020/05", "2020/05\CALIBRATION"}, trees(2))
        Assert.Equal({"CALIBRATION", "CALIBRATION\2020/05"}, trees(3))
        Dim text As String = File.ReadAllText(Ini)
        ' The file is written on exit from the final state, so Base=True mirrors the checked
        ' rdbType.
        For Each setting As String In {"SerialNo=False", "StationID=False", "UserID=False", "Base=True"}
            Assert.Contains(setting, text)
        Next
    End Sub

    ''' <summary>Runs the change while the log database cannot be opened, then puts it back.</summary>
    Private Sub WithoutDatabase(ByVal change As Action)
        ' The database file is moved aside and an empty directory takes its path, so opening the
        ' log database fails while the path still exists.
        Dim away As String = g_LogDataLocation & ".away"
        File.Move(g_LogDataLocation, away)
        Directory.CreateDirectory(g_LogDataLocation)
        Try
            change()
        Finally
            ' The directory has to go before the file can be moved back to the same path.
            Directory.Delete(g_LogDataLocation)
            File.Move(away, g_LogDataLocation)
        End Try
    End Sub

    <Fact>
    Public Sub GroupingWorksAgainAfterARebuildFails()
        Fresh()
        Dim trees As New List(Of String())
        Run(Sub(f)
                Import(Record("S1", "2020/05/12 10:30:00", "CALIBRATION"))
                f.chkSerialNo.Checked = False
                ' This rebuild fails with Message000, but the later trees show that the new choice
                ' is kept. The rdbType choice puts the type above the month in trees(0), and the
                ' station grouping set during the second failure appears in trees(1).
                WithoutDatabase(Sub() f.rdbType.Checked = True)
                f.chkUserID.Checked = True
                trees.Add(Paths(f))
                WithoutDatabase(Sub() f.chkStationID.Checked = True)
                f.chkUserID.Checked = False
                trees.Add(Paths(f))
            End Sub)
        Assert.Equal(2, Dialogs.FindAll(Function(d) d = Message("Message000")).Count)
        Assert.Equal({"U1", "U1\CALIBRATION", "U1\CALIBRATION\2020/05"}, trees(0))
        Assert.Equal({"ST1", "ST1\CALIBRATION", "ST1\CALIBRATION\2020/05"}, trees(1))
    End Sub

    <Fact>
    Public Sub RefreshRebuildsTheTreeFromTheDatabase()
        Fresh()
        Dim before, after As String()
        before = Nothing : after = Nothing
        Run(Sub(f)
                Import(Record("S1", "2020/05/12 10:30:00", "CALIBRATION"))
                ' Importing does not touch the tree, so it stays empty until F5 reads the
                ' database.
                before = Paths(f)
                PressKey(f, Keys.F5)
                after = Paths(f)
            End Sub)
        Assert.Empty(before)
        Assert.Equal({"S1", "S1\CALIBRATION", "S1\CALIBRATION\2020/05"}, after)
    End Sub

    <Fact>
    Public Sub BrowseListsChildrenAndAMonthsRecordsWithJudgeColours()
        Fresh()
        Dim children As String() = Nothing
        Dim childHeader As String = Nothing
        Dim opened As String = Nothing
        Dim records As String() = Nothing
        Dim colours As Color() = Nothing
        Dim plain As Color
        Run(Sub(f)
                ' The optional fourth argument gives one judge per gas, and its absence yields an
                ' all-PASS record. The June record falls under another month node, so the May leaf
                ' lists three rows.
                Import(Record("S1", "2020/05/12 10:30:00", "CALIBRATION"),
                       Record("S1", "2020/05/20 11:00:00", "CALIBRATION", "FAIL FAIL FAIL FAIL"),
                       Record("S1", "2020/05/25 12:00:00", "CALIBRATION", "PASS FAIL PASS PASS"),
                       Record("S1", "2020/06/01 08:00:00", "CALIBRATION"),
                       Record("S1", "2020/05/13 09:00:00", "BUMP TEST"))
                PressKey(f, Keys.F5)
                ' Selecting a non-leaf node lists its child names in order under the String141
                ' header. Double-clicking the second entry, CALIBRATION, selects that child in the
                ' tree.
                f.tvwHistory.SelectedNode = Node(f, "S1")
                children = Rows(f.lvwHistory)
                childHeader = f.lvwHistory.Columns(0).Text
                f.lvwHistory.Items(1).Selected = True
                Raise(f.lvwHistory, "OnDoubleClick", EventArgs.Empty)
                opened = f.tvwHistory.SelectedNode.FullPath
                f.tvwHistory.SelectedNode = Node(f, "S1\CALIBRATION\2020/05")
                records = Rows(f.lvwHistory)
                colours = f.lvwHistory.Items.Cast(Of ListViewItem)().Select(Function(i) i.BackColor).ToArray()
                plain = f.lvwHistory.BackColor
            End Sub)
        Assert.Equal({"BUMP TEST", "CALIBRATION"}, children)
        Assert.Equal(Message("String141"), childHeader)
        Assert.Equal("S1\CALIBRATION", opened)
        Assert.Equal(3, records.Length)
        ' Rows are joined by "|". They show number, serial, station, user, model, the date as
        ' MM/dd/yyyy with time, and the overall judge.
        Assert.StartsWith("0001|S1|ST1|U1|GX-2001|05/12/2020 10:30:00|PASS|", records(0))
        Assert.Contains("|05/20/2020 11:00:00|FAIL|", records(1))
        Assert.Contains("|05/25/2020 12:00:00|PASS & FAIL|", records(2))
        ' An all-FAIL record is red, and a mixed one reads "PASS & FAIL" in orange. An all-PASS
        ' row keeps the list's own back colour.
        Assert.Equal({plain, Color.Red, Color.Orange}, colours)
    End Sub

    <Fact>
    Public Sub RecordDetailShowsTheGasTableOfTheModel()
        Fresh()
        Dim details As New List(Of String())
        Dim fields As String() = Nothing
        Run(Sub(f)
                Import(Record("S1", "2020/05/12 10:30:00", "CALIBRATION", station:="ST9", user:="U9"),
                       Record("T1", "2020/05/12 10:30:00", "BUMP TEST", "PASS PASS PASS PASS PASS", "GX-2012"),
                       Record("E1", "2020/05/12 10:30:00", "CALIBRATION", "PASS PASS PASS PASS PASS FAIL", "EAGLE2"))
                PressKey(f, Keys.F5)
                ' The detail grid has one column per gas of the record's model, and the tests show
                ' four for GX-2001, five for GX-2012 and six for EAGLE2. A bump test has a "Test
                ' Result" row where a calibration has "Pre Cal".
                For Each leaf As String In {"S1\CALIBRATION\2020/05", "T1\BUMP TEST\2020/05", "E1\CALIBRATION\2020/05"}
                    f.tvwHistory.SelectedNode = Node(f, leaf)
                    f.lvwHistory.Items(0).Selected = True
                    details.Add({String.Join("|", f.lvwDetail.Columns.Cast(Of ColumnHeader)().Select(Function(c) c.Text))}.Concat(Rows(f.lvwDetail)).ToArray())
                    ' The text fields are captured only for the first leaf, whose station and user
                    ' are ST9 and U9.
                    If fields Is Nothing Then fields = {f.txtSerialNo.Text, f.txtStationID.Text, f.txtUserID.Text, f.txtDate.Text, CStr(f.btnPrintDetail.Enabled)}
                Next
            End Sub)
        Assert.Equal({"S1", "ST9", "U9", "05/12/2020 10:30:00", "True"}, fields)
        Assert.Equal({"Gas Name|GAS1|GAS2|GAS3|GAS4", "Test Gas|50.0|50.0|50.0|50.0", "Pre Cal|49.0|49.0|49.0|49.0", "Pass/Fail?|PASS|PASS|PASS|PASS"}, details(0))
        Assert.Equal("Gas Name|GAS1|GAS2|GAS3|GAS4|GAS5", details(1)(0))
        Assert.Equal("Test Result|49.0|49.0|49.0|49.0|49.0", details(1)(2))
        Assert.Equal("Pass/Fail?|PASS|PASS|PASS|PASS|PASS|FAIL", details(2)(3))
    End Sub

    <Fact>
    Public Sub SortOrdersByTheClickedColumnAndASecondClickReverses()
        Fresh()
        Dim orders As New List(Of String)
        ' Only the text before the first space is kept, so a date cell compares without its time.
        Dim column As Func(Of frmLog, Integer, String) = Function(f, c) String.Join(" ", f.lvwHistory.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(c).Text.Split(" "c)(0)))
        Run(Sub(f)
                f.chkSerialNo.Checked = False
                f.rdbType.Checked = True
                Import(Record("S10", "2020/05/20 10:00:00", "CALIBRATION"),
                       Record("S9", "2020/05/03 10:00:00", "CALIBRATION"),
                       Record("S2", "2020/05/11 10:00:00", "CALIBRATION"))
                PressKey(f, Keys.F5)
                f.tvwHistory.SelectedNode = Node(f, "CALIBRATION\2020/05")
                ' Serials sort as text, S10 before S2 before S9, and a second click on the same
                ' column reverses them. A click on a different column starts ascending again, and
                ' dates sort as dates. For example, 05/03 comes before 05/11 and 05/20.
                For Each c As Integer In {1, 1, 5, 0, 0}
                    Raise(f.lvwHistory, "OnColumnClick", New ColumnClickEventArgs(c))
                    orders.Add(column(f, c))
                Next
                ' A list of a node's children is not sorted.
                f.tvwHistory.SelectedNode = Node(f, "CALIBRATION")
                ' A list of children ignores the click and keeps its single entry "2020/05".
                Raise(f.lvwHistory, "OnColumnClick", New ColumnClickEventArgs(0))
                orders.Add(column(f, 0))
            End Sub)
        Assert.Equal({"S10 S2 S9", "S9 S2 S10", "05/03/2020 05/11/2020 05/20/2020", "0001 0002 0003", "0003 0002 0001", "2020/05"}, orders.ToArray())
        Assert.DoesNotContain(Message("Message000"), Dialogs)
    End Sub

    ''' <summary>A row that lacks the sorted column is compared on column 0, in that comparison alone.</summary>
    <Fact>
    Public Sub SortFallsBackToColumn0OnlyForARowWithoutTheColumn()
        Dim sorter As Collections.IComparer = New General.Comparer().Sorter(2, General.Comparer.SortOrder.Ascending)
        Dim a As New ListViewItem({"a", "x", "1"})
        ' Row "b" has no column 2, so this comparison falls back to column 0, where "a" comes
        ' before "b".
        Assert.True(sorter.Compare(a, New ListViewItem("b")) < 0)
        ' Both rows have column 2, so "1" against "0" decides even though "a" would come before
        ' "c".
        Assert.True(sorter.Compare(a, New ListViewItem({"c", "x", "0"})) > 0)
    End Sub
End Class
