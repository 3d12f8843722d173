' Deletes log records from the USB table according to the node selected in the history tree, and
' controls the delete command on the list view's menu. deleteHistoryTree reads the selected node's
' path and icon to choose a delete scope. It turns the leading path segments into ID filters,
' collects the matching SEQNO values and runs one DELETE inside a transaction. It then rebuilds
' the tree and reselects as much of the old path as still exists. mnuList_Popup enables the list
' delete command only for a consistent selection, and mniDeleteList_Click asks for a password and
' a confirmation before calling deleteHistoryList.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports SMUSBVIEW.General

Partial Public Class frmLog
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Chooses a scope code from the node's ImageIndex and its parents. A title icon gives 1, and
	''' an item icon (7 or 8) under a title gives 2. A month node (4) under an item that has a
	''' parent gives 3, and a root item gives 4. A month node under a root item gives 5, a root
	''' month node gives 6, and an item under a month node gives 7. Any other combination leaves
	''' deleteMode at 0, so no DELETE statement is issued.
	''' </summary>
	Private Sub deleteHistoryTree()
		Dim Messages As String
		Dim iRetCnt As Integer
		Dim Con As OleDbCon = Nothing
		Dim deleteMode As Short
		Dim strYearMonth As String
		Dim sqlCondition As String
		Dim seqNoList As String
		
		Dim parentNode As TreeNode
		Dim treeNodeCollection As TreeNodeCollection
		Dim strToken As String
		Dim path As String
		Dim strOriginal As String
		Dim nodeType As Short
		
		Dim isPathLeft As Boolean
		
		' The Finally block restores the cursor, including after the early Exit Sub.
		System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
		Try
			' The code expects a selected node and splits FullPath on a backslash, so it relies on
			' the tree using that path separator.
			path = tvwHistory.SelectedNode.FullPath
			' path is consumed segment by segment by the ID filters, so this copy is kept for
			' reselecting the node after the tree is rebuilt.
			strOriginal = path
			nodeType = tvwHistory.SelectedNode.ImageIndex
			parentNode = tvwHistory.SelectedNode.Parent
			
			'指定階層の特定（パス名から年月を取得しておく）
			strYearMonth = ""
			' With rdbType checked, "SN1\2015/03" gives "2015/03". Otherwise "2015/03\SN1" gives
			' "2015/03". Only the first seven characters are read later.
			If rdbType.Checked Then
				If InStr(path, "\") > 0 Then
					strYearMonth = Mid(path, InStrRev(path, "\") + 1)
				End If
			Else
				If InStr(path, "\") > 0 Then
					strYearMonth = Mid(path, 1, InStrRev(path, "\") - 1)
				Else
					strYearMonth = path
				End If
			End If
			
			'削除階層の特定（ツリーとノードパス名から取得）
			Select Case nodeType
				Case 0, 1, 2, 3, 18, 19, 20, 21, 22
					'台帳タイトル
					deleteMode = 1
				Case 4
					' A month node's scope depends on whether its item parent is at the root (5)
					' or deeper (3).
					If parentNode Is Nothing Then
						deleteMode = 6
					Else
						Select Case parentNode.ImageIndex
							Case 7, 8
								If Not parentNode.Parent Is Nothing Then
									deleteMode = 3
								Else
									deleteMode = 5
								End If
						End Select
					End If
				Case 7, 8
					If parentNode Is Nothing Then
						deleteMode = 4
					Else
						Select Case parentNode.ImageIndex
							Case 0, 1, 2, 3, 18, 19, 20, 21, 22
								'台帳タイトル
								deleteMode = 2
							Case 4
								deleteMode = 7
						End Select
					End If
			End Select
			
			'IDが存在するかどうか
			isPathLeft = True
			sqlCondition = ""
			' The filters take leading segments in the fixed order serial, station, user. With the
			' serial and station boxes checked, "SN1\ST2\2015/03" gives WHERE SERIALNO = 'SN1' AND
			' STATIONID = 'ST2' and leaves "2015/03". Doubling apostrophes keeps them inside the
			' SQL literal.
			If chkSerialNo.Checked Then
				sqlCondition = "WHERE"
                If InStr(path, "\") > 0 Then
                    sqlCondition = sqlCondition & " SERIALNO = '" & path.Substring(0, InStr(path, "\") - 1).Replace("'", "''") & "'"
                    path = Mid(path, InStr(path, "\") + 1)
                Else
                    sqlCondition = sqlCondition & " SERIALNO = '" & path.Replace("'", "''") & "'"
                    path = ""
                    ' No segments remain, so the later filters are skipped.
                    isPathLeft = False
                End If
			End If
			
			If (chkStationID.Checked And isPathLeft) Then
				If sqlCondition = "" Then
					sqlCondition = "WHERE"
				Else
					sqlCondition = sqlCondition & " AND"
				End If
				
                If InStr(path, "\") > 0 Then
                    sqlCondition = sqlCondition & " STATIONID = '" & path.Substring(0, InStr(path, "\") - 1).Replace("'", "''") & "'"
                    path = Mid(path, InStr(path, "\") + 1)
                Else
                    sqlCondition = sqlCondition & " STATIONID = '" & path.Replace("'", "''") & "'"
                    path = ""
                    isPathLeft = False
                End If
			End If
			
			If (chkUserID.Checked And isPathLeft) Then
				If sqlCondition = "" Then
					sqlCondition = "WHERE"
				Else
					sqlCondition = sqlCondition & " AND"
				End If
				
                If InStr(path, "\") > 0 Then
                    sqlCondition = sqlCondition & " USERID = '" & path.Substring(0, InStr(path, "\") - 1).Replace("'", "''") & "'"
                    path = Mid(path, InStr(path, "\") + 1)
                Else
                    sqlCondition = sqlCondition & " USERID = '" & path.Replace("'", "''") & "'"
                    path = ""
                End If
            End If
			
			' The connection opens only after parsing, and the Finally block disconnects it on
			' every exit path.
			Con = New OleDbCon(g_LogDataLocation, MDB_PASSWORD, SQL_RETRY_INTERVAL, SQL_RETRY_TIMES)
			
			'削除基準に一致するデータを取得しておく
			seqNoList = ""
            ' If no ID filter is checked, sqlCondition is empty, no SELECT runs, and seqNoList stays
            ' empty.
            If sqlCondition <> "" Then
                sqlCondition = "SELECT DISTINCT SEQNO FROM USB " & sqlCondition
                Dim dr As OleDbDataReader = Con.SelectSql(sqlCondition)
                Dim comma As String = ""
                While dr.Read
                    ' SEQNO values are joined unquoted, such as "12,15,20", for use inside IN
                    ' (...).
                    seqNoList = seqNoList & comma & dr.GetValue(0)
                    comma = ","
                End While
                dr.Close()
            End If
			' Modes 1 to 3 put seqNoList inside IN (...), so they stop with a warning when nothing
			' matched or no ID box is checked. Modes 4 to 7 do not use the list.
			If seqNoList = "" And (deleteMode = 1 Or deleteMode = 2 Or deleteMode = 3) Then
				Messages = g_ClsAppMessage.GetMessage("Message594")
				MessageBox.Show(Messages, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
				Exit Sub
			End If
			' Every DELETE runs between BeginTrans and CommitTrans. If ExecuteSql throws,
			' CommitTrans is skipped and the exception leaves the method after the Finally block.
			Con.BeginTrans()
			Select Case deleteMode
				Case 1
					'全体削除
					sqlCondition = "DELETE"
					'1:対象
					sqlCondition = sqlCondition & " FROM USB "
					sqlCondition = sqlCondition & " WHERE SEQNO IN (" & seqNoList & ")"
					Con.ExecuteSql(sqlCondition)
				Case 2
					'台帳タイトル
					Select Case nodeType
						Case 7
							'校正タイトル
							'ITEM= 'CALIBRATION'
							sqlCondition = "DELETE"
							'1:対象
							sqlCondition = sqlCondition & " FROM USB"
							sqlCondition = sqlCondition & " WHERE SEQNO IN (" & seqNoList & ") "
							sqlCondition = sqlCondition & " AND ITEM = 'CALIBRATION'"
							Con.ExecuteSql(sqlCondition)
						Case 8
							'BTタイトル
							'ITEM= 'BUMP TEST'
							sqlCondition = "DELETE"
							'1:対象
							sqlCondition = sqlCondition & " FROM USB"
							sqlCondition = sqlCondition & " WHERE SEQNO IN (" & seqNoList & ") "
							' Only the bump-test match trims ITEM. The calibration match compares
							' the stored value exactly.
							sqlCondition = sqlCondition & " AND trim(ITEM) = 'BUMP TEST'"
							Con.ExecuteSql(sqlCondition)
					End Select
				Case 3
					'年月
					Select Case parentNode.ImageIndex
						Case 7
							'校正タイトル
							'ITEM= 'CALIBRATION'
							sqlCondition = "DELETE"
							'1:対象
							sqlCondition = sqlCondition & " FROM USB"
							sqlCondition = sqlCondition & " WHERE SEQNO IN (" & seqNoList & ") "
							sqlCondition = sqlCondition & " AND ITEM = 'CALIBRATION'"
							' strYearMonth is read as a year and month at positions 0-3 and 5-6. For
							' "2015/03", the range is #2015-03-01# up to #2015-04-01#. The "s"
							' format cut to 10 characters gives the date part only. AddMonths
							' rolls December over into January of the next year.
							sqlCondition = sqlCondition & " AND TIMEDATE >= #" & Format(New Date(strYearMonth.Substring(0, 4), strYearMonth.Substring(5, 2), 1), "s").Substring(0, 10)
							sqlCondition = sqlCondition & "# AND TIMEDATE < #" & Format(New Date(strYearMonth.Substring(0, 4), strYearMonth.Substring(5, 2), 1).AddMonths(1), "s").Substring(0, 10) & "#"
							Con.ExecuteSql(sqlCondition)
						Case 8
							'BTタイトル
							'ITEM= 'BUMP TEST'
							sqlCondition = "DELETE"
							'1:対象
							sqlCondition = sqlCondition & " FROM USB"
							sqlCondition = sqlCondition & " WHERE SEQNO IN (" & seqNoList & ") "
							sqlCondition = sqlCondition & " AND trim(ITEM) = 'BUMP TEST'"
							sqlCondition = sqlCondition & " AND TIMEDATE >= #" & Format(New Date(strYearMonth.Substring(0, 4), strYearMonth.Substring(5, 2), 1), "s").Substring(0, 10)
							sqlCondition = sqlCondition & "# AND TIMEDATE < #" & Format(New Date(strYearMonth.Substring(0, 4), strYearMonth.Substring(5, 2), 1).AddMonths(1), "s").Substring(0, 10) & "#"
							Con.ExecuteSql(sqlCondition)
					End Select
				Case 4
					'台帳タイトル
					Select Case nodeType
						Case 7
							'校正タイトル
							'ITEM= 'CALIBRATION'
							sqlCondition = "DELETE"
							'1:対象
							sqlCondition = sqlCondition & " FROM USB"
							sqlCondition = sqlCondition & " WHERE ITEM = 'CALIBRATION'"
							Con.ExecuteSql(sqlCondition)
						Case 8
							'BTタイトル
							'ITEM= 'BUMP TEST'
							sqlCondition = "DELETE"
							'1:対象
							sqlCondition = sqlCondition & " FROM USB"
							sqlCondition = sqlCondition & " WHERE trim(ITEM) = 'BUMP TEST'"
							Con.ExecuteSql(sqlCondition)
					End Select
				Case 5, 7
					'年月
					'台帳タイトル
					If deleteMode = 5 Then
						iRetCnt = parentNode.ImageIndex
					Else
						iRetCnt = nodeType
					End If
					
					Select Case iRetCnt
						Case 7
							'校正タイトル
							'ITEM= 'CALIBRATION'
							sqlCondition = "DELETE"
							'1:対象
							sqlCondition = sqlCondition & " FROM USB"
							sqlCondition = sqlCondition & " WHERE ITEM = 'CALIBRATION'"
							sqlCondition = sqlCondition & " AND TIMEDATE >= #" & Format(New Date(strYearMonth.Substring(0, 4), strYearMonth.Substring(5, 2), 1), "s").Substring(0, 10)
							sqlCondition = sqlCondition & "# AND TIMEDATE < #" & Format(New Date(strYearMonth.Substring(0, 4), strYearMonth.Substring(5, 2), 1).AddMonths(1), "s").Substring(0, 10) & "#"
							Con.ExecuteSql(sqlCondition)
						Case 8
							'BTタイトル
							'ITEM= 'BUMP TEST'
							sqlCondition = "DELETE"
							'1:対象
							sqlCondition = sqlCondition & " FROM USB"
							sqlCondition = sqlCondition & " WHERE trim(ITEM) = 'BUMP TEST'"
							sqlCondition = sqlCondition & " AND TIMEDATE >= #" & Format(New Date(strYearMonth.Substring(0, 4), strYearMonth.Substring(5, 2), 1), "s").Substring(0, 10)
							sqlCondition = sqlCondition & "# AND TIMEDATE < #" & Format(New Date(strYearMonth.Substring(0, 4), strYearMonth.Substring(5, 2), 1).AddMonths(1), "s").Substring(0, 10) & "#"
							Con.ExecuteSql(sqlCondition)
					End Select
				' A root month node deletes every item in that month.
				Case 6
					'年月
					sqlCondition = "DELETE"
					'1:対象
					sqlCondition = sqlCondition & " FROM USB"
					sqlCondition = sqlCondition & " WHERE TIMEDATE >= #" & Format(New Date(strYearMonth.Substring(0, 4), strYearMonth.Substring(5, 2), 1), "s").Substring(0, 10)
					sqlCondition = sqlCondition & "# AND TIMEDATE < #" & Format(New Date(strYearMonth.Substring(0, 4), strYearMonth.Substring(5, 2), 1).AddMonths(1), "s").Substring(0, 10) & "#"
					Con.ExecuteSql(sqlCondition)
			End Select
			Con.CommitTrans()
			
			'ツリー表示を更新
			m_DoNotExec = True
			RefreshHistoryTree()
			m_DoNotExec = False
			
			'削除した表示に変更する
			treeNodeCollection = tvwHistory.Nodes
			' Walks the saved path one segment at a time through the rebuilt tree. For
			' "SN1\2015/03", InStr returns 4, so Substring(0, 3) gives "SN1" and Substring(4)
			' gives "2015/03", because the 1-based InStr skips the backslash.
			Do While (strOriginal <> "")
				If InStr(strOriginal, "\") > 0 Then
					strToken = strOriginal.Substring(0, InStr(strOriginal, "\") - 1)
					strOriginal = strOriginal.Substring(InStr(strOriginal, "\"))
				Else
					strToken = strOriginal
					strOriginal = ""
				End If
				
				iRetCnt = g_ClsOther.GetTreeViewNodeIndex(treeNodeCollection, strToken)
				' A segment that no longer exists, such as the deleted node itself, clears the
				' list view and stops the walk at its parent.
				If iRetCnt < 0 Then
					lvwHistory.Clear()
					Exit Do
				Else
					tvwHistory.SelectedNode = treeNodeCollection.Item(iRetCnt)
					tvwHistory.SelectedNode.Expand()
					treeNodeCollection = tvwHistory.SelectedNode.Nodes
				End If
			Loop 
			
			'正常終了メッセージ
			Messages = g_ClsAppMessage.GetMessage("Message593")
			' The success message appears after the reselection, for every scope that reaches this
			' point.
			MessageBox.Show(Messages, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
		Finally
			If Not Con Is Nothing Then
				Call Con.Disconnect()
			End If
			System.Windows.Forms.Cursor.Current = Cursors.Default
		End Try
	End Sub
	
	''' <summary>
	''' Sets whether the list delete item is enabled each time the menu opens.
	''' </summary>
	Private Sub mnuList_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuList.Popup
		' If the item last clicked is not the one last selected, the menu refers to a stale item,
		' so delete is disabled.
		If m_lastSelectedListItem Is m_lastClickListItem Then
		Else
			mniDeleteList.Enabled = False
			Return
		End If
		
		' Disables delete without a tree selection or when m_lastSelectedIndex is beyond the
		' list's last item. The later lines rely on both checks.
		If tvwHistory.SelectedNode Is Nothing Or lvwHistory.Items.Count - 1 < m_lastSelectedIndex Then
			mniDeleteList.Enabled = False
			Exit Sub
		End If
		' Icon 16 blocks deletion when it is on the tree node, on the chosen list item or on the
		' node's parent. A root node has no parent and so passes.
		If tvwHistory.SelectedNode.ImageIndex = 16 Then
			mniDeleteList.Enabled = False
		ElseIf lvwHistory.Items.Item(m_lastSelectedIndex).ImageIndex = 16 Then 
			mniDeleteList.Enabled = False
		Else
			If tvwHistory.SelectedNode.Parent Is Nothing Then
				mniDeleteList.Enabled = True
			ElseIf tvwHistory.SelectedNode.Parent.ImageIndex = 16 Then
				mniDeleteList.Enabled = False
			Else
				mniDeleteList.Enabled = True
			End If
		End If
	End Sub
	
	''' <summary>
	''' Repeats the popup's bounds check and then requires a password and a confirmation before
	''' calling deleteHistoryList.
	''' </summary>
	Private Sub mniDeleteList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniDeleteList.Click
		Dim Messages As String
		Try
			If tvwHistory.SelectedNode Is Nothing Or lvwHistory.Items.Count - 1 < m_lastSelectedIndex Then
				Exit Sub
			End If
			Try
				Dim passwd As New frmPassword
				' The dialog is disposed as soon as its result is read.
				Dim ret As DialogResult = passwd.ShowDialog
				passwd.Dispose()
				If ret = DialogResult.Cancel Then
					Exit Sub
				End If
				' Only Yes proceeds. Cancel and any other result exit without deleting.
				If ret <> DialogResult.Yes Then
					Exit Sub
				End If
				
				Messages = g_ClsAppMessage.GetMessage("Message014")
				If MessageBox.Show(Messages, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.Cancel Then Exit Sub
				
				deleteHistoryList()
				
			Catch ex As Exception
				g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
				Messages = g_ClsAppMessage.GetMessage("Message000")
				MessageBox.Show(Messages, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
				Exit Sub
			End Try
		Finally
		End Try
	End Sub
	
End Class
