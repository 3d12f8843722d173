' Builds the history tree of the log viewer window from the USB table of the log database, and
' handles the window's load, close and grouping controls. On load the form fills the ilsHistory
' image list in a fixed order, and the tree code depends on that order through hard-coded
' ImageIndex values. RefreshHistoryTree builds a SELECT DISTINCT query from the grouping
' checkboxes and the rdbType radio button, then turns each result row into a path of nested nodes.
' Selecting a node either lists its children or, for a leaf, loads its records through
' RefreshHistoryList. The shared flag m_DoNotExec is set while code changes controls, so that the
' event handlers this raises return early. Grouping choices are kept in g_Setting and written to
' SMUSBVIEW.ini when the form closes.
Option Strict Off
Option Explicit On
Imports JRO
Imports System.Threading
Imports System.Globalization
Imports VB = Microsoft.VisualBasic

Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

    '----------------------------------------------------
    'PURPOSE : form load routine
    '----------------------------------------------------
    Private Sub frmLog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Shows the wait cursor while images are loaded and the initial view is set up.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Dim size As Size
        Dim jp As CultureInfo

        ' Takes the form's designed size as its minimum, so the user cannot shrink the window
        ' below the layout.
        size.Width = Me.Width
        size.Height = Me.Height
        Me.MinimumSize = size

        Me.Font = g_setting.Font

        jp = New CultureInfo("ja-JP")

        If Thread.CurrentThread.CurrentUICulture.Equals(jp) Then
            Me.Text = "Single Module Data Viewer (Ver.05446)"
        Else
            Me.Text = "Single Module Data Viewer (Ver.05446)"
        End If

        ' Paths are built with backslashes and then converted to the platform's directory
        ' separator.
        btnPrint.Image = New Bitmap((System.Windows.Forms.Application.StartupPath & "\bmp\btnPrint.gif").Replace("\"c, IO.Path.DirectorySeparatorChar))
        btnReport.Image = New Bitmap((System.Windows.Forms.Application.StartupPath & "\bmp\btnPrint.gif").Replace("\"c, IO.Path.DirectorySeparatorChar))
        btnSave.Image = New Bitmap((System.Windows.Forms.Application.StartupPath & "\bmp\btnSave.gif").Replace("\"c, IO.Path.DirectorySeparatorChar))
        btnClipBoard.Image = New Bitmap((System.Windows.Forms.Application.StartupPath & "\bmp\btnClipBoard.gif").Replace("\"c, IO.Path.DirectorySeparatorChar))
        btnImport.Image = New Bitmap((System.Windows.Forms.Application.StartupPath & "\bmp\btnDrive.gif").Replace("\"c, IO.Path.DirectorySeparatorChar))
        ' The list is cleared first so that the append order below fixes each image's index. The
        ' later code depends on it: 0 and 1 are the 2001 and 2003 devices, 2 is station, 3 is
        ' user, 4 is year/month, 7 is calibration, 8 is bump test, and 18 to 22 are the remaining
        ' device models.
        ilsHistory.Images.Clear()
        g_ClsOther.AddBmpToImageList(ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeDevice2001.gif")
        g_ClsOther.AddBmpToImageList(ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeDevice2003.gif")
        g_ClsOther.AddBmpToImageList(ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeStation.gif")
        g_ClsOther.AddBmpToImageList(ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeUser.gif")
        g_ClsOther.AddBmpToImageList(ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeYearMonth.gif")
        g_ClsOther.AddBmpToImageList(ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeInterval.gif")
        g_ClsOther.AddBmpToImageList(ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeAlarm.gif")
        g_ClsOther.AddBmpToImageList(ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeCalibration.gif")
        g_ClsOther.AddBmpToImageList(ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeTest.gif")
        g_ClsOther.AddBmpToImageList(ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeEvent.gif")
        g_ClsOther.AddBmpToImageList(ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeIntervalGraph.gif")
        g_ClsOther.AddBmpToImageList(ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeAlarmGraph.gif")
        g_ClsOther.AddBmpToImageList(ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeList.gif")
        ' issue 12608
        g_ClsOther.AddBmpToImageList(ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeDevice2001CL.gif")
        g_ClsOther.AddBmpToImageList(ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeDevice2003CL.gif")
        g_ClsOther.AddBmpToImageList(ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeEventData.gif")
        g_ClsOther.AddBmpToImageList(ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeMemo.gif")
        g_ClsOther.AddBmpToImageList(ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeNote.gif")
        g_ClsOther.AddBmpToImageList(ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeDevice2009.gif")
        g_ClsOther.AddBmpToImageList(ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeDeviceEAGLE2.gif")
        g_ClsOther.AddBmpToImageList(ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeDevice2012.gif")
        g_ClsOther.AddBmpToImageList(ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeDeviceCX2.gif")
        g_ClsOther.AddBmpToImageList(ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeDevice03.gif")

        ' The data buttons stay disabled until a leaf node is selected in the tree.
        pnlButton.Enabled = False

        Call initialView()

        ' From here on, AfterSelect and the checkbox handlers do their work instead of returning
        ' early.
        m_DoNotExec = False

    End Sub

    '----------------------------------------------------
    'PURPOSE : form closed
    '----------------------------------------------------
    Private Sub frmLog_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Dim clsIniFile As New General.IniFile
        Dim iniPath As String

        ' The settings file sits in the application's startup folder.
        iniPath = Application.StartupPath & "\SMUSBVIEW.ini"

        '2007.1.17"Designファイルを残らないようにINIファイルに格納 Start
        clsIniFile.WriteValueToIniFile("DisplaySetting", "Printer", g_Setting.Printer, iniPath)
        ' The checkbox and radio states are stored as text through CStr. The grouping choices are
        ' saved here only when the form closes, not when they change.
        clsIniFile.WriteValueToIniFile("CurrentSetting", "SerialNo", CStr(g_Setting.frmLog_chkSerialNo), iniPath)
        clsIniFile.WriteValueToIniFile("CurrentSetting", "StationID", CStr(g_Setting.frmLog_chkStationID), iniPath)
        clsIniFile.WriteValueToIniFile("CurrentSetting", "UserID", CStr(g_Setting.frmLog_chkUserID), iniPath)
        clsIniFile.WriteValueToIniFile("CurrentSetting", "Base", CStr(g_Setting.frmLog_rdbType), iniPath)
        clsIniFile.WriteValueToIniFile("CurrentSetting", "SMUSB", g_Setting.PassChypher(g_Setting.PassChypher(g_Setting.Password)), iniPath)

    End Sub

    ''' <summary>
    ''' Asks for confirmation before closing. If the prompt itself fails, the error is logged and
    ''' the close goes ahead.
    ''' </summary>
    Private Sub frmLog_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim msg As String
        Dim icon As MessageBoxIcon

        Try

            'Confirm exit.
            msg = g_ClsAppMessage.GetMessage("Message013")
            icon = MessageBoxIcon.Question
            ' Cancel keeps the form open and skips the Closed handler's settings write. OK lets
            ' the close continue.
            If MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OKCancel, icon) = Windows.Forms.DialogResult.Cancel Then
                e.Cancel = True
                Exit Sub
            End If

        Catch exp As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            msg = g_ClsAppMessage.GetMessage("Message000")
        End Try

    End Sub

    '----------------------------------------------------
    'PURPOSE : refresh logger history tree
    '----------------------------------------------------
    Private Sub RefreshHistoryTree()
        ' issue 12608
        Dim db As General.OleDbCon = Nothing

        ' The Finally block disconnects the database even if the query fails. The exception still
        ' goes up to the calling handler, which reports it.
        Try

            lvwHistory.Clear()
            pnlButton.Enabled = False
            btnReport.Enabled = False
            ' Clears the list, the detail fields and the buttons first, so nothing from the old
            ' tree stays on screen.
            ClearHistoryDetail()
            ' issue 12608
            db = New General.OleDbCon(g_LogDataLocation, MDB_PASSWORD, SQL_RETRY_INTERVAL, SQL_RETRY_TIMES)

            Dim oRs As OleDb.OleDbDataReader
            Dim TargetNode As TreeNode
            Dim RootNode As TreeNode
            Dim sCaption As String
            Dim nodeIndex As Integer


            Dim strSQL As String = ""
            'Make record set
            strSQL = strSQL & "SELECT DISTINCT"
            'issue 12608
            If chkSerialNo.Checked = True Then
                strSQL = strSQL & " SERIALNO,"
            End If
            If chkStationID.Checked = True Then
                strSQL = strSQL & " STATIONID,"
            End If
            If chkUserID.Checked = True Then
                strSQL = strSQL & " USERID,"
            End If
            ' With rdbType checked, item is grouped before month. Otherwise month comes before
            ' item.
            If rdbType.Checked = True Then
                strSQL = strSQL & " MODEL, ITEM, FORMAT(TIMEDATE,'yyyy/MM')"
            Else
                strSQL = strSQL & " MODEL, FORMAT(TIMEDATE,'yyyy/MM'), ITEM"
            End If
            strSQL = strSQL & " FROM USB"
            ' ORDER BY leaves out MODEL because MODEL never becomes a tree level. The sort matters
            ' because nodes are appended in the order they are first seen.
            strSQL = strSQL & " ORDER BY"
            'issue 12608
            If chkSerialNo.Checked = True Then
                strSQL = strSQL & " SERIALNO,"
            End If
            If chkStationID.Checked = True Then
                strSQL = strSQL & " STATIONID,"
            End If
            If chkUserID.Checked = True Then
                strSQL = strSQL & " USERID,"
            End If
            If rdbType.Checked = True Then
                strSQL = strSQL & " ITEM, FORMAT(TIMEDATE,'yyyy/MM')"
            Else
                strSQL = strSQL & " FORMAT(TIMEDATE,'yyyy/MM'), ITEM"
            End If

            ' issue 12608
            oRs = db.SelectSql(strSQL)

            ' BeginUpdate suppresses repaints while nodes are added one row at a time.
            Me.tvwHistory.BeginUpdate()
            Me.tvwHistory.Nodes.Clear()

            Dim iCol As Integer
            Dim strFldName As String
            Dim idxModel As Integer
            ' issue 12608
            idxModel = oRs.GetOrdinal("MODEL")


            While oRs.Read
                RootNode = Nothing
                With oRs
                    ' Walks the row's columns from left to right, going one level deeper per
                    ' column. For a row with station S1, model GX-2001, item CALIBRATION and a
                    ' month, the path is S1, then CALIBRATION, then the month, and any node that
                    ' already exists is reused.
                    For iCol = 0 To .FieldCount - 1
                        strFldName = oRs.GetName(iCol)
                        ' MODEL is read only to pick images and never becomes a node.
                        If strFldName = "MODEL" Then
                            'does nothing
                        Else
                            sCaption = oRs.GetValue(iCol)
                            ' Looks for the caption at the top level first and under the current
                            ' parent after that. The same caption under different parents
                            ' therefore becomes separate nodes.
                            If RootNode Is Nothing Then
                                nodeIndex = g_ClsOther.GetTreeViewNodeIndex(tvwHistory.Nodes, sCaption)
                            Else
                                nodeIndex = g_ClsOther.GetTreeViewNodeIndex(RootNode.Nodes, sCaption)
                            End If
                            ' An index of -1 means no sibling has this caption, so a new node is
                            ' created and given its image.
                            If nodeIndex = -1 Then 'not found
                                If RootNode Is Nothing Then
                                    TargetNode = tvwHistory.Nodes.Add(sCaption)
                                Else
                                    TargetNode = RootNode.Nodes.Add(sCaption)
                                End If
                                'issue 12608
                                Select Case strFldName
                                    ' Only CALIBRATION and BUMP TEST items get an image. Any other
                                    ' item keeps the node's default image index.
                                    Case "ITEM"
                                        Select Case sCaption.Trim
                                            Case "CALIBRATION"
                                                TargetNode.ImageIndex = 7
                                            Case "BUMP TEST"
                                                TargetNode.ImageIndex = 8
                                        End Select
                                    Case "SERIALNO"
                                        ' A serial-number node's image comes from the model in its
                                        ' row. A model not listed here leaves the node's image
                                        ' unset.
                                        Select Case Trim(oRs.GetValue(idxModel))
                                            Case "GX-2001"
                                                TargetNode.ImageIndex = 0
                                            Case "GX-2003"
                                                TargetNode.ImageIndex = 1
                                            Case "GX-2009"
                                                TargetNode.ImageIndex = 18
                                            Case "EAGLE2"
                                                TargetNode.ImageIndex = 19
                                            Case "GX-2012"
                                                TargetNode.ImageIndex = 20
                                            Case "CX-2"
                                                TargetNode.ImageIndex = 21
                                            Case "GP-03", "OX-03", "HS-03", "CO-03"
                                                TargetNode.ImageIndex = 22
                                        End Select
                                    Case "STATIONID"
                                        TargetNode.ImageIndex = 2
                                    Case "USERID"
                                        TargetNode.ImageIndex = 3
                                    ' The formatted month column's name matches none of the cases
                                    ' above, so it lands here and gets the year/month image, index
                                    ' 4.
                                    Case Else
                                        TargetNode.ImageIndex = 4
                                End Select
                                ' The selected image is the same as the normal one, so the icon
                                ' does not change on selection.
                                TargetNode.SelectedImageIndex = TargetNode.ImageIndex

                            Else 'found
                                If RootNode Is Nothing Then
                                    TargetNode = tvwHistory.Nodes.Item(nodeIndex)
                                Else
                                    TargetNode = RootNode.Nodes.Item(nodeIndex)
                                End If
                            End If
                            ' The node just found or created becomes the parent for the next
                            ' column in the row.
                            RootNode = TargetNode
                        End If
                    Next
                End With
            End While
            ' The reader is closed before EndUpdate repaints the tree.
            oRs.Close()
            Me.tvwHistory.EndUpdate()

        Finally
            If Not db Is Nothing Then
                db.Disconnect()
            End If
            ' The list is cleared again after the rebuild, whether it succeeded or failed.
            lvwHistory.Clear()
        End Try

    End Sub


    '----------------------------------------------------
    'PURPOSE : compact the log database and refresh the tree
    '----------------------------------------------------
    Private Sub RefreshDb()
        Dim msg As String
        Try
            ' The database file is compacted through CompactMDB before the tree is rebuilt from
            ' it.
            g_ClsOther.CompactMDB(g_LogDataLocation, MDB_PASSWORD)

            ' The guard keeps AfterSelect from running while the tree's nodes are cleared and
            ' rebuilt.
            m_DoNotExec = True
            RefreshHistoryTree()
            m_DoNotExec = False

        Catch exp As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            msg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '----------------------------------------------------
    'PURPOSE : slect tree event
    '----------------------------------------------------
    Private Sub tvwHistory_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwHistory.AfterSelect
        ' Selections made by code while a rebuild is in progress are ignored.
        If m_DoNotExec Then Exit Sub

        Dim msg As String
        Dim newNode As TreeNode
        Dim newListViewItem As ListViewItem
        Try

            lvwHistory.Clear()
            ClearHistoryDetail()

            ' A node with children fills the list with those children. A leaf node instead loads
            ' its records and enables the data buttons.
            If e.Node.GetNodeCount(False) > 0 Then

                lvwHistory.Clear()

                ' The column header depends on the first child's caption. If it matches one of the
                ' message strings String061 to String066, the header is String141; otherwise it is
                ' String071. Sorting is turned off so the children keep the tree's order.
                Select Case e.Node.FirstNode.Text
                    'issue 11847
                    'Add Start 20090603
                    Case g_ClsAppMessage.GetMessage("String061"), g_ClsAppMessage.GetMessage("String062"), g_ClsAppMessage.GetMessage("String063"), g_ClsAppMessage.GetMessage("String064"), g_ClsAppMessage.GetMessage("String065"), g_ClsAppMessage.GetMessage("String066")
                        'issue 11847 change header and add blank column
                        lvwHistory.ListViewItemSorter = Nothing
                        lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String141"), 200, HorizontalAlignment.Left)
                        'Add End 20090603
                    Case Else
                        lvwHistory.ListViewItemSorter = Nothing
                        lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String071"), 200, HorizontalAlignment.Left)
                End Select

                ' Each child becomes a list item with the same image index, which picks from the
                ' list view's image list.
                For Each newNode In e.Node.Nodes
                    newListViewItem = Me.lvwHistory.Items.Add(newNode.Text, newNode.ImageIndex)
                Next
                pnlButton.Enabled = False
                ' Stores the number of listed children.
                m_lastSelectedIndex = lvwHistory.Items.Count
            Else
                'issue 11847 sort logger data list view for ascending order
                m_Comp.ColType = General.Comparer.SortType.ByString
                Me.lvwHistory.ListViewItemSorter = m_Comp

                Call RefreshHistoryList()
                pnlButton.Enabled = True
            End If

            ' Decides whether reports are allowed based on the selected node's image. Device nodes
            ' (model images 0, 1 and 18 to 22) always allow reports. Other nodes do not, except
            ' year/month nodes.
            Select Case tvwHistory.SelectedNode.ImageIndex
                Case 0, 1, 18, 19, 20, 21, 22 ' issue 12608
                    'model driven
                    btnReport.Enabled = True

                Case 4 'userdef
                    'only limited userdef can be shared.
                    btnReport.Enabled = True
                    ' A year/month node at the top level keeps reports enabled. One with a parent
                    ' keeps them only if that parent is a calibration (7) or bump test (8) item.
                    If tvwHistory.SelectedNode.Parent Is Nothing = False Then
                        Select Case tvwHistory.SelectedNode.Parent.ImageIndex
                            Case 7, 8  'calibration, bump test
                                '2007.04.11 Button shoud be enabled
                            Case Else
                                btnReport.Enabled = False
                        End Select
                    End If

                Case Else
                    btnReport.Enabled = False
            End Select

            ' Remembers the node that was actually handled, which is not updated for selections
            ' the guard skipped.
            m_lastSelectedTree = e.Node

        Catch exp As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            msg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    '----------------------------------------------------
    'PURPOSE : Clear history detail
    '----------------------------------------------------
    Private Sub ClearHistoryDetail()
        ' Empties the detail fields and detail list and disables detail printing. It is called
        ' whenever the tree or the list is reset.
        txtSerialNo.Clear()
        txtStationID.Clear()
        txtUserID.Clear()
        txtDate.Clear()
        lvwDetail.Clear()
        btnPrintDetail.Enabled = False
    End Sub

    '----------------------------------------------------
    'PURPOSE : apply sort condition
    '----------------------------------------------------
    Private Sub chk_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSerialNo.CheckedChanged, chkStationID.CheckedChanged, chkUserID.CheckedChanged
        If m_DoNotExec Then Exit Sub

        Dim msg As String
        Try
            ' The guard is set before any control changes, because changing the radio buttons
            ' below raises rdb_CheckedChanged, which must not rebuild the tree a second time.
            m_DoNotExec = True

            tvwHistory.SelectedNode = Nothing
            lvwHistory.Clear()
            pnlButton.Enabled = False
            btnReport.Enabled = False
            ClearHistoryDetail()

            ' With no grouping box checked, the tree starts at item or month, so the user may
            ' choose the order and date-first is selected. With any box checked, the choice is
            ' hidden and type-first is forced.
            If chkSerialNo.Checked = False And chkStationID.Checked = False And chkUserID.Checked = False Then
                grpBase.Visible = True
                rdbDate.Checked = True
            Else
                grpBase.Visible = False
                rdbType.Checked = True
            End If

            ' The tree is rebuilt once, after the radio button has been set, so the query uses the
            ' final item/month order.
            RefreshHistoryTree()

            ' Only the checkbox that raised the event has its setting updated in g_Setting.
            If sender Is chkSerialNo Then
                g_setting.frmLog_chkSerialNo = chkSerialNo.Checked
            ElseIf sender Is chkStationID Then
                g_setting.frmLog_chkStationID = chkStationID.Checked
            ElseIf sender Is chkUserID Then
                g_setting.frmLog_chkUserID = chkUserID.Checked
            End If

            ' The guard is cleared only after a successful rebuild. The Catch block clears it on
            ' failure.
            m_DoNotExec = False

        Catch exp As Exception
            ' The guard is cleared so that later changes and selections are handled again.
            m_DoNotExec = False
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            msg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    '----------------------------------------------------
    'PURPOSE : apply radiobutton check
    '----------------------------------------------------
    Private Sub rdb_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbType.CheckedChanged
        Dim msg As String
        ' Returns early when the change came from code, for example from chk_CheckedChanged
        ' forcing a radio button.
        If m_DoNotExec Then Exit Sub

        Try

            ' Resets the selection, list, buttons and details before the rebuild, as the checkbox
            ' handler does.
            tvwHistory.SelectedNode = Nothing
            lvwHistory.Clear()
            pnlButton.Enabled = False
            btnReport.Enabled = False
            ClearHistoryDetail()

            ' The guard wraps only the rebuild, so the selection changes made while the tree is
            ' cleared are ignored.
            m_DoNotExec = True
            RefreshHistoryTree()
            m_DoNotExec = False

            ' Stored only after the rebuild succeeds. It is written to the settings file when the
            ' form closes.
            g_setting.frmLog_rdbType = rdbType.Checked

        Catch exp As Exception
            ' Clears the guard if the rebuild failed, so later events are handled again.
            m_DoNotExec = False
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            msg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

End Class
