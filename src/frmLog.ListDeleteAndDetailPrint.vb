' Deletes log records from the USB table for whatever the history tree and list point at, handles
' keyboard and right-click input on those two views, runs the import dialog, and prints the
' selected log's details. The delete reads the selected tree path and list row, turns leading path
' segments into SERIALNO, STATIONID and USERID filters according to three checkboxes, and collects
' matching SEQNOs. It then runs one DELETE, chosen by icon indexes, inside a transaction and
' rebuilds the view. Printing has two stages: MakeLogStream copies the detail labels and grid into
' a comma-separated stream kept in m_SRforPrint. pdcList_Print and DrawReportHeader then read that
' stream line by line, so the stream must exist before Print is called.
#Region "Imports句"

Imports System.Drawing.Printing
Imports SMUSBVIEW.General

#End Region

Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

#Region "メンバー宣言"

#End Region

#Region "コントロールイベントメソッド"

    ''' <summary>
    ''' Removes records for the current selection. The branch depends on the list's number-column
    ''' header. When it equals message String121, the list holds single log rows and one SEQNO is
    ''' deleted by kind. Otherwise the list shows groupings under the tree node, and a kind and
    ''' scope (itemType) are inferred from icon indexes. Both branches share one connection and
    ''' transaction, then rebuild the affected view. The Finally block disconnects and restores the
    ''' cursor, even on an early Exit Sub or an exception.
    ''' </summary>
    Private Sub deleteHistoryList()
        Dim seqNo As Integer
        Dim itemType As Short
        Dim sqlCondition, parentPath, itemName As String
        Dim sTime As Date
        Dim cnn As OleDbCon = Nothing
        Dim sSerialNo As String
        Dim isListFromTree As Boolean

        ' Both start empty so later checks on sqlCondition and itemName see a known value when a
        ' branch leaves them unset.
        sqlCondition = ""
        itemName = ""
        Cursor.Current = Cursors.WaitCursor
        Try
            'リストからデータ取得. デリート準備
            If lvwHistory.Columns(LVM_HISTORY_NO_COL).Text = g_ClsAppMessage.GetMessage("String121") Then
                ' The ID and date cells of the row at m_lastSelectedIndex are converted implicitly
                ' to Integer and Date, so a cell that does not parse throws before any connection
                ' is opened.
                seqNo = lvwHistory.Items(m_lastSelectedIndex).SubItems(LVM_HISTORY_ID_COL).Text
                sSerialNo = lvwHistory.Items(m_lastSelectedIndex).SubItems(LVM_HISTORY_SERIAL_NO_COL).Text
                sTime = lvwHistory.Items(m_lastSelectedIndex).SubItems(LVM_HISTORY_LOGDATE_COL).Text
                isListFromTree = True
            Else
                isListFromTree = False
            End If

            'ノードから必要な値を取得(逆解析必要な項目)
            parentPath = tvwHistory.SelectedNode.FullPath
            ' Kept whole because parentPath is consumed segment by segment while the WHERE clause
            ' is built; the original path is needed afterwards to reselect and expand the same
            ' node.
            Dim strOriginal As String = parentPath
            Dim tn As TreeNode = tvwHistory.SelectedNode
            Dim itemImageIndex As Short = lvwHistory.Items(m_lastSelectedIndex).ImageIndex
            Dim strYearMonth As String = ""

            If isListFromTree = False Then
                'リストはツリーから設定
                If (rdbType.Checked) Then
                    ' strYearMonth must end up with the year in characters 0-3 and the month in
                    ' 5-6 for the date ranges below. With rdbType checked, it is the list item
                    ' text for a month icon (4) or else the node's last path segment. Otherwise it
                    ' is the path without its last segment, or the whole path when there is only
                    ' one segment.
                    If (itemImageIndex = 4) Then
                        strYearMonth = lvwHistory.Items(m_lastSelectedIndex).Text
                    Else
                        strYearMonth = Mid(parentPath, InStrRev(parentPath, "\") + 1)
                    End If
                Else
                    If (InStr(parentPath, "\") > 0) Then
                        strYearMonth = Mid(parentPath, 1, InStrRev(parentPath, "\") - 1)
                    Else
                        strYearMonth = parentPath
                    End If
                End If

                '削除する単位を決める 
                Select Case itemImageIndex
                    ' itemType picks the DELETE below from the list item's icon and, for icons 4,
                    ' 7 and 8, the selected node's icon. Any pairing not matched leaves itemType
                    ' at 0, so nothing is deleted but the commit and tree rebuild still run.
                    ' Example: a month item (4) under a node with icon 7 that has a parent gives
                    ' 3, a calibration delete for that month.
                    Case 0, 1, 18, 19, 20, 21, 22
                        itemType = 1    '全てのキャリブレーションログ&バンプテストログ
                    Case 4
                        If tn Is Nothing Then
                            itemType = 6 '全ログ(日付指定)
                        Else
                            Select Case tn.ImageIndex
                                Case 7, 8
                                    Dim tnP As TreeNode = tn.Parent
                                    If tnP Is Nothing Then
                                        itemType = 5    '全てのキャリブレーションログ&全てのバンプテスト
                                    Else
                                        itemType = 3    '月別キャリブレーションログ&月別バンプテスト
                                    End If
                            End Select
                        End If

                    Case 7, 8
                        If tn Is Nothing Then
                            itemType = 4    '全てのキャリブレーションログ&全てのバンプテスト
                        Else
                            Select Case tn.ImageIndex
                                Case 0, 1, 18, 19, 20, 21, 22
                                    itemType = 2    'PID単位(キャリブレーション、バンプテスト）
                                Case 4
                                    itemType = 7   'CAL,BUMP(年)
                            End Select
                        End If
                End Select


                'SQL の Where部を作成
                Dim isPathLeft As Boolean = True
                ' Each checked filter consumes the leading segment of parentPath in the fixed
                ' order serial, station, user, doubling single quotes so the value stays inside
                ' its literal. Example: path A\B\C with all three checked gives WHERE SERIALNO =
                ' 'A' AND STATIONID = 'B' AND USERID = 'C', leaving parentPath empty.
                If (chkSerialNo.Checked) Then
                    sqlCondition = "WHERE"
                    If (InStr(parentPath, "\") > 0) Then
                        sqlCondition &= " SERIALNO = '" & parentPath.Substring(0, InStr(parentPath, "\") - 1).Replace("'", "''") & "'"
                        parentPath = Mid(parentPath, InStr(parentPath, "\") + 1)
                    Else
                        sqlCondition &= " SERIALNO = '" & parentPath.Replace("'", "''") & "'"
                        parentPath = ""
                    End If
                End If

                If (chkStationID.Checked) Then
                    If sqlCondition = "" Then
                        sqlCondition = "WHERE"
                    Else
                        sqlCondition &= " AND"
                    End If

                    If (InStr(parentPath, "\") > 0) Then
                        sqlCondition &= " STATIONID = '" & parentPath.Substring(0, InStr(parentPath, "\") - 1).Replace("'", "''") & "'"
                        parentPath = Mid(parentPath, InStr(parentPath, "\") + 1)
                    Else
                        If parentPath = "" Then
                            ' The path is used up, so the station is the clicked list item itself;
                            ' isPathLeft = False then skips the user condition, since that item
                            ' sits at station level.
                            sqlCondition &= " STATIONID = '" & lvwHistory.Items(m_lastSelectedIndex).Text.Replace("'", "''") & "'"
                            isPathLeft = False
                        Else
                            sqlCondition &= " STATIONID = '" & parentPath.Replace("'", "''") & "'"
                            parentPath = ""
                        End If
                    End If

                End If

                ' Runs only while isPathLeft is True; when the path is already used up, the
                ' clicked list item's text becomes the user ID.
                If (chkUserID.Checked And isPathLeft = True) Then
                    If sqlCondition = "" Then
                        sqlCondition = "WHERE"
                    Else
                        sqlCondition &= " AND"
                    End If

                    If (InStr(parentPath, "\") > 0) Then
                        sqlCondition &= " USERID = '" & parentPath.Substring(0, InStr(parentPath, "\") - 1).Replace("'", "''") & "'"
                        parentPath = Mid(parentPath, InStr(parentPath, "\") + 1)
                    Else
                        If parentPath = "" Then
                            sqlCondition &= " USERID = '" & lvwHistory.Items(m_lastSelectedIndex).Text.Replace("'", "''") & "'"
                        Else
                            sqlCondition &= " USERID = '" & parentPath.Replace("'", "''") & "'"
                            parentPath = ""
                        End If
                    End If

                End If

            Else
                If rdbType.Checked Then
                    ' In the single-record case the log kind is read from the path. With rdbType
                    ' checked it is the second-to-last segment, otherwise the last. Example: path
                    ' A\B\C gives B when checked and C when not. Trim removes padding before the
                    ' name is matched against the two kind names below.
                    itemName = parentPath.Substring(0, InStrRev(parentPath, "\") - 1)
                    itemName = Mid(itemName, InStrRev(itemName, "\") + 1)
                Else
                    itemName = parentPath.Substring(InStrRev(parentPath, "\"))
                End If
                itemName = Trim(itemName)

            End If

            ' The retry interval and count go to the connection wrapper; everything from
            ' BeginTrans to CommitTrans runs as one transaction, so the SEQNO lookup and the
            ' DELETE see the same data.
            cnn = New OleDbCon(g_LogDataLocation, MDB_PASSWORD, SQL_RETRY_INTERVAL, SQL_RETRY_TIMES)
            cnn.BeginTrans()

            If isListFromTree = False Then
                'ツリーからリスト作成
                Dim seqNoCondition, seqNoSeparator As String
                Dim rd As OleDb.OleDbDataReader

                seqNoCondition = ""
                If sqlCondition <> "" Then
                    ' Turns the filters into a comma list of distinct SEQNOs for the IN clauses
                    ' below; for example, rows with SEQNO 12 and 15 give 12,15. With no filter
                    ' checked, no lookup is made and seqNoCondition stays empty.
                    sqlCondition = "SELECT DISTINCT SEQNO FROM USB " & sqlCondition
                    rd = cnn.SelectSql(sqlCondition)
                    seqNoSeparator = ""
                    While rd.Read
                        seqNoCondition &= seqNoSeparator & rd.GetValue(0)
                        seqNoSeparator = ","
                    End While
                    rd.Close()
                End If

                Select Case itemType
                    ' Deletes every row carrying one of the collected SEQNOs, whatever its ITEM,
                    ' so calibration and bump test logs go together.
                    Case 1
                        '全てのキャリブレーションログ&全てのバンプテスト
                        sqlCondition = "DELETE"
                        sqlCondition &= " FROM USB"
                        sqlCondition &= " WHERE SEQNO IN (" & seqNoCondition & ")"
                        cnn.ExecuteSql(sqlCondition)

                    Case 2
                        'キャリブレーション、バンプテスト 
                        Select Case itemImageIndex
                            ' Here the kind comes from the list item's icon. Icon 7 matches ITEM
                            ' exactly as CALIBRATION, and icon 8 matches BUMP TEST after trimming
                            ' ITEM. Other icons delete nothing.
                            Case 7
                                'キャリブレーション
                                sqlCondition = "DELETE"
                                sqlCondition &= " FROM USB"
                                sqlCondition &= " WHERE SEQNO IN (" & seqNoCondition & ")"
                                sqlCondition &= " AND ITEM = 'CALIBRATION'"
                                cnn.ExecuteSql(sqlCondition)

                            Case 8
                                'バンプテスト
                                sqlCondition = "DELETE"
                                sqlCondition &= " FROM USB"
                                sqlCondition &= " WHERE SEQNO IN (" & seqNoCondition & ")"
                                sqlCondition &= " AND trim(ITEM) = 'BUMP TEST'"
                                cnn.ExecuteSql(sqlCondition)

                            Case Else  '//何もしない
                        End Select

                    Case 3
                        '月別キャリブレーションログ&月別バンプテスト
                        Select Case tn.ImageIndex
                            Case 7
                                'キャリブレーション
                                sqlCondition = "DELETE"
                                sqlCondition &= " FROM USB"
                                sqlCondition &= " WHERE SEQNO IN (" & seqNoCondition & ")"
                                sqlCondition &= " AND ITEM = 'CALIBRATION'"
                                ' The range runs from the first day of the month up to, but not
                                ' including, the first day of the next month. Format with "s"
                                ' yields a sortable date-time whose first 10 characters are
                                ' yyyy-MM-dd, placed between # delimiters. For month 12 of year Y,
                                ' AddMonths moves the upper bound to (Y+1)-01-01.
                                sqlCondition = sqlCondition & " AND TIMEDATE >= #" & Format(New DateTime(CInt(strYearMonth.Substring(0, 4)), CInt(strYearMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND TIMEDATE < #" & Format(New DateTime(CInt(strYearMonth.Substring(0, 4)), CInt(strYearMonth.Substring(5, 2)), 1).AddMonths(+1), "s").Substring(0, 10) & "#"
                                cnn.ExecuteSql(sqlCondition)

                            Case 8
                                'バンプテスト
                                sqlCondition = "DELETE"
                                sqlCondition &= " FROM USB"
                                sqlCondition &= " WHERE SEQNO IN (" & seqNoCondition & ")"
                                sqlCondition &= " AND trim(ITEM) = 'BUMP TEST'"
                                sqlCondition = sqlCondition & " AND TIMEDATE >= #" & Format(New DateTime(CInt(strYearMonth.Substring(0, 4)), CInt(strYearMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND TIMEDATE < #" & Format(New DateTime(CInt(strYearMonth.Substring(0, 4)), CInt(strYearMonth.Substring(5, 2)), 1).AddMonths(+1), "s").Substring(0, 10) & "#"
                                cnn.ExecuteSql(sqlCondition)

                            Case Else  '//何もしない
                        End Select

                    ' No SEQNO filter is applied, so the checkboxes do not narrow this case: every
                    ' calibration row (icon 7) or every bump test row (icon 8) in the table is
                    ' removed.
                    Case 4
                        '全てのキャリブレーションログ&バンプテスト
                        If itemImageIndex = 7 Then
                            'すべてのキャリブレーション
                            sqlCondition = "DELETE"
                            sqlCondition &= " FROM USB"
                            sqlCondition &= " WHERE ITEM = 'CALIBRATION'"
                            cnn.ExecuteSql(sqlCondition)

                        ElseIf itemImageIndex = 8 Then
                            'すべてのバンプテスト
                            sqlCondition = "DELETE"
                            sqlCondition &= " FROM USB"
                            sqlCondition &= " WHERE trim(ITEM) = 'BUMP TEST'"
                            cnn.ExecuteSql(sqlCondition)
                        End If

                    Case 5, 7
                        '全てのキャリブレーション or 全てのバンプテスト
                        Dim kindImageIndex As Short
                        ' For case 5 the kind comes from the selected node's icon, for case 7 from
                        ' the list item's icon. Either way the DELETE covers the single calendar
                        ' month taken from strYearMonth and ignores the SEQNO list.
                        If itemType = 5 Then
                            kindImageIndex = tn.ImageIndex
                        Else
                            kindImageIndex = itemImageIndex
                        End If

                        Select Case kindImageIndex
                            Case 7
                                '年のキャリブレーション
                                sqlCondition = "DELETE"
                                sqlCondition &= " FROM USB"
                                sqlCondition &= " WHERE ITEM = 'CALIBRATION'"
                                sqlCondition = sqlCondition & " AND TIMEDATE >= #" & Format(New DateTime(CInt(strYearMonth.Substring(0, 4)), CInt(strYearMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND TIMEDATE < #" & Format(New DateTime(CInt(strYearMonth.Substring(0, 4)), CInt(strYearMonth.Substring(5, 2)), 1).AddMonths(+1), "s").Substring(0, 10) & "#"
                                cnn.ExecuteSql(sqlCondition)

                            Case 8
                                '年のバンプテスト
                                sqlCondition = "DELETE"
                                sqlCondition &= " FROM USB"
                                sqlCondition &= " WHERE trim(ITEM) = 'BUMP TEST'"
                                sqlCondition = sqlCondition & " AND TIMEDATE >= #" & Format(New DateTime(CInt(strYearMonth.Substring(0, 4)), CInt(strYearMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND TIMEDATE < #" & Format(New DateTime(CInt(strYearMonth.Substring(0, 4)), CInt(strYearMonth.Substring(5, 2)), 1).AddMonths(+1), "s").Substring(0, 10) & "#"
                                cnn.ExecuteSql(sqlCondition)

                            Case Else  '//何もしない
                        End Select

                    ' Deletes rows of every kind within the month from strYearMonth, again without
                    ' the SEQNO list.
                    Case 6
                        '全てのログ(日付指定)
                        sqlCondition = "DELETE"
                        sqlCondition &= " FROM USB"
                        sqlCondition = sqlCondition & " WHERE TIMEDATE >= #" & Format(New DateTime(CInt(strYearMonth.Substring(0, 4)), CInt(strYearMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND TIMEDATE < #" & Format(New DateTime(CInt(strYearMonth.Substring(0, 4)), CInt(strYearMonth.Substring(5, 2)), 1).AddMonths(+1), "s").Substring(0, 10) & "#"
                        cnn.ExecuteSql(sqlCondition)


                End Select
            Else
                'リストから作成
                ' Only these two kinds delete anything; any other name leaves the data untouched.
                Select Case itemName
                    ' seqNo is the Integer read from the selected row, so it is concatenated
                    ' without quotes; both kinds issue the same DELETE by SEQNO.
                    Case "CALIBRATION"
                        sqlCondition = "DELETE"
                        sqlCondition &= " FROM USB"
                        sqlCondition &= " WHERE SEQNO = " & seqNo
                        cnn.ExecuteSql(sqlCondition)

                    Case "BUMP TEST"
                        sqlCondition = "DELETE"
                        sqlCondition &= " FROM USB"
                        sqlCondition &= " WHERE SEQNO = " & seqNo
                        cnn.ExecuteSql(sqlCondition)

                End Select

            End If

            ' Reached only after the chosen DELETE succeeds; an exception earlier skips the commit
            ' and goes straight to the Finally block.
            cnn.CommitTrans()

            ' After a grouped delete the whole tree is rebuilt, so the old selection is gone. The
            ' loop below walks strOriginal one segment at a time and reselects each matching node.
            ' Example: A\B selects A and expands it, then looks for B among its children, and the
            ' next pass finds the path empty and leaves. A segment with no match clears the list
            ' and stops.
            If isListFromTree = False Then
                '全体表示
                m_DoNotExec = True
                RefreshHistoryTree()
                m_DoNotExec = False

                'もう一度、同じツリーを選択&展開状態にする.
                Dim children As TreeNodeCollection = tvwHistory.Nodes
                Dim strTokens As String
                While True
                    If strOriginal = "" Then
                        Exit Sub
                    End If

                    If InStr(strOriginal, "\") > 0 Then
                        strTokens = strOriginal.Substring(0, InStr(strOriginal, "\") - 1)
                        strOriginal = strOriginal.Substring(InStr(strOriginal, "\"))
                    Else
                        strTokens = strOriginal
                        strOriginal = ""
                    End If

                    Dim Index As Integer = g_ClsOther.GetTreeViewNodeIndex(children, strTokens)
                    If Index < 0 Then
                        lvwHistory.Clear()
                        Exit Sub
                    End If

                    ' Each matched node is selected and expanded so that its children can be
                    ' searched for the next segment.
                    tvwHistory.SelectedNode = children.Item(Index)
                    tvwHistory.SelectedNode.Expand()
                    children = tvwHistory.SelectedNode.Nodes
                End While

            Else
                ' A single-record delete keeps the tree as it is and only reloads the list and
                ' empties the detail pane.
                RefreshHistoryList()
                ClearHistoryDetail()
            End If

        Finally
            ' cnn is still Nothing when the failure came before the connection was created, hence
            ' the check.
            If Not cnn Is Nothing Then cnn.Disconnect()
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' F5 rebuilds the tree with m_DoNotExec held True for the rebuild, the same way as after a
    ''' grouped delete; the Delete key hands over to RefreshDb.
    ''' </summary>
    Private Sub frmLog_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F5 Then
            m_DoNotExec = True
            RefreshHistoryTree()
            m_DoNotExec = False

        ElseIf e.KeyCode = Keys.Delete Then
            RefreshDb()

        End If
    End Sub

    Private Sub tvwHistory_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvwHistory.KeyDown
        ' e.Alt And (KeyCode = D) evaluates both sides. Alt+D runs the tree delete menu handler
        ' directly, passing Nothing for sender and args.
        If e.Alt And e.KeyCode = Keys.D Then
            mniDeleteTree_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub lvwHistory_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvwHistory.KeyDown
        ' Alt+D here runs the list delete menu handler, so the shortcut acts on whichever view has
        ' focus.
        If e.Alt And e.KeyCode = Keys.D Then
            mniDeleteList_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub tvwHistory_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwHistory.MouseDown

        ' A right click does not move the TreeView selection by itself, so the node under the
        ' pointer is selected first and the context-menu delete works on it. On empty space
        ' GetNodeAt gives Nothing and the selection stays.
        If e.Button = MouseButtons.Right Then

            '// マウスが押されているツリーノードを得る
            m_lastClickTreeNode = tvwHistory.GetNodeAt(e.X, e.Y)
            If Not m_lastClickTreeNode Is Nothing Then
                '// 選択状態を切り替える
                tvwHistory.SelectedNode = m_lastClickTreeNode
            End If

        End If

    End Sub

    Private Sub lvwHistory_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwHistory.MouseDown
        ' Records the item under a right click, or Nothing on empty space, for later handlers; the
        ' list's own selection is not changed here.
        If e.Button = MouseButtons.Right Then
            '// マウスが押されているリストアイテムを得る
            m_lastClickListItem = lvwHistory.GetItemAt(e.X, e.Y)
        End If
    End Sub

    ''' <summary>
    ''' frmRead runs modally and is disposed before g_isCancel is read. When the flag is False,
    ''' rdb_CheckedChanged is rerun so that the views reload with the imported data.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Dim dlg As frmRead

        dlg = New frmRead
        dlg.ShowDialog()
        dlg.Dispose()
        If g_isCancel = True Then
            Exit Sub
        End If

        rdb_CheckedChanged(sender, e)

    End Sub

    ''' <summary>
    ''' Prints the detail pane on portrait paper. The configured printer is used when
    ''' g_ClsOther.ExistPrinter reports it, otherwise the default printer. A Win32Exception from
    ''' Print ends quietly. Any other exception is logged with its stack trace and reported with
    ''' message Message000.
    ''' </summary>
    Private Sub btnPrintDetail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrintDetail.Click

        Dim printerName As String
        Dim strMessage As String

        Try
            Dim dlg As New frmPrint
            Dim rtn As DialogResult = dlg.ShowDialog()
            dlg.Dispose()
            If rtn = System.Windows.Forms.DialogResult.Cancel Then Return

            If g_ClsOther.ExistPrinter(g_Setting.Printer) Then
                printerName = g_Setting.Printer
            Else
                printerName = ""
            End If

            Dim ms As IO.MemoryStream
            ms = MakeLogStream(",")

            m_SRforPrint = New IO.StreamReader(ms)

            Dim pd As New PrintDocument
            If printerName <> "" Then pd.PrinterSettings.PrinterName = printerName

            '/// Portrait  指定 ///
            pd.DefaultPageSettings.Margins.Left = 10
            ' Margins are in hundredths of an inch: 0.1 in left (set just above), 0.4 in right and
            ' top, 0.8 in bottom.
            pd.DefaultPageSettings.Margins.Right = 40
            pd.DefaultPageSettings.Margins.Top = 40
            pd.DefaultPageSettings.Margins.Bottom = 80
            pd.DefaultPageSettings.Landscape = False
            pd.DocumentName = Application.ProductName

            ' The handler draws one page and never sets HasMorePages, so the whole report comes
            ' out as a single page.
            AddHandler pd.PrintPage, New System.Drawing.Printing.PrintPageEventHandler(AddressOf pdcList_Print)

            Try
                pd.Print()
            Catch ex As System.ComponentModel.Win32Exception
                Return
            End Try 'Catch2

        Catch ex As System.Exception

            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.CrLf & ex.StackTrace)
            strMessage = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)


        End Try 'Try1

    End Sub

    '/// 再印刷用ワーク作成　///
    Private Function MakeLogStream(ByVal sep As String) As System.IO.MemoryStream

        ' Builds the printable text. It starts with a title chosen by m_LogType (String512 for
        ' CALIBRATION, String511 otherwise) and an Item/Value heading. Four label/value rows
        ' follow for date, serial, station and user, then the detail grid's column headers and one
        ' line per detail row. A trailing empty line closes it. Fields are joined by sep and each
        ' line ends with CRLF.
        Dim lvwS As ListViewItem
        Dim clmH As ColumnHeader
        Dim ms As New System.IO.MemoryStream
        ' The writer is not disposed, since closing it would also close the MemoryStream handed
        ' back to the caller.
        Dim sw As New System.IO.StreamWriter(ms)
        Dim str, rep As String

        If m_LogType = "CALIBRATION" Then
            rep = g_ClsAppMessage.GetMessage("String512")
        Else
            rep = g_ClsAppMessage.GetMessage("String511")
        End If

        sw.Write(rep)
        sw.Write(ControlChars.CrLf)

        '// Head
        sw.Write(g_ClsAppMessage.GetMessage("String141"))
        sw.Write(sep)
        sw.Write(g_ClsAppMessage.GetMessage("String142"))
        sw.Write(ControlChars.CrLf)
        '//Date
        sw.Write(lblDate.Text)
        sw.Write(sep)
        sw.Write(txtDate.Text)
        sw.Write(ControlChars.CrLf)
        '//Serial No
        sw.Write(lblSerialNo.Text)
        sw.Write(sep)
        sw.Write(txtSerialNo.Text)
        sw.Write(ControlChars.CrLf)
        '//Station ID
        sw.Write(lblStationID.Text)
        sw.Write(sep)
        sw.Write(txtStationID.Text)
        sw.Write(ControlChars.CrLf)
        '//User ID
        sw.Write(lblUserID.Text)
        sw.Write(sep)
        sw.Write(txtUserID.Text)
        sw.Write(ControlChars.CrLf)

        str = ""
        For Each clmH In lvwDetail.Columns
            sw.Write(str)
            sw.Write(clmH.Text)
            str = sep
        Next
        sw.Write(ControlChars.CrLf)

        Dim idx As Integer
        For Each lvwS In lvwDetail.Items    '// Item
            str = ""
            ' Reads one subitem per column, so every written row has the same field count as the
            ' header line.
            For idx = 0 To lvwDetail.Columns.Count - 1
                sw.Write(str)
                sw.Write(lvwS.SubItems(idx).Text)
                str = sep
            Next
            sw.Write(ControlChars.CrLf)
        Next
        sw.Write(ControlChars.CrLf)

        ' Flush pushes the writer's buffer into the stream and Seek rewinds it, so a reader
        ' created on it starts at the title line.
        sw.Flush()
        ms.Seek(0, IO.SeekOrigin.Begin)

        MakeLogStream = ms

    End Function

    ''' <summary>
    ''' Runs for each page of the print job. It takes the first stream line as the title, drawn in
    ''' 14pt bold at the top-left margin. The current time in general format is right-aligned on the
    ''' same row. DrawReportHeader then draws the remaining lines. All fonts use the system menu
    ''' font's face.
    ''' </summary>
    Private Sub pdcList_Print(ByVal sender As Object, ByVal e As PrintPageEventArgs)

        Dim printFont_Hader As System.Drawing.Font
        Dim printFont_H As System.Drawing.Font
        Dim LineCount As Integer = 0
        Dim printFont_D As System.Drawing.Font
        Dim mybrush As New SolidBrush(Color.Black)
        Dim strFormat As New StringFormat
        Dim strFormatRt As New StringFormat
        Dim txtBuf, strDate As String
        Dim lineHeight As Integer

        strFormat.Alignment = StringAlignment.Near
        strFormatRt.Alignment = StringAlignment.Far

        printFont_Hader = New Font(SystemInformation.MenuFont.Name, 14, FontStyle.Bold)
        printFont_H = New Font(SystemInformation.MenuFont.Name, 11, FontStyle.Bold)
        printFont_D = New Font(SystemInformation.MenuFont.Name, 11, FontStyle.Regular)


        ' Line pitch is the detail font height plus 2 units; every row's y is Top + LineCount *
        ' lineHeight.
        lineHeight = printFont_D.GetHeight(e.Graphics) + 2

        txtBuf = m_SRforPrint.ReadLine
        strDate = Format(Now, "G")         'Set Date

        e.Graphics.DrawString(txtBuf, printFont_Hader, mybrush, e.MarginBounds.Left, e.MarginBounds.Top + (LineCount * lineHeight), strFormat)
        e.Graphics.DrawString(strDate, printFont_H, mybrush, e.MarginBounds.Right, e.MarginBounds.Top + (LineCount * lineHeight), strFormatRt)

        ' The heading starts at row 4, so rows 1 to 3 stay blank below the title.
        LineCount = LineCount + 4

        DrawReportHeader(LineCount, e)

    End Sub

    '/// 明細の印刷 ///
    Private Sub DrawReportHeader(ByVal LineCount As Integer, ByVal e As PrintPageEventArgs)

        ' Draws the rest of MakeLogStream's lines, one row each from LineCount down: the
        ' Item/Value heading, the date, serial, station and user rows, the gas table's column
        ' header and its detail rows. Fields split on the comma go into columns of a seventh of
        ' the page width; the two heading rows are bold and underlined.
        Dim printFont_H As New Font(SystemInformation.MenuFont.Name, 11, FontStyle.Bold)
        Dim printFont_D As New Font(SystemInformation.MenuFont.Name, 11, FontStyle.Regular)
        Dim mybrush As New SolidBrush(Color.Black)
        Dim pn As New Pen(Color.Black, 1)
        Dim lineHeight As Integer = printFont_D.GetHeight(e.Graphics) + 2
        ' The quotient is rounded when assigned to Integer; for example, a 750-unit margin width
        ' gives 107, and fields are placed at Left, Left + 107, Left + 214 and so on.
        Dim nFldWidth As Integer = e.MarginBounds.Width / 7
        Dim nRow As Integer = 0
        Dim nYPos, idx As Integer
        Dim fields() As String
        Dim fnt As Font
        Dim sLine As String = m_SRforPrint.ReadLine

        ' Reads until ReadLine returns Nothing at the end of the stream; the trailing empty line
        ' from MakeLogStream splits into one empty field and is drawn as an empty row.
        Do Until sLine Is Nothing
            fields = Split(sLine, ",")
            nYPos = e.MarginBounds.Top + (LineCount * lineHeight)
            ' Row 0 is the Item/Value heading, row 5 the gas table's column header.
            If nRow = 0 Or nRow = 5 Then
                fnt = printFont_H
                ' The rule sits at the bottom edge of the row, one line pitch below its top.
                e.Graphics.DrawLine(pn, e.MarginBounds.Left, nYPos + lineHeight, e.MarginBounds.Right, nYPos + lineHeight)
            Else
                fnt = printFont_D
            End If
            For idx = 0 To fields.Length - 1
                e.Graphics.DrawString(fields(idx), fnt, mybrush, e.MarginBounds.Left + idx * nFldWidth, nYPos)
            Next
            ' A blank row sets the gas table apart from the user row.
            If nRow = 4 Then LineCount = LineCount + 1
            LineCount = LineCount + 1
            nRow = nRow + 1
            sLine = m_SRforPrint.ReadLine
        Loop

    End Sub

#End Region

End Class
