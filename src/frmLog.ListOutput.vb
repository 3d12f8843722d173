' Turns the history list view into output: it re-sorts on header clicks, prints it page by page,
' saves it as a CSV file and copies it to the clipboard. The three outputs all take their text
' from MakeHistoryStream, which puts the selected tree node's path in front of the list contents.
' Printing keeps state in form fields between PrintPage events: btnPrint_Click fills the column
' widths and formats in m_PrintAttr, opens m_SRforPrint and sets m_CountPage to 1 before printing,
' and page 1 then works out m_TotalPage and the header text. prtLog queries the USB table for one
' item, month and tree path, fills a list with three rows per record and sets fixed print widths.
#Region " Imports "

Imports System.Data.OleDb
Imports System.ComponentModel
Imports JRO
Imports System.Drawing.Printing
Imports System.IO
Imports System.Text
Imports SMUSBVIEW.General

#End Region

Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

#Region " Event of Control "

    Private Sub lvwHistory_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwHistory.ColumnClick
        Try
            ' Sorting is skipped when the first column header holds either of these two message
            ' strings, so a list showing such a header keeps its order.
            If sender.Columns(0).Text = g_ClsAppMessage.GetMessage("String141") OrElse sender.Columns(0).Text = g_ClsAppMessage.GetMessage("String071") Then Exit Sub

            sender.BeginUpdate()
            ' The sort type depends on the column: the number column sorts as decimals, the log
            ' date column as date-times, and all other columns as strings.
            Dim sort As Comparer.SortType
            If e.Column = LVM_HISTORY_NO_COL Then
                sort = Comparer.SortType.ByDecimal
            ElseIf e.Column = LVM_HISTORY_LOGDATE_COL Then
                sort = Comparer.SortType.ByDateTime
            Else
                sort = Comparer.SortType.ByString
            End If
            ' The new sorter reverses the direction that the current Comparer holds for this
            ' column, so clicking the same header again flips the order. This needs
            ' ListViewItemSorter to already hold a Comparer.
            sender.ListViewItemSorter = m_Comp.Sorter(e.Column, Not CType(sender.ListViewItemSorter, Comparer).SortKind(e.Column), sort) 'Sort
            sender.Sort()
            sender.EndUpdate()
        Catch ex As Exception
            ' Every handler in this form deals with errors the same way: it logs the message and
            ' stack trace, then shows one generic error message.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim ErrMsg As String
            ErrMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(ErrMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Try
            ' The print options dialog runs first, and Cancel stops before any print setup is
            ' done.
            Dim f As New frmPrint
            Dim result As DialogResult = f.ShowDialog()
            f.Dispose()
            If result = DialogResult.Cancel Then Exit Sub

            Dim PrinterName As String
            ' If the configured printer is not found, the name stays empty, so the lines below
            ' leave the system default printer in place.
            If g_ClsOther.ExistPrinter(g_Setting.Printer) Then
                PrinterName = g_Setting.Printer
            Else
                PrinterName = ""
            End If

            Dim sfLeft, sfRight, sfCenter As New StringFormat
            sfLeft.Alignment = StringAlignment.Near
            sfRight.Alignment = StringAlignment.Far
            sfCenter.Alignment = StringAlignment.Center

            'Vs.Net中生成的窗体与实际打印出来的大小有一点差距
            Dim rate As Single = m_fntNormalSize / Me.Font.Size

            ReDim m_PrintAttr(0 To lvwHistory.Columns.Count - 1)
            Dim idx As Int16
            For idx = 0 To lvwHistory.Columns.Count - 1
                ' Get the calculate the column width before setting the alignment...
                lvwHistory.Columns(idx).Width = -1
                ' Setting Width to -1 sizes the column to its longest content, and this also
                ' changes the width on screen. The width read back here is that fitted width,
                ' scaled for print.
                m_PrintAttr(idx).Width = lvwHistory.Columns(idx).Width * rate
                ' HorizontalAlignment has only these three values, so each column gets a
                ' StringFormat.
                Select Case lvwHistory.Columns(idx).TextAlign
                    Case HorizontalAlignment.Center
                        m_PrintAttr(idx).StrFormat = sfCenter
                    Case HorizontalAlignment.Left
                        m_PrintAttr(idx).StrFormat = sfLeft
                    Case HorizontalAlignment.Right
                        m_PrintAttr(idx).StrFormat = sfRight
                End Select
            Next

            ' The comma separator must match the delimiter that pdcHistory_Print splits lines on.
            Dim m As MemoryStream = MakeHistoryStream(",")
            ' The reader is stored in a field because it stays open across the PrintPage events,
            ' one per page.
            m_SRforPrint = New StreamReader(m)

            Dim pd As New PrintDocument

            If PrinterName <> "" Then
                pd.PrinterSettings.PrinterName = PrinterName
            End If

            ' PrintDocument margins are in hundredths of an inch.
            pd.DefaultPageSettings.Margins.Left = 10
            pd.DefaultPageSettings.Margins.Right = 40
            pd.DefaultPageSettings.Margins.Top = 40
            pd.DefaultPageSettings.Margins.Bottom = 80
            pd.DefaultPageSettings.Landscape = False

            ' The page handler does its page-count pass and reads the header only while this
            ' counter is 1, so it must be reset before each print job.
            m_CountPage = 1
            pd.DocumentName = Application.ProductName
            AddHandler pd.PrintPage, AddressOf pdcHistory_Print

            Try
                ' A Win32Exception from Print is ignored, so it creates no log entry and shows no
                ' message.
                pd.Print()
            Catch ex As Win32Exception
            End Try

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim ErrMsg As String
            ErrMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(ErrMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            Dim sfd As New SaveFileDialog
            sfd.FileName = "Sample.csv"
            sfd.OverwritePrompt = True
            sfd.Filter = "Text files (*.csv)|*.csv|All files (*.*)|*.*"
            ' Cancel leaves before anything is built or written.
            If sfd.ShowDialog() = DialogResult.Cancel Then Exit Sub

            Dim m As MemoryStream = MakeHistoryStream(",")
            Dim sr As New StreamReader(m)
            Dim s As String = sr.ReadToEnd()
            sr.Close()

            ' FileMode.Create truncates an existing file; the dialog has already asked the user to
            ' confirm overwriting it.
            Dim fs As New FileStream(sfd.FileName, FileMode.Create)
            ' Encoding.Default writes the text in the system's ANSI code page, not UTF-8.
            Dim sw As New StreamWriter(fs, System.Text.Encoding.Default)

            sw.Write(s)

            sw.Close()

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim ErrMsg As String
            ErrMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(ErrMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnClipBoard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClipBoard.Click

        Try
            ' Tab separators let the pasted text split into cells in spreadsheet programs.
            Dim m As MemoryStream = MakeHistoryStream(vbTab)
            Dim sr As New StreamReader(m)
            Dim s As String = sr.ReadToEnd()
            sr.Close()
            ' Passing True keeps the data on the clipboard after the application exits.
            Clipboard.SetDataObject(s, True)

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim ErrMsg As String
            ErrMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(ErrMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the label for the list by walking from the selected node up to the root and adding
    ''' each parent's text in front, joined by three spaces. For example, root A &gt; B &gt;
    ''' selected C gives "A   B   C". With no node selected, the label is empty.
    ''' </summary>
    Private Function MakeHistoryStream(ByVal sep As String) As MemoryStream
        Dim ItemPath As String = ""
        Dim tmp As TreeNode = Me.tvwHistory.SelectedNode
        Dim sperator As String = ""
        Do Until tmp Is Nothing
            ItemPath = tmp.Text & sperator & ItemPath
            tmp = tmp.Parent
            sperator = "   "
        Loop
        Return g_ClsOther.ListView2Stream(Me.lvwHistory, ItemPath, sep)
    End Function

    ''' <summary>
    ''' Runs once per printed page. Each page has four header lines (title and print time, page
    ''' number, a blank line, column names), then a rule, then data rows until the page is full.
    ''' </summary>
    Private Sub pdcHistory_Print(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Try
            ' This method implements the raw function of printing.
            ' Declare the font to be used in the printing...
            Dim fntCaption As New Font(SystemInformation.MenuFont.Name, 14, FontStyle.Bold)
            Dim fntColumn As New Font(SystemInformation.MenuFont.Name, 11, FontStyle.Bold)
            Dim fntText As New Font(Me.Font.Name, m_fntNormalSize, FontStyle.Regular)
            Dim brush As New SolidBrush(Color.Black)
            Dim pn As New Pen(Color.Black, 1)
            Dim pnThick As New Pen(Color.Black, 2)

            ' To print the lines of text, line by line, use the StringFormat to
            ' adjust tab width.
            Dim sfLeft As New StringFormat
            Dim sfRight As New StringFormat
            sfLeft.Alignment = StringAlignment.Near
            sfRight.Alignment = StringAlignment.Far

            ' Define local variables to help in the printing...
            Dim nRowHeight As Integer = fntText.GetHeight(e.Graphics) + 2
            Dim nLinesPerPage As Integer = e.MarginBounds.Height / nRowHeight
            Dim nYPos, nLineCount, nCount As Integer
            nLineCount = 0
            Dim sLine As String
            Dim cFldDelimiter As Char = ","

            ' Half the font height is added after each column as a gap.
            Dim nFldWidth As Int16 = fntText.Height / 2
            Dim sField As String = ""

            If m_CountPage = 1 Then

                ' The page-count pass skips the title and column-name lines, so it counts data
                ' records only.
                Dim sTmp As String = m_SRforPrint.ReadLine
                sTmp = m_SRforPrint.ReadLine
                m_TotalPage = 1

                Dim nRecCounter As Integer = 0
                Dim nLineNoInPage As Integer = 0

                ' Each page reserves 3 + 1 header lines, and nLineNoInPage adds up the header
                ' lines across all pages.
                nLineNoInPage += 3
                nLineNoInPage += 1
                nCount = nLineNoInPage
                While True
                    sTmp = m_SRforPrint.ReadLine
                    If sTmp Is Nothing Then Exit While
                    nRecCounter += 1
                    nCount += 1
                    ' A new page is counted only when the line limit is passed and more data
                    ' remains, and then its own four header lines are added.
                    If nCount > nLinesPerPage - 1 And m_SRforPrint.Peek > -1 Then
                        nLineNoInPage += 3
                        nLineNoInPage += 1

                        nCount = 4   'from the top start repeat report header.
                        m_TotalPage += 1
                    End If
                End While

                ' -Int(-x) rounds up. With 53 lines per page and 100 records, header blocks are
                ' added at records 49 and 98, so (100 + 12) / 53 = 2.11 becomes 3. This result
                ' replaces the count built in the loop.
                m_TotalPage = -Int(-((nRecCounter + nLineNoInPage) / nLinesPerPage))


                'move the file pointer to the beginning of the file
                m_SRforPrint.BaseStream.Seek(0, SeekOrigin.Begin)

                m_HeaderTitle = m_SRforPrint.ReadLine   'Retrieve the record to be printed
                ' The time is taken once, so every page shows the same print time.
                m_HeaderDateTime = Format(Now, "G")
            End If

            nYPos = e.MarginBounds.Top + (nLineCount * nRowHeight)
            e.Graphics.DrawString(m_HeaderTitle, fntCaption, brush, e.MarginBounds.Left, nYPos, sfLeft)
            e.Graphics.DrawString(m_HeaderDateTime, fntColumn, brush, e.MarginBounds.Right, nYPos, sfRight)
            nLineCount += 1
            nYPos = e.MarginBounds.Top + (nLineCount * nRowHeight)
            ' The page number is printed as "current / total", right-aligned under the date.
            e.Graphics.DrawString(CStr(m_CountPage) & " / " & CStr(m_TotalPage), fntColumn, brush, e.MarginBounds.Right, nYPos, sfRight)

            '2 lines for detail heading--
            nLineCount += 2

            ' The column-name line is read only on page 1. It is kept in m_LogColName so later
            ' pages repeat it without reading the stream again.
            If m_CountPage = 1 Then
                'Print Column Info
                m_LogColName = m_SRforPrint.ReadLine
            End If
            sLine = m_LogColName

            nYPos = e.MarginBounds.Top + (nLineCount * nRowHeight)
            nCount = 1
            Dim nLeftPos As Integer = 0
            ' Splits on commas one field at a time. An empty field between two commas still takes
            ' up its column, for example "a,,b" prints b in the third column. The line must not
            ' have more fields than m_PrintAttr has entries.
            While True
                If InStr(sLine, cFldDelimiter) > 0 Then
                    sField = Microsoft.VisualBasic.Left(sLine, InStr(sLine, cFldDelimiter) - 1)
                    sLine = Mid(sLine, InStr(sLine, cFldDelimiter) + 1)
                ElseIf sLine = "" Then
                    Exit While
                Else
                    sField = sLine
                    sLine = ""
                End If

                e.Graphics.DrawString(sField, fntText, brush, New RectangleF(e.MarginBounds.Left + nLeftPos, nYPos, m_PrintAttr(nCount - 1).Width + nFldWidth, fntText.GetHeight(e.Graphics)), m_PrintAttr(nCount - 1).StrFormat)
                ' Each column starts after the previous column's print width plus the gap.
                nLeftPos = nLeftPos + (m_PrintAttr(nCount - 1).Width + nFldWidth)
                nCount += 1
            End While

            nLineCount += 1
            ' The rule is drawn one text height below the column names, across the full margin
            ' width.
            nYPos = nYPos + fntText.GetHeight(e.Graphics)
            e.Graphics.DrawLine(pn, e.MarginBounds.Left, nYPos, e.MarginBounds.Right, nYPos)

            ' Retrieve the record to be printed...
            While nLineCount < nLinesPerPage
                sLine = m_SRforPrint.ReadLine()
                If sLine Is Nothing Then Exit While
                nYPos = e.MarginBounds.Top + (nLineCount * nRowHeight)
                nCount = 1
                nLeftPos = 0


                While True
                    If InStr(sLine, cFldDelimiter) > 0 Then
                        sField = Microsoft.VisualBasic.Left(sLine, InStr(sLine, cFldDelimiter) - 1)
                        sLine = Mid(sLine, InStr(sLine, cFldDelimiter) + 1)
                    ElseIf sLine = "" Then
                        Exit While
                    Else
                        sField = sLine
                        sLine = ""
                    End If

                    e.Graphics.DrawString(sField, fntText, brush, New RectangleF(e.MarginBounds.Left + nLeftPos, nYPos, m_PrintAttr(nCount - 1).Width + nFldWidth, fntText.GetHeight(e.Graphics)), m_PrintAttr(nCount - 1).StrFormat)
                    nLeftPos = nLeftPos + (m_PrintAttr(nCount - 1).Width + nFldWidth)
                    nCount += 1
                End While
                nLineCount = nLineCount + 1
            End While

            m_CountPage += 1

            ' More pages are requested only when the last read returned a line and Peek shows data
            ' still waiting.
            If Not (sLine Is Nothing) And m_SRforPrint.Peek > -1 Then
                e.HasMorePages = True
            Else
                e.HasMorePages = False
            End If

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim ErrMsg As String
            ErrMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(ErrMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region " Function/Method Of Form "


    ''' <summary>
    ''' Fills the print list for one item from the log database. dateGroup limits results to one
    ''' month, and an empty value means all dates. The selected node must not be Nothing, because
    ''' its path is read outside the Try.
    ''' </summary>
    Private Sub prtLog(ByVal dateGroup As String, ByVal item As String)
        Dim con As OleDbCon = Nothing
        Dim SelectedNodePath As String = tvwHistory.SelectedNode.FullPath
        Try
            Dim strSql As String = ""
            Dim HistoryCondition As String = ""
            Dim isPathLeft As Boolean = True

            con = New OleDbCon(g_LogDataLocation, MDB_PASSWORD, SQL_RETRY_INTERVAL, SQL_RETRY_TIMES)
            ' Levels of the node path are used in a fixed order: serial number, station ID, user
            ' ID, and only for the boxes that are checked. For example, with serial and station
            ' checked, path "S1\ST2" gives SERIALNO = 'S1' and then STATIONID = 'ST2', and the
            ' user level is skipped once the path is used up. Single quotes are doubled inside the
            ' literals.
            If chkSerialNo.Checked = True Then
                If InStr(SelectedNodePath, "\") = 0 Then
                    HistoryCondition = HistoryCondition & " AND " & "SERIALNO = '" & Replace(SelectedNodePath.Substring(0), "'", "''") & "'"
                    SelectedNodePath = ""
                    isPathLeft = False
                Else
                    HistoryCondition = HistoryCondition & " AND " & "SERIALNO = '" & Replace(SelectedNodePath.Substring(0, InStr(SelectedNodePath, "\") - 1), "'", "''") & "'"
                    SelectedNodePath = Mid(SelectedNodePath, InStr(SelectedNodePath, "\") + 1)
                End If
            End If
            If chkStationID.Checked = True And isPathLeft Then
                If InStr(SelectedNodePath, "\") = 0 Then
                    HistoryCondition = HistoryCondition & " AND " & "STATIONID = '" & Replace(SelectedNodePath.Substring(0), "'", "''") & "'"
                    SelectedNodePath = ""
                    isPathLeft = False
                Else
                    HistoryCondition = HistoryCondition & " AND " & "STATIONID = '" & Replace(SelectedNodePath.Substring(0, InStr(SelectedNodePath, "\") - 1), "'", "''") & "'"
                    SelectedNodePath = Mid(SelectedNodePath, InStr(SelectedNodePath, "\") + 1)
                End If
            End If
            If chkUserID.Checked = True And isPathLeft Then
                If InStr(SelectedNodePath, "\") = 0 Then
                    HistoryCondition = HistoryCondition & " AND " & "USERID = '" & Replace(SelectedNodePath.Substring(0), "'", "''") & "'"
                    SelectedNodePath = ""
                Else
                    HistoryCondition = HistoryCondition & " AND " & "USERID = '" & Replace(SelectedNodePath.Substring(0, InStr(SelectedNodePath, "\") - 1), "'", "''") & "'"
                    SelectedNodePath = Mid(SelectedNodePath, InStr(SelectedNodePath, "\") + 1)
                End If
            End If

            'Item
            strSql = "SELECT"
            strSql = strSql & " SERIALNO, MODEL, TIMEDATE, JUDGE,"
            strSql = strSql & " GASNAME1, CONCENTRATION1, BUMP_BEFORE1, RESULT1,"
            strSql = strSql & " GASNAME2, CONCENTRATION2, BUMP_BEFORE2, RESULT2,"
            strSql = strSql & " GASNAME3, CONCENTRATION3, BUMP_BEFORE3, RESULT3,"
            strSql = strSql & " GASNAME4, CONCENTRATION4, BUMP_BEFORE4, RESULT4,"
            strSql = strSql & " GASNAME5, CONCENTRATION5, BUMP_BEFORE5, RESULT5,"
            strSql = strSql & " GASNAME6, CONCENTRATION6, BUMP_BEFORE6, RESULT6,"
            strSql = strSql & " STATIONID, USERID"
            strSql = strSql & " FROM USB"
            ' The column order here sets the reader indexes used below: 0 to 3 are serial, model,
            ' time and judge; 4 to 27 are six groups of gas name, concentration, bump-before and
            ' result; 28 and 29 are station and user.
            strSql = strSql & " WHERE ITEM = '" & Replace(item, "'", "''") & "'"

            ' Characters 0-3 of dateGroup must be the year and characters 5-6 the month. The range
            ' runs from the first day of that month up to, but not including, the first day of the
            ' next month, using Jet #...# literals taken from the sortable format. AddMonths moves
            ' December into the next year.
            If dateGroup <> "" Then
                strSql = strSql & " AND TIMEDATE >= #" & _
                    Format(New Date(CInt(dateGroup.Substring(0, 4)), CInt(dateGroup.Substring(5, 2)), 1), "s").Substring(0, 10) & _
                    "# AND TIMEDATE < #" & _
                    Format(New Date(CInt(dateGroup.Substring(0, 4)), CInt(dateGroup.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & _
                    "#"
            End If
            If HistoryCondition <> "" Then
                strSql = strSql & HistoryCondition
            End If
            strSql = strSql & " ORDER BY SERIALNO, TIMEDATE"
            Dim rd As OleDb.OleDbDataReader = con.SelectSql(strSql)

            Dim str As String, lvitem As ListViewItem
            Dim lvw As ListView
            Dim ResultPass As String
            ' Calibration results go to lvwPrint with calibration labels; any other item goes to
            ' lvwPrintTest with test labels.
            If item = "CALIBRATION" Then
                lvw = lvwPrint
                str = g_ClsAppMessage.GetMessage("String094")
                ResultPass = g_ClsAppMessage.GetMessage("String092")
            Else
                lvw = lvwPrintTest
                str = g_ClsAppMessage.GetMessage("String104")
                ResultPass = g_ClsAppMessage.GetMessage("String103")
            End If
            ' The print attributes are resized to match the chosen list's column count.
            ReDim Preserve m_PrintAttr(0 To lvw.Columns.Count - 1)
            lvw.BeginUpdate()
            lvw.Items.Clear()
            ' Each record becomes three rows. The first row holds the identity fields and the six
            ' gas names. The second row has its first six cells blank, a label, then the six
            ' concentrations. The third row has a pass label and the six bump-before values.
            While rd.Read
                lvitem = lvw.Items.Add(rd.GetValue(0))
                lvitem.SubItems.Add(rd.GetValue(28))
                lvitem.SubItems.Add(rd.GetValue(29))
                lvitem.SubItems.Add(rd.GetValue(1))
                lvitem.SubItems.Add(Format(rd.GetValue(2), "G"))
                lvitem.SubItems.Add(rd.GetValue(3))

                lvitem.SubItems.Add("Gas")

                Dim idx As Int16

                'CylinderA
                For idx = 4 To 4 + (6 - 1) * 4 Step 4
                    lvitem.SubItems.Add(g_ClsStringHandler.DBNull2NA(rd.GetValue(idx)))
                Next

                lvitem = lvw.Items.Add("")
                For idx = 1 To 5
                    lvitem.SubItems.Add("")
                Next
                lvitem.SubItems.Add(str)

                For idx = 5 To 5 + (6 - 1) * 4 Step 4
                    lvitem.SubItems.Add(g_ClsStringHandler.DBNull2NA(rd.GetValue(idx)))
                Next

                lvitem = lvw.Items.Add("")
                For idx = 1 To 5
                    lvitem.SubItems.Add("")
                Next
                lvitem.SubItems.Add(ResultPass)

                For idx = 6 To 6 + (6 - 1) * 4 Step 4
                    ' A bump-before value gets a "*" when the result field that follows it (idx +
                    ' 1) is FAIL.
                    If g_ClsStringHandler.DBNull2NA(rd.GetValue(idx + 1)) = "FAIL" Then
                        lvitem.SubItems.Add(g_ClsStringHandler.DBNull2NA(rd.GetValue(idx) & "*"))
                    Else
                        lvitem.SubItems.Add(g_ClsStringHandler.DBNull2NA(rd.GetValue(idx)))
                    End If
                Next
            End While
            rd.Close()

            ' To print the lines of text, line by line, use the StringFormat to
            ' adjust tab width.
            Dim sfLeft, sfRight, sfCenter As New StringFormat
            sfLeft.Alignment = StringAlignment.Near
            sfRight.Alignment = StringAlignment.Far
            sfCenter.Alignment = StringAlignment.Center

            ' Unlike btnPrint_Click, these print widths are fixed per column and do not depend on
            ' the on-screen widths. Columns after index 6, the six gas columns, each get 75.
            With lvw
                .Font = m_fntCalTest
                Dim idx As Int16
                For idx = 0 To .Columns.Count - 1
                    If idx > 6 Then
                        m_PrintAttr(idx).Width = 75
                    ElseIf idx = 0 Then
                        m_PrintAttr(idx).Width = 110
                    ElseIf idx = 1 Then
                        m_PrintAttr(idx).Width = 95
                    ElseIf idx = 2 Then
                        m_PrintAttr(idx).Width = 95
                    ElseIf idx = 3 Then
                        m_PrintAttr(idx).Width = 50
                    ElseIf idx = 4 Then
                        m_PrintAttr(idx).Width = 125
                    ElseIf idx = 5 Then
                        m_PrintAttr(idx).Width = 65
                    ElseIf idx = 6 Then
                        m_PrintAttr(idx).Width = 55
                    End If

                    Select Case .Columns(idx).TextAlign
                        Case HorizontalAlignment.Center
                            m_PrintAttr(idx).StrFormat = sfCenter
                        Case HorizontalAlignment.Left
                            m_PrintAttr(idx).StrFormat = sfLeft
                        Case HorizontalAlignment.Right
                            m_PrintAttr(idx).StrFormat = sfRight
                    End Select
                Next
                ' This closes the BeginUpdate started before the list was cleared.
                .EndUpdate()
            End With
        Finally
            ' The connection is closed even when an error occurs. With no Catch here, errors pass
            ' up to the caller.
            If con IsNot Nothing Then
                con.Disconnect()
            End If
        End Try
    End Sub

#End Region

End Class
