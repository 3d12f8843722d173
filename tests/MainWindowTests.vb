''' <summary>Main window (frmLog_Load, initialView), and the message resources.</summary>
Public Class MainWindowTests

    <Fact>
    Public Sub MainWindowLoadsPicturesRestoresGroupingAndBuildsTree()
        ' The first run imports a row and ticks Station ID. The second run starts the program
        ' again in the same folder and expects both the row and the tick to be back.
        Fresh()
        Run(Sub(f)
                Import(Record("S1", "2020/05/12 10:30:00", "CALIBRATION"))
                f.chkStationID.Checked = True
            End Sub)

        Dim tree As String() = Nothing
        Run(Sub(f)
                ' 23 pictures are expected in the tree's image list.
                Assert.Equal(23, f.ilsHistory.Images.Count)
                Assert.NotNull(f.btnPrint.Image)
                Assert.NotNull(f.btnImport.Image)
                Assert.NotNull(f.btnPrintDetail.Image)
                Assert.NotNull(f.Icon)
                Assert.True(f.chkSerialNo.Checked)
                Assert.True(f.chkStationID.Checked)
                Assert.False(f.chkUserID.Checked)
                Assert.False(f.grpBase.Visible)
                tree = Paths(f)
            End Sub)
        ' Station ID adds a level between serial and item.
        Assert.Equal({"S1", "S1\ST1", "S1\ST1\CALIBRATION", "S1\ST1\CALIBRATION\2020/05"}, tree)
    End Sub

    <Fact>
    Public Sub EveryMessageTheCodeAsksForHasText()
        Dim messages As New SMUSBVIEW.General.AppMessage
        ' A name that starts with letters sets the prefix for the three-digit numbers after it.
        ' For example, "Message000" sets "Message", so "002" means "Message002", until "String061"
        ' switches the prefix to "String".
        Dim names As String() = ("Message000 002 009 010 013 014 531 534 593 594 612 701 702 703 704 706 707 708 709 714 715 " &
                                 "String061 062 063 064 065 066 071 072 073 074 075 076 092 094 103 104 105 121 141 142 504 510 511 512").Split(" "c)
        Dim prefix As String = ""
        For Each name As String In names
            If Not Char.IsDigit(name(0)) Then prefix = name.Substring(0, name.Length - 3)
            ' The name is passed as the assertion's message, so a failure tells which text is
            ' empty.
            Assert.False(String.IsNullOrEmpty(messages.GetMessage(prefix & Right(name, 3))), name)
        Next
        ' frmChangePassword tells its steps apart by these captions.
        Assert.Equal(4, {"702", "703", "704", "707"}.Select(Function(n) messages.GetMessage("Message" & n)).Distinct().Count())
    End Sub
End Class
