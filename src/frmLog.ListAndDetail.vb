' Fills the history ListView from the log database for the node selected in tvwHistory, and fills
' lvwDetail with one record's per-gas values when a row is chosen. RefreshHistoryList splits the
' node's backslash-separated path into a month, an item name and, depending on the checkboxes,
' serial, station and user filters, then queries the USB table. Picking a row on a leaf node calls
' RefreshHistoryDetail, which fetches that record by the sequence number kept in the row's last
' subitem. Double-clicking a row on a node with children selects the matching child node instead.
' initialView sets the checkboxes and radio buttons from g_Setting and rebuilds the tree, while
' text2grid splits tab- and CR-delimited text into a five-column ListView.
Option Strict Off
Option Explicit On

Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

    '********************************************************************************
    'History list display of ListView control
    '   0: No.
    '   1: Serial No.
    '   2: Station ID
    '   3: User ID 
    '   4: Model 
    '   5: Date/Time 
    '   6: Result 
    '   7: Sequence No. 
    '********************************************************************************
    Private Sub RefreshHistoryList()

        Dim strDate As String
        Dim strItem As String
        Dim Conn As General.OleDbCon

        ' The splits below assume "\" as the path separator, which is the TreeView default, and
        ' need a selected node.
        Dim strTree As String = tvwHistory.SelectedNode.FullPath

        '****Select refresh value
        If rdbType.Checked Then
            '************************ItemName selected
            strDate = Mid(strTree, InStrRev(strTree, "\") + 1)
            ' In item mode the path ends in item then month, so strDate is the last segment and
            ' strItem the one before it. For "S\CAL\M", the last "\" is at position 6, so strDate
            ' is "M", Substring(0, 5) gives "S\CAL", and its last segment gives "CAL".
            strItem = strTree.Substring(0, InStrRev(strTree, "\") - 1)
            strItem = Mid(strItem, InStrRev(strItem, "\") + 1)
        Else
            '************************Date selected
            strDate = Mid(strTree, 1, InStrRev(strTree, "\") - 1)
            strDate = Mid(strDate, InStrRev(strDate, "\") + 1)
            ' InStrRev returns a 1-based position, so using it as a 0-based Substring index starts
            ' just after the backslash: for "M\CAL" it is 2, which yields "CAL".
            strItem = strTree.Substring(InStrRev(strTree, "\"))
        End If
        pnlDetail.Height = lvwDetail.Height * 2

        Conn = Nothing
        Try
            '****Connect database
            Conn = New General.OleDbCon(g_LogDataLocation, MDB_PASSWORD, SQL_RETRY_INTERVAL, SQL_RETRY_TIMES)
            Dim strSql As String
            '****Selected criteria date created
            strSql = "SELECT DISTINCT"
            strSql &= " SERIALNO, STATIONID, USERID, MODEL, TIMEDATE, JUDGE, SEQNO"
            strSql &= " FROM USB"
            ' Characters 1-4 of the month segment are read as the year and 6-7 as the month. The
            ' range runs from the first day of that month to the first day of the next, excluding
            ' that upper day, so every time on the last day is still included. AddMonths rolls
            ' December into the next year. Format "s" cut to 10 characters gives yyyy-MM-dd inside
            ' # date delimiters.
            strSql &= " WHERE TIMEDATE >= #" & Format(New DateTime(CInt(strDate.Substring(0, 4)), CInt(strDate.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND TIMEDATE < #" & Format(New DateTime(CInt(strDate.Substring(0, 4)), CInt(strDate.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
            ' Single quotes are doubled so an item name containing one stays inside the SQL string
            ' literal.
            strSql &= " AND ITEM = '" & Replace(strItem, "'", "''") & "'"
            '****Add user selected criteria
            Dim strWhere As String = ""
            ' Each checked filter takes the first remaining path segment and then removes it. The
            ' tree's top levels must therefore be nested as serial, station, user, in that order,
            ' counting only the checked ones.
            If chkSerialNo.Checked Then
                '********************SerialNo selected
                strWhere &= " AND SERIALNO = '" & Replace(strTree.Substring(0, InStr(strTree, "\") - 1), "'", "''") & "'"
                strTree = Mid(strTree, InStr(strTree, "\") + 1)
            End If
            If chkStationID.Checked Then
                '********************StationID selected
                strWhere &= " AND STATIONID = '" & Replace(strTree.Substring(0, InStr(strTree, "\") - 1), "'", "''") & "'"
                strTree = Mid(strTree, InStr(strTree, "\") + 1)
            End If
            If chkUserID.Checked Then
                '********************UserID selected
                strWhere &= " AND USERID = '" & Replace(strTree.Substring(0, InStr(strTree, "\") - 1), "'", "''") & "'"
                strTree = Mid(strTree, InStr(strTree, "\") + 1)
            End If
            strSql &= strWhere
            strSql &= " ORDER BY SERIALNO, TIMEDATE"

            Dim DR As System.Data.OleDb.OleDbDataReader
            DR = Conn.SelectSql(strSql)

            Dim row As Integer
            Dim LI As System.Windows.Forms.ListViewItem

            Dim clmNo As Integer
            Dim idxSerialNo As Integer
            Dim idxModel As Integer
            Dim idxStationID As Integer
            Dim idxUserID As Integer
            Dim idxTime As Integer
            Dim idxJudge As Integer
            Dim idxSeqNo As Integer

            Dim allClmWidth As Integer

            '********************Column Add
            lvwHistory.BeginUpdate()
            ' Seven width units are shared: the No. column takes 0.6 of a unit and the date column
            ' 1.4. For a 708-pixel list, CInt(708 / 7 - 1) is 100, so No. gets 60 and the date
            ' 140.
            allClmWidth = CInt((lvwHistory.Width / 7) - 1)
            ' Clear removes the columns as well as the items, so the headers are rebuilt on every
            ' refresh.
            lvwHistory.Clear()
            lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String121"), CInt(allClmWidth * 0.6), HorizontalAlignment.Left)
            lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String072"), allClmWidth, HorizontalAlignment.Left)
            lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String073"), allClmWidth, HorizontalAlignment.Left)
            lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String074"), allClmWidth, HorizontalAlignment.Left)
            lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String075"), allClmWidth, HorizontalAlignment.Left)
            lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String076"), CInt(allClmWidth * 1.4), HorizontalAlignment.Left)
            lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String105"), allClmWidth, HorizontalAlignment.Center)

            Dim SI As New System.Windows.Forms.ListViewItem.ListViewSubItem
            clmNo = 0
            ' Ordinals are looked up once by name, so the loop does not depend on the SELECT
            ' column order.
            idxSerialNo = DR.GetOrdinal("SERIALNO")
            idxModel = DR.GetOrdinal("MODEL")
            idxStationID = DR.GetOrdinal("STATIONID")
            idxUserID = DR.GetOrdinal("USERID")
            idxTime = DR.GetOrdinal("TIMEDATE")
            idxJudge = DR.GetOrdinal("JUDGE")
            idxSeqNo = DR.GetOrdinal("SEQNO")
            Dim strJudge As String = Nothing
            ' Row numbers start at 1 and are shown as four digits, e.g. "0001".
            row = 1

            Do While DR.Read()
                '****Calibration log?
                If strItem = "CALIBRATION" Then
                    '****Select icon by model name
                    Select Case Trim(DR.GetValue(idxModel))
                        Case "GX-2001"
                            LI = lvwHistory.Items.Add(Format(row, "0000"), 0)
                        Case "GX-2003"
                            LI = lvwHistory.Items.Add(Format(row, "0000"), 1)
                        Case "GX-2009"
                            LI = lvwHistory.Items.Add(Format(row, "0000"), 18)
                        Case "EAGLE2"
                            LI = lvwHistory.Items.Add(Format(row, "0000"), 19)
                        Case "GX-2012"
                            LI = lvwHistory.Items.Add(Format(row, "0000"), 20)
                        Case "CX-2"
                            LI = lvwHistory.Items.Add(Format(row, "0000"), 21)
                        Case "GP-03", "OX-03", "HS-03", "CO-03"
                            LI = lvwHistory.Items.Add(Format(row, "0000"), 22)
                        Case Else
                            LI = lvwHistory.Items.Add(Format(row, "0000"), 19)
                    End Select
                Else
                    LI = lvwHistory.Items.Add(Format(row, "0000"), 12)
                End If
                '****Add data to other columns - work down in order
                LI.SubItems.Add(DR.GetValue(idxSerialNo))
                LI.SubItems.Add(DR.GetValue(idxStationID))
                LI.SubItems.Add(DR.GetValue(idxUserID))
                LI.SubItems.Add(DR.GetValue(idxModel))
                LI.SubItems.Add(Format(DR.GetValue(idxTime), "G"))
                strJudge = DR.GetValue(idxJudge)
                LI.SubItems.Add(strJudge)
                ' A PASS row keeps the default colour, a FAIL row turns red, and any other JUDGE
                ' text turns it orange.
                If strJudge = "PASS" Then
                    LI.BackColor = Color.Empty
                ElseIf strJudge = "FAIL" Then
                    LI.BackColor = Color.Red
                Else
                    LI.BackColor = Color.Orange
                End If
                ' The sequence number must be added after the other values, because
                ' RefreshHistoryDetail reads it back from this row to find the record.
                LI.SubItems.Add(DR.GetValue(idxSeqNo))
                row = row + 1
            Loop
            DR.Close()
            lvwHistory.EndUpdate()
            ' This sets the index to the item count, one past the last row's index.
            m_lastSelectedIndex = lvwHistory.Items.Count
        Finally
            ' Conn is still Nothing if the constructor threw, so the check keeps the Finally from
            ' failing while it disconnects after any error in the query or the loop.
            If Conn IsNot Nothing Then
                '****Disconnect DB
                Conn.Disconnect()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Rows under a node with children only record the selection. Rows under a leaf node also load
    ''' the detail and are then deselected, which raises this event again with no selection; the
    ''' Count checks let that second pass do nothing.
    ''' </summary>
    Private Sub lvwHistory_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwHistory.SelectedIndexChanged
        Try
            Dim node As System.Windows.Forms.TreeNode
            node = tvwHistory.SelectedNode
            'If the node has 1 or more children, update only the lvwHistory
            If node.GetNodeCount(False) > 0 Then
                If sender.SelectedItems.Count > 0 Then
                    m_lastSelectedIndex = lvwHistory.SelectedItems(0).Index
                    m_lastSelectedListItem = lvwHistory.SelectedItems(0)
                End If
            Else
                If sender.SelectedItems.Count > 0 Then
                    m_lastSelectedIndex = lvwHistory.SelectedItems(0).Index
                    m_lastSelectedListItem = lvwHistory.SelectedItems(0)
                    RefreshHistoryDetail()
                    ' Clearing the selection means a later click on the same row selects it again,
                    ' which reloads the detail.
                    lvwHistory.SelectedItems(0).Selected = False
                End If
            End If
        Catch ex As Exception
            ' Any error is logged with its stack trace, and the user sees only the generic
            ' message.
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim strMsg As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the item name from the tree path the same way as RefreshHistoryList, then loads one
    ''' USB record by its sequence number and lays out its per-gas values in lvwDetail.
    ''' </summary>
    Private Sub RefreshHistoryDetail()

        Dim strTree As String = tvwHistory.SelectedNode.FullPath
        Dim strItem As String
        '****Select refresh value
        If rdbType.Checked Then
            '************************ItemName selected
            strItem = strTree.Substring(0, InStrRev(strTree, "\") - 1)
            strItem = Mid(strItem, InStrRev(strItem, "\") + 1)
        Else
            '************************Date selected
            strItem = strTree.Substring(InStrRev(strTree, "\"))
        End If
        '****Get selected record values
        Dim seqNo As Integer
        ' The ID column is the sequence number added last in RefreshHistoryList; only seven headers
        ' are created there, so this eighth value has no column of its own but is still read back
        ' here.
        seqNo = lvwHistory.SelectedItems(0).SubItems(LVM_HISTORY_ID_COL).Text
        Dim strSerialNo As String
        strSerialNo = lvwHistory.SelectedItems(0).SubItems(LVM_HISTORY_SERIAL_NO_COL).Text
        Dim timeDate As Date
        ' The text was written with Format "G", and the implicit conversion allowed by Option
        ' Strict Off parses it back with the current culture.
        timeDate = lvwHistory.SelectedItems(0).SubItems(LVM_HISTORY_LOGDATE_COL).Text

        Dim Conn As General.OleDbCon

        Conn = Nothing
        Try
            '****DB connect
            Conn = New General.OleDbCon(g_LogDataLocation, MDB_PASSWORD, SQL_RETRY_INTERVAL, SQL_RETRY_TIMES)

            '****SQL statement made
            Dim strSql As String
            strSql = "SELECT"
            strSql &= " MODEL, SERIALNO, TIMEDATE, ITEM,"
            strSql &= " GASNAME1, GASNAME2, GASNAME3, GASNAME4, GASNAME5, GASNAME6,"
            strSql &= " CONCENTRATION1, CONCENTRATION2, CONCENTRATION3, CONCENTRATION4, CONCENTRATION5, CONCENTRATION6,"
            strSql &= " BUMP_BEFORE1, BUMP_BEFORE2, BUMP_BEFORE3, BUMP_BEFORE4, BUMP_BEFORE5, BUMP_BEFORE6,"
            strSql &= " RESULT1, RESULT2, RESULT3, RESULT4, RESULT5, RESULT6,"
            strSql &= " STATIONID, USERID"
            strSql &= " FROM USB"
            ' seqNo is an Integer, so it is appended without quotes.
            strSql = strSql & " WHERE SEQNO = " & seqNo

            '****Execute SQL and create DataReader

            Dim DR As System.Data.OleDb.OleDbDataReader
            DR = Conn.SelectSql(strSql)
            DR.Read()

            '****Detail history display of ListView control
            Dim row As Integer
            Dim LiV As System.Windows.Forms.ListViewItem

            '****Read Data from DB
            'model judge
            Dim judModel As Short
            judModel = 0
            ' Ordinals follow the SELECT list: 0 MODEL, 1 SERIALNO, 2 TIMEDATE, 3 ITEM, 4-9 gas
            ' names, 10-15 concentrations, 16-21 bump-before values, 22-27 results, 28 STATIONID,
            ' 29 USERID. judModel drops that many trailing channels, so six, five or four gases
            ' are shown.
            Select Case Trim(DR.GetValue(0))
                Case "EAGLE2"
                    judModel = 0
                Case "GX-2012"
                    judModel = 1
                Case Else
                    judModel = 2
            End Select


            m_LogType = DR.GetValue(3)

            'Set Info
            txtSerialNo.Text = Trim(DR.GetValue(1))
            txtStationID.Text = Trim(DR.GetValue(28))
            txtUserID.Text = Trim(DR.GetValue(29))
            txtDate.Text = Trim(DR.GetValue(2))

            Dim allClmWidth As Integer
            Dim allClmNum As Short

            '****Column Add
            lvwDetail.BeginUpdate()
            lvwDetail.Clear()
            ' There is one label column plus 6 - judModel gas columns. With judModel 2 that makes
            ' 5 columns; for a 500-pixel list each is Int(100) - 1 = 99 wide, and the header loop
            ' reads names 4 to 7.
            allClmNum = 7 - judModel
            allClmWidth = Int(lvwDetail.Width / allClmNum) - 1
            lvwDetail.Columns.Add("Gas Name", allClmWidth, HorizontalAlignment.Left)
            ' Every loop below subtracts judModel from its upper bound, so the header and the
            ' three data rows keep the same number of cells.
            For row = 4 To 9 - judModel
                lvwDetail.Columns.Add(DR.GetValue(row), allClmWidth, HorizontalAlignment.Center)
            Next

            '****Add test gas line
            LiV = lvwDetail.Items.Add("Test Gas")
            '****Add data 
            For row = 10 To 15 - judModel
                LiV.SubItems.Add(DR.GetValue(row))
            Next

            '****Add test result line
            If strItem = "CALIBRATION" Then
                LiV = lvwDetail.Items.Add("Pre Cal")
                For row = 16 To 21 - judModel
                    LiV.SubItems.Add(DR.GetValue(row))
                Next
            Else
                LiV = lvwDetail.Items.Add("Test Result")
                '****Add data
                For row = 16 To 21 - judModel
                    LiV.SubItems.Add(DR.GetValue(row))
                Next
            End If

            '****Add judge line
            LiV = lvwDetail.Items.Add("Pass/Fail?")
            '****Add data
            For row = 22 To 27 - judModel
                LiV.SubItems.Add(DR.GetValue(row))
            Next

            lvwDetail.EndUpdate()

            '****Close DB
            DR.Close()

            '****Enable print button
            btnPrintDetail.Enabled = True

        Finally
            If Conn IsNot Nothing Then
                '****Disconnect DB
                Conn.Disconnect()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Columns are named "0" to "4". A tab ends the current cell, and a CR ends the cell and the
    ''' line. Rows are added only when a line's first cell is written, and text after the final tab
    ''' or CR is dropped. For "a", tab, "b", CR, LF, cell 0 becomes "a" and cell 1 "b".
    ''' </summary>
    Sub text2grid(ByVal data As String, ByVal gd As ListView)

        Dim xp As Integer ' store the coordinate
        Dim item As String  ' Store the string
        Dim i As Integer
        Dim j As Integer
        Dim lvi As ListViewItem
        Dim strMsg As String
        Dim linestr As Integer
        Dim col As Short
        Try
            xp = 0
            linestr = 0
            gd.BeginUpdate()
            gd.Clear()
            gd.Columns.Add("0", 100, HorizontalAlignment.Left)
            gd.Columns.Add("1", 100, HorizontalAlignment.Center)
            gd.Columns.Add("2", 100, HorizontalAlignment.Center)
            gd.Columns.Add("3", 100, HorizontalAlignment.Center)
            gd.Columns.Add("4", 100, HorizontalAlignment.Center)

            item = ""
            For i = 1 To Len(data)
                If Mid(data, i, 1) = vbTab Then
                    ' A new row gets one item text plus five subitems, so index 0-5 can be
                    ' written. A sixth tab on one line indexes past that, and the error goes to
                    ' the handler below, which ends the update.
                    If linestr + 1 > gd.Items.Count Then
                        lvi = gd.Items.Add("")
                        For j = 0 To gd.Columns.Count - 1
                            lvi.SubItems.Add("")
                        Next
                    End If
                    gd.Items(linestr).SubItems(xp).Text = item
                    xp = xp + 1
                    item = ""
                ElseIf Mid(data, i, 1) = vbCr Then       ' / next line
                    If linestr + 1 > gd.Items.Count Then
                        lvi = gd.Items.Add("")
                        For j = 0 To gd.Columns.Count - 1
                            lvi.SubItems.Add("")
                        Next
                    End If
                    gd.Items(linestr).SubItems(xp).Text = item
                    item = ""
                    xp = 0
                    linestr = linestr + 1
                    ' Changing the For variable here skips the character after CR, which is taken
                    ' to be the LF of a CRLF pair.
                    i = i + 1
                Else
                    item = item & Mid(data, i, 1)
                End If
            Next

            For col = 0 To gd.Columns.Count - 1
                ' A width of -2 makes the ListView size each column to its header.
                gd.Columns(col).Width = -2
            Next
            gd.EndUpdate()

        Catch ex As Exception
            ' EndUpdate is also called on failure, so the control does not stay suspended after a
            ' bad row.
            gd.EndUpdate()
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            strMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Public Sub initialView()
        ' m_DoNotExec stays True while the control states are set and the tree is rebuilt, and is
        ' reset afterwards.
        m_DoNotExec = True
        Me.chkSerialNo.Checked = g_Setting.frmLog_chkSerialNo
        Me.chkStationID.Checked = g_Setting.frmLog_chkStationID
        Me.chkUserID.Checked = g_Setting.frmLog_chkUserID
        ' With no filter checked, the base group is shown. rdbDate is set first so that date mode
        ' remains when the saved type setting is False. With any filter checked, item mode is
        ' forced, since only that path layout is parsed with filters.
        If Me.chkSerialNo.Checked = False And Me.chkStationID.Checked = False And Me.chkUserID.Checked = False Then
            grpBase.Visible = True
            Me.rdbDate.Checked = True
            Me.rdbType.Checked = g_Setting.frmLog_rdbType
        Else
            grpBase.Visible = False
            Me.rdbType.Checked = True
        End If
        Call RefreshHistoryTree()
        m_DoNotExec = False
    End Sub

    Private Sub lvwHistory_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwHistory.DoubleClick
        Try
            Dim node As System.Windows.Forms.TreeNode
            node = tvwHistory.SelectedNode
            ' The loop looks for the child node whose text equals the first selected row's text.
            ' If none matches, i ends at Nodes.Count, the lookup throws, and the handler reports
            ' the error.
            If node.GetNodeCount(False) > 0 Then
                Dim i As Integer

                For i = 0 To node.Nodes.Count - 1
                    If node.Nodes(i).Text = sender.selecteditems(0).text Then
                        Exit For
                    End If
                Next
                node = node.Nodes(i)
                tvwHistory.SelectedNode = node
                node.Expand()
            End If
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim strMsg As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
