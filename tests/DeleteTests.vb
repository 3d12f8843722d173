''' <summary>Delete from the tree and Delete from the list, behind the password.</summary>
Public Class DeleteTests
    ''' <summary>
    ''' The text that frmPassword accepts in these tests.
    ''' </summary>
    Private Const Password As String = "ABCDE"

    ''' <summary>
    ''' Every row of USB, ordered by serial and then date, each shown as serial, the item's first
    ''' three letters and month/day, such as "S1 CAL 05/12", joined by ", ". An empty table gives an
    ''' empty string.
    ''' </summary>
    Private Function Serials() As String
        Return Database(Function(con)
                            Dim reader = con.SelectSql("SELECT SERIALNO, ITEM, TIMEDATE FROM USB ORDER BY SERIALNO, TIMEDATE")
                            Dim rows As New List(Of String)
                            While reader.Read()
                                rows.Add(reader.GetValue(0) & " " & Left(reader.GetValue(1), 3) & " " & Format(reader.GetValue(2), "MM/dd"))
                            End While
                            reader.Close()
                            Return String.Join(", ", rows)
                        End Function)
    End Function

    <Fact>
    Public Sub DeleteFromTreeNeedsThePasswordAndDeletesTheMonthOfTheNode()
        Fresh()
        Dim states As New List(Of String)
        Dim selected As String = Nothing
        Run(Sub(f)
                Import(Record("S1", "2020/05/12 10:30:00", "CALIBRATION"),
                       Record("S1", "2020/06/01 08:00:00", "CALIBRATION"),
                       Record("S1", "2020/05/13 09:00:00", "BUMP TEST"),
                       Record("S2", "2020/05/20 11:00:00", "CALIBRATION"))
                ' F5 rebuilds the tree, so the rows imported after the window opened get nodes
                ' before Node looks them up.
                PressKey(f, Keys.F5)
                f.tvwHistory.SelectedNode = Node(f, "S1\CALIBRATION\2020/05")
                ' Answers go to dialogs in queue order. Message010 finds a form answer at the head
                ' and takes the default OK. The wrong password brings Message009 and a second
                ' prompt, which is cancelled, so nothing is deleted.
                f.mniDeleteTree.PerformClick()
                states.Add(Serials())
                ' The password is right this time, but Message014 is answered Cancel, so again
                ' nothing is deleted.
                f.mniDeleteTree.PerformClick()
                states.Add(Serials())
                ' Alt+D on the tree does what the menu item does. Message014 now takes the default
                ' OK, because the next answer is for a form. Only S1's May calibration goes; its
                ' June one and the bump test stay.
                PressKey(f.tvwHistory, Keys.Alt Or Keys.D)
                states.Add(Serials())
                ' After the delete the selection has moved up to the parent node, as the assertion
                ' below expects.
                selected = f.tvwHistory.SelectedNode.FullPath

                ' A node whose rows are gone since the tree was built: nothing to delete.
                Database(Function(con) con.ExecuteSql("DELETE FROM USB WHERE SERIALNO = 'S2'"))
                ' The tree was not refreshed, so the S2 node still exists although its rows are
                ' gone. After the password the dialogs expect Message594 and then Message013.
                f.tvwHistory.SelectedNode = Node(f, "S2")
                f.mniDeleteTree.PerformClick()
            End Sub, Type("wrong"), CancelForm(), Type(Password), Press(DialogResult.Cancel), Type(Password), Type(Password))
        Dim all As String = "S1 CAL 05/12, S1 BUM 05/13, S1 CAL 06/01, S2 CAL 05/20"
        Assert.Equal({all, all, "S1 BUM 05/13, S1 CAL 06/01, S2 CAL 05/20"}, states.ToArray())
        Assert.Equal("S1\CALIBRATION", selected)
        Assert.Equal({Message("Message010"), "frmPassword", Message("Message009"), "frmPassword", "frmPassword", Message("Message014"),
                      "frmPassword", Message("Message014"), Message("Message593"),
                      "frmPassword", Message("Message014"), Message("Message594"), Message("Message013")}, Dialogs.ToArray())
    End Sub

    ''' <summary>The scope of each kind of node, with and without grouping, by type and by date.</summary>
    <Fact>
    Public Sub DeleteFromTreeDeletesTheScopeOfEachKindOfNode()
        Fresh()
        Dim states As New List(Of String)
        ' Selects a node by its path, deletes from the tree and records the rows left. Each call
        ' takes one password answer, six in all, and message boxes take the default OK.
        Dim delete As Action(Of frmLog, String) = Sub(f, nodePath)
                                                      f.tvwHistory.SelectedNode = Node(f, nodePath)
                                                      f.mniDeleteTree.PerformClick()
                                                      states.Add(Serials())
                                                  End Sub
        Run(Sub(f)
                Import(Record("S1", "2020/05/12 10:30:00", "CALIBRATION"),
                       Record("S1", "2020/06/01 08:00:00", "CALIBRATION"),
                       Record("S1", "2020/05/13 09:00:00", "BUMP TEST"),
                       Record("S2", "2020/05/20 11:00:00", "CALIBRATION"),
                       Record("S2", "2020/07/02 11:00:00", "BUMP TEST"),
                       Record("S3", "2020/07/03 11:00:00", "CALIBRATION"),
                       Record("S3", "2020/08/04 11:00:00", "BUMP TEST"),
                       Record("S3", "2020/08/05 11:00:00", "CALIBRATION"))
                PressKey(f, Keys.F5)
                ' A type node under a serial: only S1's bump test goes.
                delete(f, "S1\BUMP TEST")
                ' A serial node: both of S2's rows go.
                delete(f, "S2")
                ' Without the serial level, the tree is grouped by month first and then by type,
                ' as the next paths show.
                f.chkSerialNo.Checked = False
                delete(f, "2020/08\BUMP TEST")
                ' A month node: of the July rows, only S3's calibration is still there to go.
                delete(f, "2020/07")
                ' rdbType puts the type level above the month level.
                f.rdbType.Checked = True
                delete(f, "CALIBRATION\2020/06")
                ' A type node with no serial above it takes every calibration left, so the table
                ' ends empty.
                delete(f, "CALIBRATION")
            End Sub, Enumerable.Repeat(Type(Password), 6).ToArray())
        Assert.Equal({"S1 CAL 05/12, S1 CAL 06/01, S2 CAL 05/20, S2 BUM 07/02, S3 CAL 07/03, S3 BUM 08/04, S3 CAL 08/05",
                      "S1 CAL 05/12, S1 CAL 06/01, S3 CAL 07/03, S3 BUM 08/04, S3 CAL 08/05",
                      "S1 CAL 05/12, S1 CAL 06/01, S3 CAL 07/03, S3 CAL 08/05",
                      "S1 CAL 05/12, S1 CAL 06/01, S3 CAL 08/05",
                      "S1 CAL 05/12, S3 CAL 08/05",
                      ""}, states.ToArray())
    End Sub

    <Fact>
    Public Sub DeleteFromListDeletesTheChosenRecordOrTheScopeOfTheListedChild()
        Fresh()
        Dim states As New List(Of String)
        Dim listed As New List(Of String())
        Run(Sub(f)
                Import(Record("S1", "2020/05/12 10:30:00", "CALIBRATION"),
                       Record("S1", "2020/05/20 11:00:00", "CALIBRATION"),
                       Record("S1", "2020/05/13 09:00:00", "BUMP TEST"),
                       Record("S2", "2020/05/20 11:00:00", "BUMP TEST"))
                PressKey(f, Keys.F5)
                ' The May calibration node lists the two May calibrations. Item 0 is the 05/12
                ' one, as the recorded states show.
                f.tvwHistory.SelectedNode = Node(f, "S1\CALIBRATION\2020/05")
                f.lvwHistory.Items(0).Selected = True
                ' The wrong password and a cancelled prompt keep the row. The second click,
                ' answered with the password, deletes it.
                f.mniDeleteList.PerformClick()
                states.Add(Serials())
                f.mniDeleteList.PerformClick()
                states.Add(Serials())
                ' Only the 05/20 calibration is left in the list, and its date cell is in
                ' month/day/year form.
                listed.Add(Rows(f.lvwHistory))

                ' On a serial node the list holds the node's child items. Deleting the first child
                ' removes that child's whole scope, here S1's bump test, which leaves only
                ' CALIBRATION listed.
                f.tvwHistory.SelectedNode = Node(f, "S1")
                f.lvwHistory.Items(0).Selected = True
                PressKey(f.lvwHistory, Keys.Alt Or Keys.D)
                states.Add(Serials())
                listed.Add(Rows(f.lvwHistory))
            End Sub, Type("wrong"), CancelForm(), Type(Password), Type(Password))
        Assert.Equal({"S1 CAL 05/12, S1 BUM 05/13, S1 CAL 05/20, S2 BUM 05/20",
                      "S1 BUM 05/13, S1 CAL 05/20, S2 BUM 05/20",
                      "S1 CAL 05/20, S2 BUM 05/20"}, states.ToArray())
        Assert.Single(listed(0))
        Assert.Contains("|05/20/2020 11:00:00|", listed(0)(0))
        Assert.Equal({"CALIBRATION"}, listed(1))
    End Sub
End Class
