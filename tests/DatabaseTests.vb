Imports System.Globalization
Imports System.Threading
Imports SMUSBVIEW.General

''' <summary>OleDbCon, through which every job reads and changes the log database.</summary>
Public Class DatabaseTests

    <Fact>
    Public Sub CommandsRunAfterATransactionIsCommittedOrRolledBack()
        ' Fresh deletes the ini and the database beside the exe, so the run starts on an empty log
        ' that holds only the one imported row.
        Fresh()
        Dim users As String() = Nothing
        Run(Sub(f)
                Import(Record("S1", "2020/05/12 10:30:00", "CALIBRATION"))
                users = Database(Function(con)
                                     ' The first transaction is committed and the second rolled
                                     ' back, so both reads must give U2. Each read runs on the
                                     ' same connection after its transaction has ended.
                                     con.BeginTrans()
                                     con.ExecuteSql("UPDATE USB SET USERID = 'U2'")
                                     con.CommitTrans()
                                     Dim committed As String = con.SelectSqlScalar("SELECT USERID FROM USB")
                                     con.BeginTrans()
                                     con.ExecuteSql("UPDATE USB SET USERID = 'U3'")
                                     con.RollbackTrans()
                                     Return {committed, CStr(con.SelectSqlScalar("SELECT USERID FROM USB"))}
                                 End Function)
            End Sub)
        Assert.Equal({"U2", "U2"}, users)
    End Sub

    <Fact>
    Public Sub NumbersBecomeSqlWithAPointInAnyCulture()
        Fresh()
        Dim culture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Dim literals As String() = Nothing
        Run(Sub(f)
                ' de-DE writes 1.5 as 1,5, so the literals must still come out with a point. The
                ' thread's culture is set back after the two calls.
                Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
                ' One Double value and one Decimal value.
                literals = Database(Function(con) {con.Val2SqlStr(1.5), con.Val2SqlStr(2.25D)})
                Thread.CurrentThread.CurrentCulture = culture
            End Sub)
        Assert.Equal({"1.5", "2.25"}, literals)
    End Sub
End Class
