' Prints the history list for the node selected in tvwHistory and handles the tree's context menu
' for deleting history and changing the password. btnReport_Click uses the selected node's
' ImageIndex, and its parent's, to choose whether calibration rows, test rows or both are printed.
' MakeStream writes those rows from lvwPrint and lvwPrintTest into a comma-separated MemoryStream,
' and a landscape PrintDocument is started. pdcCalTest_Print then reads that stream page by page
' through the shared m_SRforPrint reader, keeping page state in m_CountPage and m_TotalPage and
' column layout in m_PrintAttr. It calls prtColumnName whenever the row tag switches between
' "_CAL" and "_TEST". mnuTree_Popup decides whether deletion is offered, and mniDeleteTree_Click
' asks for a password and a confirmation before calling deleteHistoryTree.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Data.OleDb
Imports SMUSBVIEW.General


Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

#Region " Windows Form デザイナで生成されたコード "

#End Region


#Region " 印刷 "
    ''' <summary>
    ''' Nothing is built or printed if frmPrint returns Cancel. If SelectedNode is Nothing, reading
    ''' its ImageIndex throws, and the outer Catch logs it and shows Message000.
    ''' </summary>
    Private Sub btnReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReport.Click
        Try
            Dim strSubTitle As String
            Dim isCal As Boolean
            Dim isTest As Boolean

            Dim frm As frmPrint = New frmPrint
            Dim result As DialogResult = frm.ShowDialog
            frm.Dispose()
            If result = DialogResult.Cancel Then
                Exit Sub
            End If

            Dim msData As MemoryStream

            Dim prtrPrint As System.Drawing.Printing.PrintDocument
            Dim sCurPrt As String
            ' The configured printer is used only when g_ClsOther.ExistPrinter confirms it;
            ' otherwise sCurPrt stays empty and the PrintDocument keeps its default printer.
            If g_ClsOther.ExistPrinter(g_Setting.Printer) Then
                sCurPrt = g_Setting.Printer
            Else
                sCurPrt = ""
            End If

            strSubTitle = ""
            Dim strPrintTitle As String = ""

            ' Image indexes 0, 1 and 18 to 22 print both sections with no subtitle. For index 4 on
            ' a root node both sections print; on a child node a parent index of 7 gives
            ' calibration only, 8 gives test only, and anything else gives neither. For any
            ' unlisted index both flags stay False, so only the title and header lines reach the
            ' stream.
            Select Case tvwHistory.SelectedNode.ImageIndex
                Case 0, 1, 18, 19, 20, 21, 22
                    isCal = True
                    isTest = True
                    strSubTitle = ""
                    strPrintTitle = g_ClsAppMessage.GetMessage("String510")
                Case 4
                    If tvwHistory.SelectedNode.Parent Is Nothing Then
                        isCal = True
                        isTest = True
                        strPrintTitle = g_ClsAppMessage.GetMessage("String510")
                    Else
                        Select Case tvwHistory.SelectedNode.Parent.ImageIndex
                            Case 7
                                isCal = True
                                isTest = False
                            Case 8
                                isCal = False
                                isTest = True
                            Case Else
                                isCal = False
                                isTest = False
                        End Select
                    End If
                    ' The node text becomes the subtitle only in the index-4 branch; every other
                    ' case leaves it empty.
                    strSubTitle = tvwHistory.SelectedNode.Text
            End Select

            ' m_PrintAttr is cut back to one element before prtLog runs for each chosen section.
            ' The print handler and prtColumnName later read Width, StrFormat and ColumnName from
            ' it by column position.
            ReDim m_PrintAttr(0)
            If isCal Then
                prtLog(strSubTitle, "CALIBRATION")
            End If
            If isTest Then
                prtLog(strSubTitle, "BUMP TEST")
            End If
            ' The print title, not strSubTitle, is passed as MakeStream's SubTitle, so it ends the
            ' heading line that is printed on every page.
            msData = MakeStream(",", strPrintTitle, isCal, isTest)

            ' The PrintPage handler reads this reader, so it must be assigned before Print is
            ' called.
            m_SRforPrint = New StreamReader(msData)

            prtrPrint = New System.Drawing.Printing.PrintDocument
            If Not sCurPrt = "" Then
                prtrPrint.PrinterSettings.PrinterName = sCurPrt
            End If

            With prtrPrint
                .DefaultPageSettings.Margins.Left = 10
                .DefaultPageSettings.Margins.Right = 40
                .DefaultPageSettings.Margins.Top = 40
                .DefaultPageSettings.Margins.Bottom = 80
                .DefaultPageSettings.Landscape = True
                ' A page count of 1 makes the handler run its first-page setup, which counts the
                ' total pages and reads the header lines.
                m_CountPage = 1
                .DocumentName = Application.ProductName
                ' A new PrintDocument is created on every press, so the handler is attached only
                ' once per print job.
                AddHandler .PrintPage, AddressOf pdcCalTest_Print
                ' A Win32Exception from Print ends the click silently with no message. Other
                ' exceptions reach the outer Catch.
                Try
                    .Print()
                Catch ex As System.ComponentModel.Win32Exception
                    Exit Sub
                End Try
            End With

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + ControlChars.CrLf + ex.StackTrace)
            Dim strMessage As String
            strMessage = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    '印刷時のデータ作成
    Private Function MakeStream(ByVal sep As String, ByVal SubTitle As String _
            , ByVal isCal As Boolean, ByVal isTest As Boolean) As MemoryStream
        ' The heading is built by walking from the selected node up to the root, putting each
        ' ancestor's text in front with three spaces between levels. With root "A", selected child
        ' "B" and SubTitle "T": the first pass gives "B", the second gives "A   B", and the line
        ' after the loop gives "A   B   T". With no selected node, ss stays empty and the heading
        ' is just SubTitle.
        Dim SubParentTitle As String = ""
        Dim node As TreeNode = tvwHistory.SelectedNode
        Dim ss As String = ""
        Do While Not node Is Nothing
            SubParentTitle = node.Text & ss & SubParentTitle
            node = node.Parent
            ss = "   "
        Loop
        SubParentTitle = SubParentTitle & ss & SubTitle

        '印刷用のデータを作る
        Dim msData As MemoryStream = New MemoryStream
        ' The writer is flushed, not closed, because closing it would also close msData before the
        ' StreamReader can read it.
        Dim swData As StreamWriter = New StreamWriter(msData)
        Dim col As ColumnHeader
        Dim itm As ListViewItem
        Dim cnt_c As Integer

        ' The stream layout is fixed: title line, lvwPrint header line, lvwPrintTest header line,
        ' then the data rows. pdcCalTest_Print relies on this order when it skips and then rereads
        ' these three lines.
        swData.Write(SubParentTitle)
        swData.Write(ControlChars.CrLf)
        ss = ""
        For Each col In lvwPrint.Columns
            swData.Write(ss)
            swData.Write(col.Text)
            ss = sep
        Next
        swData.Write(ControlChars.CrLf)

        ss = ""
        For Each col In lvwPrintTest.Columns
            swData.Write(ss)
            swData.Write(col.Text)
            ss = sep
        Next
        swData.Write(ControlChars.CrLf)

        ' Each calibration row is the tag "_CAL" followed by one field per lvwPrint column. For
        ' example, columns holding "1" and "OK" give "_CAL,1,OK".
        If isCal Then
            For Each itm In lvwPrint.Items
                swData.Write("_CAL")
                ss = sep

                For cnt_c = 0 To lvwPrint.Columns.Count - 1
                    swData.Write(ss)
                    swData.Write(itm.SubItems(cnt_c).Text)
                    ss = sep
                Next
                swData.Write(ControlChars.CrLf)
            Next
        End If
        ' ss is not reset here. Whenever lvwPrintTest has columns it already equals sep, so
        ' "_TEST" is followed by a comma just like the calibration tag.
        If isTest Then
            For Each itm In lvwPrintTest.Items
                swData.Write("_TEST")

                For cnt_c = 0 To lvwPrintTest.Columns.Count - 1
                    swData.Write(ss)
                    swData.Write(itm.SubItems(cnt_c).Text)
                    ss = sep
                Next
                swData.Write(ControlChars.CrLf)
            Next
        End If

        swData.Flush()
        ' The rewind makes the reader start at the title line.
        msData.Seek(0, SeekOrigin.Begin)
        Return msData
    End Function

    '印刷時の処理
    Private Sub pdcCalTest_Print(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' PrintDocument calls this once per page, and each call draws lines from m_SRforPrint
        ' until the page's row budget is used. State between calls is kept in the m_ fields, so
        ' header text is read only on page 1 and reused on every later page. RowCount and
        ' ColumnName are locals, so each page starts at row 0 and reprints the section heading
        ' before its first row.
        Try
            Dim sblBrush As New SolidBrush(System.Drawing.Color.Black)

            Dim fontHeader As Font = New Font(SystemInformation.MenuFont.Name, 14, FontStyle.Bold)
            Dim fontTitle As Font = New Font(SystemInformation.MenuFont.Name, 11, FontStyle.Bold)
            Dim pPen As Pen = New Pen(Color.Black, 1)
            Dim pPen2 As Pen = New Pen(Color.Black, 2)

            Dim fontCalTest As Font = m_fntCalTest
            Dim strTmp As String

            Dim sfLeft As StringFormat = New StringFormat  'Near
            sfLeft.Alignment = StringAlignment.Near
            Dim sfRight As StringFormat = New StringFormat  'Far
            sfRight.Alignment = StringAlignment.Far
            Dim sfCenter As StringFormat = New StringFormat  'Center
            sfCenter.Alignment = StringAlignment.Center

            Dim LineHeight As Integer
            Dim MaxLines As Integer
            Dim NextLine As String = Nothing
            Dim RowCount As Integer = 0
            Dim Offset As Short = 0 '項目名と値のマージンを指定
            Dim ColumnName As String = ""
            Dim strLastColumn As String = ""
            ' MaxLines is the margin height divided by the row height. The conversion to Integer
            ' rounds rather than truncates: a height of 730 with LineHeight 18 gives 40.56, which
            ' is stored as 41.
            LineHeight = fontCalTest.GetHeight(e.Graphics) + 2
            MaxLines = e.MarginBounds.Height / LineHeight
            '印刷する能力のある行数を計算する

            If m_CountPage = 1 Then
                '改頁文字列の後にヘッダーがあるため、ヘッダーを読み飛ばす
                Dim strLine As String
                ' The title and both header lines are skipped, so the counting loop sees only data
                ' rows.
                strLine = m_SRforPrint.ReadLine()
                strLine = m_SRforPrint.ReadLine()
                strLine = m_SRforPrint.ReadLine()

                ' This pass simulates the layout without drawing. intLen starts at 3 for the title
                ' and page-number rows. Each change of tag adds 3 rows, matching the three rows
                ' prtColumnName uses. intCntX counts data rows, and intTmpLen follows the rows on
                ' the current simulated page.
                m_TotalPage = 1
                Dim intCntX As Integer = 0
                Dim intLen As Integer = 0
                intLen = intLen + 3
                Dim intTmpLen As Integer = intLen
                While True
                    strLine = m_SRforPrint.ReadLine()
                    If strLine Is Nothing Then
                        Exit While
                    End If
                    If InStr(strLine, ",") > 0 Then
                        strTmp = Strings.Left(strLine, InStr(strLine, ",") - 1)
                        If strTmp = "_CAL" Or strTmp = "_TEST" Then
                            If strTmp <> strLastColumn Then
                                intLen = intLen + 3
                                strLastColumn = strTmp
                                intTmpLen = intTmpLen + 3
                            End If
                        End If
                    End If
                    intCntX = intCntX + 1
                    intTmpLen = intTmpLen + 1
                    ' A page break adds six overhead rows and restarts the page tally at 6.
                    If intTmpLen > MaxLines - 1 And m_SRforPrint.Peek > -1 Then
                        intLen = intLen + 3
                        intLen = intLen + 3
                        intTmpLen = 6
                        m_TotalPage = m_TotalPage + 1
                    End If
                End While
                ' -Int(-x) rounds up. For example, 50 data rows plus intLen 12 with MaxLines 41
                ' gives 62 / 41 = 1.51, so there are 2 pages. The page tally from the loop is
                ' replaced here; only its intLen additions affect the result.
                m_TotalPage = -Int(-((intCntX + intLen) / MaxLines))

                ' After the rewind, the title is read again. The date is taken once, in the
                ' general "G" format of the current culture, so every page shows the same
                ' timestamp.
                m_SRforPrint.BaseStream.Seek(0, SeekOrigin.Begin)

                'タイトル部分
                m_HeaderTitle = m_SRforPrint.ReadLine
                'タイトルの日付
                m_HeaderDateTime = Format(Now, "G")
            End If
            'タイトルを印刷
            Dim intTop As Integer
            ' The title and date share row 0 and the page number uses row 1. RowCount then jumps
            ' to 3, so data starts on the fourth row.
            intTop = e.MarginBounds.Top + (RowCount * LineHeight)
            e.Graphics.DrawString(m_HeaderTitle, fontHeader, _
                    sblBrush, e.MarginBounds.Left, intTop, sfLeft)
            '時刻を印刷
            e.Graphics.DrawString(m_HeaderDateTime, fontTitle, _
                    sblBrush, e.MarginBounds.Right, intTop, sfRight)

            RowCount = RowCount + 1

            'ページ番号を印刷
            intTop = e.MarginBounds.Top + (RowCount * LineHeight)
            e.Graphics.DrawString(CStr(m_CountPage) & " / " & CStr(m_TotalPage), fontTitle, _
                   sblBrush, e.MarginBounds.Right, intTop, sfRight)

            RowCount = RowCount + 2

            If m_CountPage = 1 Then
                ' Both header lines are read only on page 1, straight after the reread title,
                ' which leaves the reader at the first data row.
                m_LogColName = m_SRforPrint.ReadLine()   'キャリブレーションの時に使用
                m_LogColNameTest = m_SRforPrint.ReadLine()   'チェックの時に使用
            End If

            Do While (RowCount < MaxLines) '1ページに印刷する行数だけ印刷する
                'SerialNo、Result、状態･･･を１行取ってくる
                NextLine = m_SRforPrint.ReadLine    'ExamTime/No,GroupNo...

                If NextLine Is Nothing Then
                    Exit Do
                End If

                ' cnt_c is a 1-based column counter used as cnt_c - 1 into m_PrintAttr. intWrite
                ' is the running x offset, built from each column's width plus Offset.
                Dim cnt_c As Integer = 1
                Dim intWrite As Integer = 0

                ' Each pass cuts the field before the first comma. The last field has no comma and
                ' empties the line. An empty field such as the middle of "a,,b" still draws
                ' nothing and advances the column, which keeps later values aligned.
                Do While (CBool(Len(NextLine))) ' 行の続き
                    If InStr(NextLine, ",") > 0 Then
                        strTmp = Strings.Left(NextLine, InStr(NextLine, ",") - 1)
                        NextLine = Mid(NextLine, InStr(NextLine, ",") + 1)
                    Else
                        If NextLine = "" Then
                            Exit Do
                        End If
                        strTmp = NextLine
                        NextLine = ""
                    End If
                    ' A tag field uses no column. When the tag differs from the last one seen on
                    ' this page, prtColumnName draws that section's heading and advances RowCount
                    ' by reference.
                    If strTmp = "_CAL" Or strTmp = "_TEST" Then
                        If strTmp <> ColumnName Then
                            '-------------------------------------
                            'カレント行にカラムそのものを印刷
                            '-------------------------------------
                            ColumnName = strTmp
                            If ColumnName = "_CAL" Then
                                strTmp = g_ClsAppMessage.GetMessage("String512")
                                prtColumnName(m_LogColName, RowCount, strTmp, Offset, e)
                            Else
                                strTmp = g_ClsAppMessage.GetMessage("String511")
                                prtColumnName(m_LogColNameTest, RowCount, strTmp, Offset, e)
                            End If
                        End If
                    Else
                        '-------------------------------------
                        'カレント行にカレントカラムの中の値を印刷
                        '-------------------------------------
                        intTop = e.MarginBounds.Top + (RowCount * LineHeight)
                        ' Each value is drawn inside a rectangle as wide as its column and one
                        ' line high, aligned by that column's StrFormat.
                        e.Graphics.DrawString(strTmp, fontCalTest, sblBrush, _
                                New RectangleF(e.MarginBounds.Left + intWrite, intTop, m_PrintAttr(cnt_c - 1).Width + Offset, fontCalTest.GetHeight(e.Graphics)), _
                                m_PrintAttr(cnt_c - 1).StrFormat)

                        intWrite = intWrite + (m_PrintAttr(cnt_c - 1).Width + Offset)

                        cnt_c = cnt_c + 1
                    End If
                Loop
                RowCount = RowCount + 1
            Loop
            m_CountPage = m_CountPage + 1

            ' More pages are requested only if the last ReadLine returned a line and the reader
            ' still has data. If the final row exactly fills a page, Peek returns -1 and printing
            ' ends there.
            If (Not (NextLine Is Nothing)) And m_SRforPrint.Peek > -1 Then
                e.HasMorePages = True
            Else
                e.HasMorePages = False
            End If

        Catch ex As Exception
            ' Print errors are logged with their stack trace and shown as Message000. HasMorePages
            ' stays at its default, so no further page is requested.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + ControlChars.CrLf + ex.StackTrace)
            Dim strMessage As String
            strMessage = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    'printTestのカラム名を印刷する
    Private Sub prtColumnName(ByVal line As String, ByRef cnt_r As Integer, ByVal TyepStr As String, _
            ByVal ofs As Short, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        ' Draws a section heading block. cnt_r, which is the caller's RowCount, is advanced by 1
        ' before drawing and by 2 after, three rows in total. The section label goes at the left,
        ' the column names from line go one row lower, and a horizontal rule goes under them.
        ' fntCal is a 3.75pt font for the column-name text.
        Dim sblBrush As New SolidBrush(System.Drawing.Color.Black)
        Dim pPen As Pen = New Pen(Color.Black, 1)
        Dim fntCal As Font = New Font(SystemInformation.MenuFont.Name, 3.75F, FontStyle.Regular)
        Dim fntTest As Font = m_fntCalTest
        Dim lHeight As Single
        Dim LineHeight As Integer = fntTest.GetHeight(e.Graphics) + 2

        Dim sfLeft As StringFormat = New StringFormat  'Near
        sfLeft.Alignment = StringAlignment.Near
        Dim sfRight As StringFormat = New StringFormat  'Far
        sfRight.Alignment = StringAlignment.Far
        Dim sfCenter As StringFormat = New StringFormat  'Center
        sfCenter.Alignment = StringAlignment.Center
        'e.MarginBoundsを小さい文字にして計算する
        cnt_r = cnt_r + 1

        'Calender or Test を印刷
        Dim intTop As Integer
        Dim intWrite As Integer
        Dim retString As String
        intTop = e.MarginBounds.Top + (cnt_r * LineHeight)
        e.Graphics.DrawString(TyepStr, fntTest, sblBrush, e.MarginBounds.Left, intTop, sfLeft)

        lHeight = 0

        Dim cnt_c As Integer = 1
        intWrite = 0

        ' Column names are split the same way data rows are, so the header fields line up with the
        ' value fields by position.
        Do While (CBool(Len(line))) ' カラムを列ごと取り出し
            If InStr(line, ",") > 0 Then
                retString = Strings.Left(line, InStr(line, ",") - 1)
                line = Mid(line, InStr(line, ",") + 1)
            Else
                If line = "" Then
                    Exit Do
                End If
                retString = line
                line = ""
            End If
            '-------------------------------------
            'カレント行にカレントカラム名を印刷
            '-------------------------------------
            '前回印刷なしでなく、今回印刷なしでない時
            If Not (m_PrintAttr(cnt_c - 1).ColumnName = "") And Not (retString = "") Then
                fntTest = m_fntCalTest
                e.Graphics.DrawString(m_PrintAttr(cnt_c - 1).ColumnName, fntTest, _
                         sblBrush, e.MarginBounds.Left + intWrite + _
                         (m_PrintAttr(cnt_c - 1).Width + m_PrintAttr(cnt_c).Width + ofs * 2) / 2, _
                         intTop, sfCenter)
                fntTest = fntCal
                lHeight = fntCal.GetHeight(e.Graphics) / 2
            End If
            ' Column names sit one m_fntCalTest height below the label, plus any drop set above.
            e.Graphics.DrawString(retString, fntTest, sblBrush, _
                    New RectangleF(e.MarginBounds.Left + intWrite, intTop + m_fntCalTest.GetHeight(e.Graphics) + lHeight, _
                    m_PrintAttr(cnt_c - 1).Width + ofs, fntTest.GetHeight(e.Graphics)), _
                    m_PrintAttr(cnt_c - 1).StrFormat)
            intWrite = intWrite + (m_PrintAttr(cnt_c - 1).Width + ofs)
            cnt_c = cnt_c + 1
        Loop

        cnt_r = cnt_r + 2
        ' The rule is drawn two font heights below the label row, with no extra line spacing, near
        ' the bottom of the three rows claimed.
        intTop = intTop + (m_fntCalTest.GetHeight(e.Graphics) * 2)

        e.Graphics.DrawLine(pPen, e.MarginBounds.Left, intTop, _
            e.MarginBounds.Right, intTop)
    End Sub
#End Region

#Region " 履歴削除 "
    Private Sub mnuTree_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTree.Popup
        ' Deletion is offered only when m_lastSelectedTree and m_lastClickTreeNode are the same
        ' node.
        If (m_lastSelectedTree Is m_lastClickTreeNode) = False Then
            'WindowsがShow状態の選択中ノードを変えてしまう場合があるのでチェック

            mniDeleteTree.Enabled = False
            Exit Sub
        End If

        If tvwHistory.SelectedNode Is Nothing Then
            mniDeleteTree.Enabled = False
            Exit Sub
        End If

        ' Root nodes can be deleted, children of a node with image index 16 cannot, and every
        ' other child can.
        Dim pnode As TreeNode = tvwHistory.SelectedNode.Parent
        If pnode Is Nothing Then
            mniDeleteTree.Enabled = True
        ElseIf pnode.ImageIndex = 16 Then
            mniDeleteTree.Enabled = False
        Else
            mniDeleteTree.Enabled = True
        End If

        'No Dataの時は実行できない。
        If tvwHistory.SelectedNode.ImageIndex = 4 And _
                tvwHistory.SelectedNode.Nodes.Count = 1 Then
            If tvwHistory.SelectedNode.Nodes.Item(0).Text = g_ClsAppMessage.GetMessage("String066") Then
                mniDeleteTree.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Deletion needs three steps in order: a selected node, a frmPassword result other than
    ''' Cancel, and OK on the Message014 confirmation. Only then is deleteHistoryTree called.
    ''' </summary>
    Private Sub mniDeleteTree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniDeleteTree.Click
        Try
            Dim strMessage As String

            If tvwHistory.SelectedNode Is Nothing Then
                Exit Sub
            End If

            Try
                Dim dlgResult As DialogResult
                Dim frmPW As frmPassword
                frmPW = New frmPassword
                dlgResult = frmPW.ShowDialog()
                frmPW.Dispose()
                If dlgResult = DialogResult.Cancel Then
                    Exit Sub
                End If
                Dim isAllDelete As Boolean
                If dlgResult = DialogResult.Yes Then
                    isAllDelete = True
                Else
                    isAllDelete = False
                End If

                strMessage = g_ClsAppMessage.GetMessage("Message014")
                If MessageBox.Show(strMessage, Application.ProductName, _
                        MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = _
                        DialogResult.Cancel Then
                    Exit Sub
                End If
                deleteHistoryTree()

            Catch ex As Exception
                ' Failures in the password dialog, the confirmation or the delete are logged and
                ' shown as Message000, and the menu command then ends.
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + ControlChars.CrLf + ex.StackTrace)
                strMessage = g_ClsAppMessage.GetMessage("Message000")
                MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            Exit Sub

        Finally
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves the change-password items of both the tree menu and the list menu.
    ''' </summary>
    Private Sub mniChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniChangePasswordTree.Click, mniChangePasswordList.Click
        ' frmChangePassword sets g_Setting.Password itself; frmLog_Closed writes it to the ini.
        Dim frm As New frmChangePassword
        frm.ShowDialog()
        frm.Dispose()
    End Sub
#End Region

End Class
