Imports System.Threading

''' <summary>
''' Save as CSV, Copy, Print the list, Report, Print the detail and Print settings.
''' The prints go to the CUPS-PDF printer, which writes each job as a PDF into ~/PDF.
''' </summary>
Public Class OutputTests
    ''' <summary>
    ''' CUPS-PDF writes its jobs here, and Printed watches this folder for new files.
    ''' </summary>
    Private ReadOnly PdfFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
    ''' <summary>
    ''' The selected node's path with its parts joined by three spaces, expected as the first line
    ''' of the saved and the copied list.
    ''' </summary>
    Private Const Title As String = "S1   CALIBRATION   2020/05"

    ''' <summary>Two calibrations of S1 in May 2020 and a bump test; the May node selected.</summary>
    Private Sub SelectMonth(ByVal f As frmLog, Optional ByVal leaf As String = "S1\CALIBRATION\2020/05")
        ' The bump test sits under another item node, so the May calibration node lists just the
        ' two calibrations.
        Import(Record("S1", "2020/05/12 10:30:00", "CALIBRATION"),
               Record("S1", "2020/05/20 11:00:00", "CALIBRATION", "PASS FAIL PASS PASS"),
               Record("S1", "2020/05/13 09:00:00", "BUMP TEST", "FAIL PASS PASS PASS"))
        PressKey(f, Keys.F5)
        f.tvwHistory.SelectedNode = Node(f, leaf)
    End Sub

    Private Function Pdfs() As String()
        ' A folder that does not exist yet means no PDFs, not an error.
        Return If(Directory.Exists(PdfFolder), Directory.GetFiles(PdfFolder, "*.pdf"), New String() {})
    End Function

    ''' <summary>
    ''' The text of the PDFs that appear after before was taken, waiting until there are count of
    ''' them, and a little more for any that should not be there.
    ''' </summary>
    Private Function Printed(ByVal before As String(), ByVal count As Integer) As String()
        Dim deadline As Date = Now.AddSeconds(60)
        ' Polls every 200 ms, for up to 60 s, until at least count new PDFs exist.
        Do Until Pdfs().Except(before).Count() >= count
            Assert.True(Now < deadline, "nothing printed")
            Thread.Sleep(200)
        Loop
        Thread.Sleep(2000)
        ' Oldest first, so the texts come in the order the jobs were printed. pdftotext -layout
        ' writes each file's text to standard output, which is read here.
        Return Pdfs().Except(before).OrderBy(Function(p) File.GetLastWriteTime(p)).Select(
            Function(p)
                Dim info As New Diagnostics.ProcessStartInfo("pdftotext", "-layout """ & p & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True}
                Using tool As Diagnostics.Process = Diagnostics.Process.Start(info)
                    Return tool.StandardOutput.ReadToEnd()
                End Using
            End Function).ToArray()
    End Function

    <Fact>
    Public Sub SaveWritesTheListAsCsvUnderTheNodePath()
        Fresh()
        ' Deleted first, so a file from an earlier run cannot pass the test.
        Dim csv As String = Path.Combine(Program.Folder, "saved.csv")
        File.Delete(csv)
        Run(Sub(f)
                SelectMonth(f)
                f.btnSave.PerformClick()
            End Sub, Answer(Sub(d)
                                ' The save dialog's name box is found by its default text and
                                ' given the full path, then the dialog's OK button is clicked.
                                Dim box As Control = d.Controls.OfType(Of ComboBox)().First(Function(c) c.Text = "Sample.csv")
                                box.Text = csv
                                CType(d.AcceptButton, Button).PerformClick()
                            End Sub))
        Dim lines As String() = File.ReadAllLines(csv)
        Assert.Equal(Title, lines(0))
        Assert.Equal("No.,Serial No,Station ID,User ID,Model,Date Time,Judge", lines(1))
        ' Rows are numbered with four digits and dated month/day/year. The second calibration's
        ' mixed judges read "PASS & FAIL".
        Assert.Equal("0001,S1,ST1,U1,GX-2001,05/12/2020 10:30:00,PASS", lines(2))
        Assert.Equal("0002,S1,ST1,U1,GX-2001,05/20/2020 11:00:00,PASS & FAIL", lines(3))
        ' The title, the header and the two calibrations; no line for the bump test.
        Assert.Equal(4, lines.Length)
    End Sub

    <Fact>
    Public Sub CopyPutsTheListOnTheClipboardTabSeparated()
        Fresh()
        Dim text As String = Nothing
        Run(Sub(f)
                SelectMonth(f)
                f.btnClipBoard.PerformClick()
                text = Clipboard.GetText()
            End Sub)
        ' The same layout as the CSV, with tabs instead of commas and CRLF line ends.
        Assert.StartsWith(Title & vbCrLf & "No." & vbTab & "Serial No" & vbTab, text)
        Assert.Contains("0002" & vbTab & "S1" & vbTab & "ST1" & vbTab & "U1" & vbTab & "GX-2001" & vbTab & "05/20/2020 11:00:00" & vbTab & "PASS & FAIL", text)
    End Sub

    <Fact>
    Public Sub PrintListPrintsTitlePagesAndColumns()
        Fresh()
        Dim before As String() = Pdfs()
        Run(Sub(f)
                SelectMonth(f)
                f.btnPrint.PerformClick()
            End Sub, Accept())
        Dim text As String = Printed(before, 1).Single()
        ' Spaces are removed so the page count matches however the layout spaces it.
        Assert.Contains("1/1", text.Replace(" ", ""))
        For Each part As String In {"CALIBRATION", "2020/05", "No.", "Model", "Date Time", "Judge", "0002", "05/20/2020 11:00:00", "PASS & FAIL"}
            Assert.Contains(part, text)
        Next
    End Sub

    <Fact>
    Public Sub ReportPrintsTheDevicesCalibrationsAndBumpTests()
        Fresh()
        Dim before As String() = Pdfs()
        Dim enabled As New List(Of Boolean)
        Run(Sub(f)
                SelectMonth(f, "S1")
                ' Report is expected to be enabled on a serial node and on a bump-test month node,
                ' and each click prints one report.
                enabled.Add(f.btnReport.Enabled)
                f.btnReport.PerformClick()
                f.tvwHistory.SelectedNode = Node(f, "S1\BUMP TEST\2020/05")
                enabled.Add(f.btnReport.Enabled)
                f.btnReport.PerformClick()
                ' With Station ID ticked as well, the device node's path holds the serial alone.
                f.chkStationID.Checked = True
                f.tvwHistory.SelectedNode = Node(f, "S1")
                f.btnReport.PerformClick()
            End Sub, Accept(), Accept(), Accept())
        Dim reports As String() = Printed(before, 3)
        Assert.Equal({True, True}, enabled.ToArray())
        ' The serial node's report holds both calibrations and bump tests, and a reading is
        ' expected to appear as "49.0*".
        For Each part As String In {"Bump Test & Calibration Report", "Calibration", "Pre Cal", "Bump Test", "Test Result", "Test Gas", "GAS1", "05/20/2020 11:00:00", "PASS & FAIL", "49.0*"}
            Assert.Contains(part, reports(0))
        Next
        Assert.Contains("1/1", reports(0).Replace(" ", ""))
        ' The bump-test node's report holds test results but no pre-cal readings.
        Assert.Contains("Test Result", reports(1))
        Assert.DoesNotContain("Pre Cal", reports(1))
        ' Grouped by station as well, the serial node still yields a report with both kinds of
        ' record.
        For Each part As String In {"Pre Cal", "Test Result", "05/20/2020 11:00:00"}
            Assert.Contains(part, reports(2))
        Next
    End Sub

    <Fact>
    Public Sub PrintDetailPrintsTheRecordShown()
        Fresh()
        Dim before As String() = Pdfs()
        Run(Sub(f)
                SelectMonth(f)
                ' Item 1 is the 05/20 calibration, whose second gas failed, so FAIL is expected in
                ' the detail.
                f.lvwHistory.Items(1).Selected = True
                f.btnPrintDetail.PerformClick()
            End Sub, Accept())
        Dim text As String = Printed(before, 1).Single()
        For Each part As String In {"Calibration", "Item", "Value", "Date Time", "05/20/2020 11:00:00", "Serial No", "Station ID", "ST1", "User ID", "U1",
                                    "Gas Name", "GAS4", "Test Gas", "Pre Cal", "Pass/Fail?", "FAIL"}
            Assert.Contains(part, text)
        Next
    End Sub

    <Fact>
    Public Sub PrintSettingsOkSetsThePrinterAndCancelPrintsNothing()
        Fresh()
        Dim before As String() = Pdfs()
        Dim printers As New List(Of String)
        Dim grouping As Boolean() = Nothing
        Run(Sub(f)
                SelectMonth(f)
                ' Set directly in the settings, so the dialog's copy can be checked for the
                ' grouping.
                g_Setting.frmLog_chkStationID = True
                g_Setting.frmLog_chkUserID = True
                ' The printer is empty on a fresh start. The first print's dialog is cancelled, so
                ' the printer stays empty and nothing prints.
                printers.Add(g_Setting.Printer)
                f.btnPrint.PerformClick()
                printers.Add(g_Setting.Printer)
                ' The second dialog sets Printer to PDF on the grid's copy and clicks OK, which
                ' sets g_Setting.Printer and prints one job.
                f.btnPrint.PerformClick()
                printers.Add(g_Setting.Printer)
            End Sub, CancelForm(), Answer(Sub(d)
                                              Dim grid As PropertyGrid = CType(d.Controls.Find("pgdSetting", True)(0), PropertyGrid)
                                              Dim copy As Setting = CType(grid.SelectedObject, Setting)
                                              grouping = {copy.frmLog_chkSerialNo, copy.frmLog_chkStationID, copy.frmLog_chkUserID}
                                              copy.Printer = "PDF"
                                              CType(d.AcceptButton, Button).PerformClick()
                                          End Sub))
        Assert.Equal({"", "", "PDF"}, printers.ToArray())
        ' The dialog edits a copy of the settings that keeps the grouping too.
        Assert.Equal({True, True, True}, grouping)
        ' Single checks that only the accepted print produced a PDF.
        Assert.Single(Printed(before, 1))
    End Sub
End Class
