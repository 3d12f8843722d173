' Lets the user pick a drive and folder, lists the instrument log files found there, and stores
' the checked files as rows in the USB database table. Picking a drive sets Dir1's path, which
' rebuilds List1 and stores the folder in the shared g_Drive. cmdRead_Click then passes each
' checked file to ReadLog. ReadLog splits the file into records and hands each finished one to
' InsertData. InsertData inserts a row inside a transaction, unless a row with the same serial,
' time and item already exists. The m_doNot flag stops the drive and check-all handlers from
' acting while the code itself changes those controls.
Option Strict Off
Option Explicit On

Imports SMUSBVIEW.General
Imports System.Text
Imports System.IO

Public Class frmRead
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Set to True while the code itself restores the drive selection, so that
    ''' Drive1_SelectedIndexChanged and chkAll_CheckedChanged ignore the events this raises.
    ''' </summary>
    Private m_doNot As Boolean
    '------------------------------------------------------------------------------
    '       Form Load
    '------------------------------------------------------------------------------
    Private Sub frmRead_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_doNot = False

        Me.Font = g_Setting.Font

        ' Keeps the first two characters of the drive selection, such as "C:", and appends a
        ' backslash, so g_Drive holds a root path until a folder is chosen.
        g_Drive = Strings.Left(Drive1.Drive, 2) & "\"   'Set default as Drive1.Drive  - v.1.10
        Drive1.Drive = g_Drive   'Set default as Drive1.Drive
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' The shared flag is left True only when the form is closed through Cancel; cmdRead_Click
        ' resets it to False after reading.
        g_isCancel = True
        Me.Close()
    End Sub

    Private Sub cmdRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRead.Click
        Dim i As Integer
        Dim frmWaiting As New frmWaiting
        ' The waiting form is owned by this form so it stays above it, and Refresh paints it
        ' before the loop below blocks the UI thread.
        AddOwnedForm(frmWaiting)
        frmWaiting.Show()
        frmWaiting.Refresh()

        ' g_Drive holds the current folder with a trailing backslash, set by Dir1_Change, so it
        ' can be joined directly with each file name; DoEvents lets the form repaint between
        ' files.
        For i = 0 To List1.CheckedItems.Count - 1
            Call ReadLog(g_Drive, List1.CheckedItems(i))
            Application.DoEvents()
        Next
        frmWaiting.Dispose()
        g_isCancel = False
        Me.Close()
    End Sub


    '------------------------------------------------------------------------------
    '       Drive List
    '------------------------------------------------------------------------------
    Private Sub Drive1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Drive1.SelectedIndexChanged
        If m_doNot Then Exit Sub
        ' If setting Dir1.Path fails, the handler puts back the last good drive with m_doNot
        ' raised, so that restoring the drive does not run this handler again.
        On Error GoTo ErrHandle
        ' Read stays disabled until an item is checked in the rebuilt list.
        cmdRead.Enabled = False
        Dir1.Path = Strings.Left(Drive1.Drive, 2)
        Exit Sub

ErrHandle:
        m_doNot = True
        Drive1.Drive = g_Drive  'Set default as Drive1.Drive
        m_doNot = False
    End Sub

    '------------------------------------------------------------------------------
    '       Directory List
    '------------------------------------------------------------------------------
    Private Sub Dir1_Change(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Dir1.Change
        Dim strFileName As String
        Dim nWork As Integer

        'Get the filename.
        strFileName = Dir(Dir1.Path & "\", FileAttribute.Normal)
        List1.Items.Clear()

        Do Until strFileName = ""
            If strFileName <> "." And strFileName <> ".." Then
                ' Mid from position 25 combined with the length-28 test accepts only names of
                ' exactly 28 characters whose last four are ".TXT"; for example, "SM-2001" plus 17
                ' characters plus ".TXT".
                Select Case UCase(Mid(strFileName, 25)) 'For SMC PART
                    Case ".TXT"
                        If Len(strFileName) = 28 Then
                            nWork = 1
                        Else
                            nWork = 0
                        End If
                    Case Else
                        nWork = 0
                End Select

                ' The first seven characters must match one of the listed prefixes.
                If nWork = 1 And (UCase(Mid(strFileName, 1, 7)) = "SM-2001" Or _
                                   UCase(Mid(strFileName, 1, 7)) = "SM-2003" Or _
                                   UCase(Mid(strFileName, 1, 7)) = "SM-2009") Then
                    List1.Items.Add(strFileName)
                Else
                    ' This repeats the extension and length test above, so nWork keeps its value;
                    ' only the prefix set differs.
                    Select Case UCase(Mid(strFileName, 25))  'For Digital MF
                        Case ".TXT"
                            If Len(strFileName) = 28 Then
                                nWork = 1
                            Else
                                nWork = 0
                            End If
                        Case Else
                            nWork = 0
                    End Select
                    ' Some of these prefixes end in a space, so the seventh character of the name
                    ' must be a space.
                    If nWork = 1 And (UCase(Mid(strFileName, 1, 7)) = "SDM-E2 " Or _
                                        UCase(Mid(strFileName, 1, 7)) = "SDM2012" Or _
                                        UCase(Mid(strFileName, 1, 7)) = "SDM-CX " Or _
                                        UCase(Mid(strFileName, 1, 7)) = "SDM-03 " Or _
                                        UCase(Mid(strFileName, 1, 7)) = "SDM2009") Then
                        List1.Items.Add(strFileName)
                    End If
                End If
            End If
            strFileName = Dir()   ' Get next entry.
        Loop
        ' Rebuilding the list drops all checks, so the check-all box is cleared and Read is
        ' disabled to match.
        g_Drive = Dir1.Path & "\"
        chkAll.Checked = False
        cmdRead.Enabled = False
    End Sub

    Private Sub chkAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAll.CheckedChanged
        Dim i As Integer

        If m_doNot Then Exit Sub

        ' Each SetItemChecked call raises List1_ItemCheck, which turns the Read button on or off.
        For i = 0 To List1.Items.Count - 1
            List1.SetItemChecked(i, chkAll.Checked)
        Next
    End Sub

    '-------------------------------------------------------------------------------------
    '       Read Log File
    '-------------------------------------------------------------------------------------
    Private Sub ReadLog(ByVal Drv As String, ByVal FileName As String)
        Dim nGasCount As Short
        Dim strCode As String = ""
        Dim strSerialNo As String = ""
        Dim strUserID As String = ""
        Dim TestTime As String = ""
        Dim Item As String = ""
        Dim GasName As String = ""
        Dim TestGas As String = ""
        Dim ShowResult As String = ""
        Dim rs As String = ""
        Dim strResult As String = ""
        Dim Station As String = ""
        Dim SerialSM As String = ""
        Dim ArrResult() As String = Nothing

        ' Takes 11 characters starting right after the 7-character prefix of the file name.
        SerialSM = Mid(FileName, 8, 11)

        On Error GoTo ErrHandle
        Dim isFileOpen As Boolean = False
        Dim sr As System.IO.StreamReader
        ' If the file does not exist, nothing is read and nothing is inserted.
        If Dir(Drv & FileName, FileAttribute.Normal) <> "" Then
            sr = New System.IO.StreamReader(Drv & FileName, System.Text.Encoding.Default)

            isFileOpen = True
            Dim strLine As String
            strLine = sr.ReadLine

            Dim words() As String
            ' A tab-separated line that has a value sets one field of the current record. A line
            ' with no tab ends the record, which is then padded and inserted.
            Do While Not strLine Is Nothing
                words = Split(strLine, vbTab)
                If words.Length > 1 Then
                    Select Case UCase(words(0))
                        ' Labels are compared after upper-casing, including their padding spaces
                        ' and colon, so the spacing must match exactly.
                        Case "MODEL        :"
                            strCode = words(1)
                            nGasCount = 0
                        Case "SERIAL NO    :"
                            strSerialNo = words(1)
                        Case "STATION ID   :"
                            Station = words(1)
                        Case "USER ID      :"
                            strUserID = words(1)
                        Case "DATE TIME    :"
                            ' The date and the time are separate tab fields; an unparseable result
                            ' is replaced by NonValueDate.
                            TestTime = words(1) & " " & words(2)
                            If Not IsDate(TestTime) Then
                                TestTime = NonValueDate
                            End If
                        Case "ITEM         :"
                            Item = words(1)
                        Case "GAS NAME     :"
                            ' The count includes the label field, so a line with four gases gives
                            ' 5; the padding step below compares it with 7.
                            nGasCount = words.Length
                            ' Everything after the first tab is kept as one tab-separated string,
                            ' one column per gas.
                            GasName = Mid$(strLine, InStr(strLine, vbTab) + 1)
                        Case "TEST GAS     :"
                            strLine = Replace(strLine, "*****", "---")
                            TestGas = Mid$(strLine, InStr(strLine, vbTab) + 1)
                        Case "TEST RESULT  :", "PRE CAL      :"
                            strLine = Replace(strLine, "*****", "---")
                            ShowResult = Mid$(strLine, InStr(strLine, vbTab) + 1)
                            ' ArrResult uses the same indexes as words, so column i lines up with
                            ' words(i) on the PASS/FAIL line; index 0 is never filled.
                            ReDim ArrResult(words.Length - 1)
                            Dim i As Integer
                            For i = 1 To words.Length - 1
                                ArrResult(i) = words(i)
                            Next 'i
                        ' This relies on an earlier TEST RESULT or PRE CAL line in the record
                        ' having filled ArrResult with at least as many columns as this line has.
                        Case "PASS/FAIL?   :"
                            Dim iResult As Integer
                            strResult = ""
                            ' FLOW and TXER count as FAIL, as does a PASS whose result column was
                            ' "*****"; any other word is kept as it is.
                            For iResult = 1 To words.Length - 1
                                If words(iResult) = "FLOW" Then
                                    strResult = strResult & "FAIL" & vbTab
                                ElseIf words(iResult) = "TXER" Then
                                    strResult = strResult & "FAIL" & vbTab
                                ElseIf words(iResult) = "PASS" Then
                                    If ArrResult(iResult) = "*****" Then
                                        strResult = strResult & "FAIL" & vbTab
                                    Else
                                        strResult = strResult & words(iResult) & vbTab
                                    End If
                                Else
                                    strResult = strResult & words(iResult) & vbTab
                                End If
                            Next iResult

                            ' Gives one verdict for the record. For example, columns PASS and FLOW
                            ' produce "PASS\tFAIL\t", which gives "PASS & FAIL".
                            If InStr(strResult, "FAIL") > 0 And InStr(strResult, "PASS") > 0 Then
                                rs = "PASS & FAIL"
                            ElseIf InStr(strResult, "FAIL") > 0 Then
                                rs = "FAIL"
                            ElseIf InStr(strResult, "PASS") > 0 Then
                                rs = "PASS"
                            Else
                                rs = ""
                            End If
                            strLine = Replace(strLine, "****", "---")
                            ' The stored result columns are the line's own words; the mapping
                            ' above only decides the verdict in rs.
                            strResult = Mid(strLine, InStr(strLine, vbTab) + 1)
                    End Select
                Else
                    ' Pads the four column strings with "---" entries when fewer than 7 fields
                    ' were counted. The number of entries added depends on the model code: 4 for
                    ' CX-2, 5 for the four -03 codes, 1 for GX-2012, and 2 for any other code.
                    If nGasCount < 7 Then
                        If Trim(strCode) = "CX-2" Then
                            GasName = GasName & vbTab & "---" & vbTab & "---" & vbTab & "---" & vbTab & "---"
                            TestGas = TestGas & vbTab & "---" & vbTab & "---" & vbTab & "---" & vbTab & "---"
                            ShowResult = ShowResult & vbTab & "---" & vbTab & "---" & vbTab & "---" & vbTab & "---"
                            strResult = strResult & vbTab & "---" & vbTab & "---" & vbTab & "---" & vbTab & "---"
                        ElseIf Trim(strCode) = "GP-03" Or Trim(strCode) = "OX-03" Or Trim(strCode) = "HS-03" Or Trim(strCode) = "CO-03" Then
                            GasName = GasName & vbTab & "---" & vbTab & "---" & vbTab & "---" & vbTab & "---" & vbTab & "---"
                            TestGas = TestGas & vbTab & "---" & vbTab & "---" & vbTab & "---" & vbTab & "---" & vbTab & "---"
                            ShowResult = ShowResult & vbTab & "---" & vbTab & "---" & vbTab & "---" & vbTab & "---" & vbTab & "---"
                            strResult = strResult & vbTab & "---" & vbTab & "---" & vbTab & "---" & vbTab & "---" & vbTab & "---"
                        ElseIf Trim(strCode) <> "GX-2012" Then
                            ' When TestGas contains three "---" columns in a row, GasName is cut
                            ' down to its first column followed by three "---" entries, before the
                            ' usual padding is added.
                            If InStr(TestGas, vbTab & "---" & vbTab & "---" & vbTab & "---") Then
                                GasName = Strings.Left(GasName, InStr(GasName, vbTab) - 1) & vbTab & "---" & vbTab & "---" & vbTab & "---"
                            End If

                            GasName = GasName & vbTab & "---" & vbTab & "---"
                            TestGas = TestGas & vbTab & "---" & vbTab & "---"
                            ShowResult = ShowResult & vbTab & "---" & vbTab & "---"
                            strResult = strResult & vbTab & "---" & vbTab & "---"
                        Else
                            GasName = GasName & vbTab & "---"
                            TestGas = TestGas & vbTab & "---"
                            ShowResult = ShowResult & vbTab & "---"
                            strResult = strResult & vbTab & "---"
                        End If
                    End If
                    ' A record is inserted only after a PASS/FAIL line has set a verdict.
                    If rs <> "" Then InsertData(strCode, strSerialNo, Station, strUserID, TestTime, Item, GasName, TestGas, ShowResult, strResult, SerialSM, rs)
                End If
                strLine = sr.ReadLine
            Loop

            sr.Close()
        End If
        Exit Sub
' Any error stops the rest of the file from being read; the reader is closed only if it was
' opened.
ErrHandle:
        If isFileOpen = True Then
            sr.Close()
        End If
    End Sub

    Private Sub InsertData(ByVal Md As String, ByVal Sno As String, ByVal sid As String, ByVal uid As String, ByVal Td As String, ByVal It As String, _
                            ByVal gas As String, ByVal con As String, ByVal bb As String, ByVal rs As String, ByVal Sm As String, ByVal Judge As String)

        Dim arrGas() As String, arrcon() As String, arrbump() As String, arrres() As String
        Dim i As Integer

        Dim objConn As OleDbCon = Nothing
        Try
            '開啟資料庫連結
            objConn = New OleDbCon(g_LogDataLocation, MDB_PASSWORD, SQL_RETRY_INTERVAL, SQL_RETRY_TIMES)
            objConn.BeginTrans()

            Dim SqlOp As String    'SQL 運算字串

            SqlOp = "SELECT * FROM USB "
            SqlOp &= " WHERE SERIALNO = '" & SqlText(Sno) & "'"
            ' The "s" format gives year-month-day, "T", time; the "T" is replaced by a space, and
            ' the value is wrapped in "#" to form a date literal.
            SqlOp &= " AND TIMEDATE = #" & Format(CDate(Td), "s").Replace("T", " ") & "#"
            SqlOp &= " AND ITEM = '" & SqlText(It) & "'"

            '檢查資料筆數
            If objConn.SelectSqlScalar(SqlOp) = 0 Then
                Dim intSeqNo As Integer    'Sequence number
                SqlOp = "SELECT MAX(SEQNO)+1 AS NEW_SAMPLE_NO FROM USB"
                Dim oScanlar As Object
                oScanlar = objConn.SelectSqlScalar(SqlOp)
                ' MAX returns null when the table is empty, so numbering starts at 1.
                If oScanlar Is DBNull.Value Then
                    intSeqNo = 1
                Else
                    intSeqNo = CInt(oScanlar)
                End If

                ' The loop below takes its count from arrGas and reads the other three arrays at
                ' the same indexes, so each of them needs at least as many columns as arrGas.
                arrGas = Split(gas, vbTab)
                arrcon = Split(con, vbTab)
                arrbump = Split(bb, vbTab)
                arrres = Split(rs, vbTab)

                SqlOp = "INSERT INTO USB (SEQNO, MODEL, SERIALNO, STATIONID, USERID, TIMEDATE, ITEM,"
                SqlOp &= " GASNAME1, CONCENTRATION1, BUMP_BEFORE1, RESULT1,"
                SqlOp &= " GASNAME2, CONCENTRATION2, BUMP_BEFORE2, RESULT2,"
                SqlOp &= " GASNAME3, CONCENTRATION3, BUMP_BEFORE3, RESULT3,"
                SqlOp &= " GASNAME4, CONCENTRATION4, BUMP_BEFORE4, RESULT4,"
                SqlOp &= " GASNAME5, CONCENTRATION5, BUMP_BEFORE5, RESULT5,"
                SqlOp &= " GASNAME6, CONCENTRATION6, BUMP_BEFORE6, RESULT6,"
                ' The column list has six gas groups, so the values add up only when the split
                ' strings hold six columns.
                SqlOp &= " SERIALSM, CDATE, JUDGE"
                SqlOp &= ") VALUES ("
                SqlOp &= "" & intSeqNo & ","
                SqlOp &= "'" & SqlText(Md) & "',"
                SqlOp &= "'" & SqlText(Sno) & "',"
                SqlOp &= "'" & SqlText(sid) & "',"
                SqlOp &= "'" & SqlText(uid) & "',"
                ' The same normalized date as the lookup above, so a stored record is found again.
                SqlOp &= "#" & Format(CDate(Td), "s").Replace("T", " ") & "#,"
                SqlOp &= "'" & SqlText(It) & "',"
                For i = 0 To arrGas.Length - 1
                    SqlOp &= "'" & SqlText(Trim(arrGas(i))) & "',"
                    SqlOp &= "'" & SqlText(Trim(arrcon(i))) & "',"
                    SqlOp &= "'" & SqlText(Trim(arrbump(i))) & "',"
                    SqlOp &= "'" & SqlText(Trim(arrres(i))) & "',"
                Next
                SqlOp &= "'" & SqlText(Sm) & "',"
                ' CDATE records when the row was imported, not when the test was run.
                SqlOp &= "#" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "#,"
                SqlOp &= "'" & SqlText(Judge) & "')"
                objConn.ExecuteSql(SqlOp)
            End If
            objConn.CommitTrans()
        Catch ex As Exception
            ' The error is logged and the transaction rolled back; nothing is rethrown, so ReadLog
            ' goes on with the next record.
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf & ex.StackTrace)
            If Not objConn Is Nothing Then objConn.RollbackTrans()

            ' SQL Statement execution error.
        Finally
            ' The connection is closed on success and on failure alike.
            If Not objConn Is Nothing Then objConn.Disconnect()
        End Try


    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value stays inside a quoted SQL literal, for example "it's"
    ''' becomes "it''s".
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    Private Sub List1_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles List1.ItemCheck
        ' ItemCheck fires before the check state changes, so CheckedItems.Count still shows the
        ' old count. Read is enabled when the first item is checked and disabled when the last one
        ' is unchecked.
        If List1.CheckedItems.Count = 0 AndAlso e.NewValue = CheckState.Checked Then
            cmdRead.Enabled = True
        ElseIf List1.CheckedItems.Count = 1 AndAlso e.NewValue = CheckState.Unchecked Then
            cmdRead.Enabled = False
        End If
    End Sub
End Class
