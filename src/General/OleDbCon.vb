Option Explicit On
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.Common
Imports SMUSBVIEW.General.AppLog
Imports System
Imports Microsoft.VisualBasic

Namespace General
''' <summary>
''' Wraps one Jet connection, opened by the constructor, with one outer transaction and at most one
''' nested transaction. Commands join the nested one when it exists, otherwise the outer one.
''' </summary>
Public Class OleDbCon
    Private m_DbCon As New OleDbConnection()
    Private m_Transaction As OleDbTransaction
    ''' <summary>
    ''' Nothing means no nested transaction is open; commands then use m_Transaction.
    ''' </summary>
    Private m_subTransaction As OleDbTransaction = Nothing

    Public ReadOnly Property DbConnection() As DbConnection
        Get
            Return m_DbCon
        End Get
    End Property
    ''' ------------------------------------------------------------------------------------------
    ''' <summary>
    '''  Constructor 
    ''' </summary>
    ''' <param name="dataSource">a String data that indicates dataSource(ex:DSN=SMSDB).</param>
    ''' <param name="password">a String data that indicates database password.</param>
    ''' <param name="retryInterval">a Integer data that indicates retryInterval.</param>
    ''' <param name="retryTimes">a Integer data that indicates retryTimes.</param>
    ''' <remarks></remarks>
    ''' ------------------------------------------------------------------------------------------
    Public Sub New(ByVal dataSource As String, ByVal password As String, ByVal retryInterval As Integer, ByVal retryTimes As Integer)
        ' With dataSource "db.mdb" and password "pw" this gives
        ' "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=db.mdb;Jet OLEDB:Database Password=pw".
        Dim conStr As String = "Provider=Microsoft.Jet.OLEDB.4.0"

        ' Both values are appended unquoted, so neither may contain a semicolon.
        conStr += ";Data Source=" & dataSource
        conStr += ";Jet OLEDB:Database Password=" & password

        Me.Connect(conStr)
    End Sub

    ''' ------------------------------------------------------------------------------------------
    ''' <summary>
    '''  Connect 
    ''' </summary>
    ''' <param name="conStr">a String data that indicates Connection String.</param>
    ''' <remarks></remarks>
    ''' ------------------------------------------------------------------------------------------
    Public Sub Connect(ByVal conStr As String)
        ' Any state other than Closed returns at once, keeping the connection string already in
        ' use.
        If (Me.m_DbCon.State <> ConnectionState.Closed) Then
            Return
        End If

        Me.m_DbCon.ConnectionString = conStr
        Me.m_DbCon.Open()
    End Sub

    ''' ------------------------------------------------------------------------------------------
    ''' <summary>
    '''  Disconnect 
    ''' </summary>
    ''' <remarks></remarks>
    ''' ------------------------------------------------------------------------------------------
    Public Sub Disconnect()
        Me.m_DbCon.Close()
    End Sub

    ''' ------------------------------------------------------------------------------------------
    ''' <summary>
    '''  Execute Select SQL Statement 
    ''' </summary>
    ''' <param name="sqlStr">a String data that indicates Select SQL Statement.</param>
    ''' <param name="datTable">a reference of DataTable.</param>
    ''' <remarks></remarks>
    ''' ------------------------------------------------------------------------------------------
    Public Function SelectSqlToDataTable(ByVal sqlStr As String, ByRef datTable As DataTable) As OleDbDataAdapter
        Try
            Dim dataAdpt As New OleDbDataAdapter

            ' Logged as a DEBUG entry; on failure the statement is logged again as RELEASE
            ' together with the error and stack trace.
            g_AppLog.WriteLine(EnumLogMode.DEBUG, sqlStr)

            dataAdpt.SelectCommand = New OleDbCommand(sqlStr, Me.m_DbCon)
            ' As in SelectSql, the nested transaction takes precedence over the outer one.
            dataAdpt.SelectCommand.Transaction = If(m_subTransaction, m_Transaction)
            ' The builder attaches itself to the adapter, so the returned adapter can push changes
            ' in datTable back with Update. This needs a primary key in the selected table.
            Dim Builder As OleDbCommandBuilder = New OleDbCommandBuilder(dataAdpt)
            dataAdpt.Fill(datTable)

            Return dataAdpt
        Catch ex As Exception
            g_AppLog.WriteLine(EnumLogMode.RELEASE, sqlStr)
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message + Chr(13) + Chr(10) + ex.StackTrace)
            ' The trace written above is the only record of where the error arose, because Throw
            ' ex restarts the stack trace from here.
            Throw ex
        End Try
    End Function

    ''' ------------------------------------------------------------------------------------------
    ''' <summary>
    '''  Execute Select SQL Statement 
    ''' </summary>
    ''' <param name="sqlStr">a String data that indicates Select SQL Statement.</param>
    ''' <remarks></remarks>
    ''' ------------------------------------------------------------------------------------------
    Public Function SelectSql(ByVal sqlStr As String) As OleDbDataReader
        Try
            g_AppLog.WriteLine(EnumLogMode.DEBUG, sqlStr)

            Dim dbCmd As New OleDbCommand(sqlStr, Me.m_DbCon)
            ' The nested transaction takes precedence. With neither open, Transaction is Nothing
            ' and the command runs on its own.
            If (m_subTransaction Is Nothing) Then
                dbCmd.Transaction = m_Transaction
            Else
                dbCmd.Transaction = m_subTransaction
            End If

            ' The caller must close the reader; until then the connection is busy and other
            ' commands on it fail.
            Return (dbCmd.ExecuteReader())
        Catch ex As Exception
            g_AppLog.WriteLine(EnumLogMode.RELEASE, sqlStr)
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message + Chr(13) + Chr(10) + ex.StackTrace)
            Throw ex
        End Try
    End Function

    ''' ------------------------------------------------------------------------------------------
    ''' <summary>
    '''  Execute Select SQL Statement(Scalar) 
    ''' </summary>
    ''' <param name="sqlStr">a String data that indicates Select SQL Statement.</param>
    ''' <remarks></remarks>
    ''' ------------------------------------------------------------------------------------------
    Public Function SelectSqlScalar(ByVal sqlStr As String) As Object
        Try
            g_AppLog.WriteLine(EnumLogMode.DEBUG, sqlStr)

            Dim dbCmd As New OleDbCommand(sqlStr, Me.m_DbCon)
            If (m_subTransaction Is Nothing) Then
                dbCmd.Transaction = m_Transaction
            Else
                dbCmd.Transaction = m_subTransaction
            End If

            ' Nothing when the query returns no rows, DBNull.Value when the first column is null.
            Return (dbCmd.ExecuteScalar())
        Catch ex As Exception
            g_AppLog.WriteLine(EnumLogMode.RELEASE, sqlStr)
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message + Chr(13) + Chr(10) + ex.StackTrace)
            Throw ex
        End Try
    End Function

    ''' ------------------------------------------------------------------------------------------
    ''' <summary>
    '''  Execute INSERT or DELETE or UPDATE SQL Statement
    ''' </summary>
    ''' <param name="sqlStr">a String data that indicates Select SQL Statement.</param>
    ''' <remarks></remarks>
    ''' ------------------------------------------------------------------------------------------
    Public Function ExecuteSql(ByVal sqlStr As String) As Integer
        Try
            g_AppLog.WriteLine(EnumLogMode.DEBUG, sqlStr)

            Dim dbCmd As New OleDbCommand(sqlStr, Me.m_DbCon)
            If (m_subTransaction Is Nothing) Then
                dbCmd.Transaction = m_Transaction
            Else
                dbCmd.Transaction = m_subTransaction
            End If

            ' Returns the number of affected rows.
            Return (dbCmd.ExecuteNonQuery())
        Catch ex As Exception
            g_AppLog.WriteLine(EnumLogMode.RELEASE, sqlStr)
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message + Chr(13) + Chr(10) + ex.StackTrace)
            Throw ex
        End Try
    End Function

    ''' ------------------------------------------------------------------------------------------
    ''' <summary>
    '''   begin transaction
    ''' </summary>
    ''' <remarks></remarks>
    ''' ------------------------------------------------------------------------------------------
    Public Sub BeginTrans()
        g_AppLog.WriteLine(EnumLogMode.DEBUG, "Begin Transaction")
        ' Read committed: commands in other transactions see only committed changes.
        Me.m_Transaction = Me.m_DbCon.BeginTransaction(IsolationLevel.ReadCommitted)
    End Sub

    ''' ------------------------------------------------------------------------------------------
    ''' <summary>
    '''   begin sub transaction
    ''' </summary>
    ''' <remarks></remarks>
    ''' ------------------------------------------------------------------------------------------
    Public Sub Begin()
        Try
            g_AppLog.WriteLine(EnumLogMode.DEBUG, "Begin")

            ' With no outer transaction this returns without starting a nested one, and
            ' m_subTransaction stays Nothing.
            If (Me.m_Transaction Is Nothing) Then
                Return
            End If

            ' Changes committed in the nested transaction still depend on the outer one: rolling
            ' the outer one back discards them.
            Me.m_subTransaction = Me.m_Transaction.Begin()
        Catch ex As Exception
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message + Chr(13) + Chr(10) + ex.StackTrace)
            Throw ex
        End Try
    End Sub

    ''' ------------------------------------------------------------------------------------------
    ''' <summary>
    '''  commit sub transaction
    ''' </summary>
    ''' <remarks></remarks>
    ''' ------------------------------------------------------------------------------------------
    Public Sub CommitSubTrans()
        Try
            g_AppLog.WriteLine(EnumLogMode.DEBUG, "Commit Sub Transaction")
            Me.m_subTransaction.Commit()
            ' Cleared so later commands go back to the outer transaction. If Commit throws, the
            ' field is left set.
            Me.m_subTransaction = Nothing
        Catch ex As Exception
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message + Chr(13) + Chr(10) + ex.StackTrace)
            Throw ex
        End Try
    End Sub

    ''' ------------------------------------------------------------------------------------------
    ''' <summary>
    '''  rollback sub transaction
    ''' </summary>
    ''' <remarks></remarks>
    ''' ------------------------------------------------------------------------------------------
    Public Sub RollbackSubTrans()
        Try
            g_AppLog.WriteLine(EnumLogMode.DEBUG, "Rollback Sub Transaction")
            Me.m_subTransaction.Rollback()
            Me.m_subTransaction = Nothing
        Catch ex As Exception
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message + Chr(13) + Chr(10) + ex.StackTrace)
            Throw ex
        End Try
    End Sub

    ''' ------------------------------------------------------------------------------------------
    ''' <summary>
    '''  commit transaction
    ''' </summary>
    ''' <remarks></remarks>
    ''' ------------------------------------------------------------------------------------------
    Public Sub CommitTrans()
        g_AppLog.WriteLine(EnumLogMode.DEBUG, "Commit Transaction")
        ' End any nested transaction first with CommitSubTrans or RollbackSubTrans, otherwise
        ' m_subTransaction stays set and later commands keep using it.
        Me.m_Transaction.Commit()
        ' Cleared so later commands run on their own again; if Commit throws, it is left set.
        Me.m_Transaction = Nothing
    End Sub

    ''' ------------------------------------------------------------------------------------------
    ''' <summary>
    '''  rollback transaction
    ''' </summary>
    ''' <remarks></remarks>
    ''' ------------------------------------------------------------------------------------------
    Public Sub RollbackTrans()
        g_AppLog.WriteLine(EnumLogMode.DEBUG, "Rollback Transaction")
        Me.m_Transaction.Rollback()
        Me.m_Transaction = Nothing
    End Sub

    ''' ------------------------------------------------------------------------------------------
    ''' <summary>
    '''  convert Object into SQL Statement format 
    ''' </summary>
    ''' <param name="dbValue">a Object data of source data.</param>
    ''' <remarks></remarks>
    ''' ------------------------------------------------------------------------------------------
    Public Function Val2SqlStr(ByVal dbValue As Object) As String
        Dim typeName As String = dbValue.GetType().FullName

        ' DBNull becomes the unquoted keyword NULL.
        If (dbValue Is DBNull.Value) Then
            Return "NULL"
        End If

        Select Case typeName
            Case "System.String"
                ' Embedded quotes are doubled, e.g. O'Hara becomes 'O''Hara'.
                Return ("'" + Me.EscapeQuote(dbValue) + "'")
            Case "System.DateTime"
                ' The default DateTime (0001-01-01 00:00:00) is written as NULL.
                If (dbValue = New DateTime()) Then
                    Return "NULL"
                End If
                ' Jet date literal: format "s" gives yyyy-MM-ddTHH:mm:ss, the T becomes a space,
                ' and the result is wrapped as #yyyy-MM-dd HH:mm:ss#.
                Return "#" + Format(dbValue, "s").Replace("T", " ") + "#"
            Case "System.Int16", "System.Int32", "System.Int64"
                Return CType(dbValue, String)
            Case Else
                ' Other types are written in the invariant culture, so a decimal separator is
                ' always a point.
                Return Convert.ToString(dbValue, Globalization.CultureInfo.InvariantCulture)
        End Select
    End Function

    ''' ------------------------------------------------------------------------------------------
    ''' <summary>
    '''  escape (') to ('') to convert sql-include-string format. 
    ''' </summary>
    ''' <param name="value">a string data.</param>
    ''' <remarks></remarks>
    ''' ------------------------------------------------------------------------------------------
    Private Function EscapeQuote(ByRef value As String) As String
        Return (value.Replace("'", "''"))
    End Function

    ''' ------------------------------------------------------------------------------------------
    ''' <summary>
    '''  execute an Access DDL(CREATE TABLE /DROP TABLE/CREATE INDEX/DROP INDEX) Statement
    ''' </summary>
    ''' <param name="defStr">a String data that creates a new table,drops an existing table
    '''     or creates or deletes an index on a table.</param>
    ''' <returns>Return Integer value indicates affected record numbers.</returns>
    ''' <remarks></remarks>
    ''' ------------------------------------------------------------------------------------------
    Public Function DDL(ByVal defStr As String) As Integer
        Dim DbCmd As OleDbCommand
        Dim ret As Integer

        DbCmd = New OleDbCommand(defStr, Me.m_DbCon)
        ' Unlike ExecuteSql, the statement is not logged.
        DbCmd.Transaction = If(m_subTransaction, m_Transaction)
        ret = DbCmd.ExecuteNonQuery()

        Return (ret)
    End Function

    ''' ------------------------------------------------------------------------------------------
    ''' <summary>
    '''  check if is an existing schema
    ''' </summary>
    ''' <param name="column">a String data that indicates column name.</param>
    ''' <param name="table">a String data that indicates table name.</param>
    ''' <returns>
    ''' Return Integer value that indicates 
    ''' (-1 : same table name ,different column name) or
    ''' (1 : same table name and same column name) or
    ''' (0 : different table name).
    ''' </returns>
    ''' <remarks></remarks>
    ''' ------------------------------------------------------------------------------------------
    Public Function chkTable(ByVal column As String, ByVal table As String) As Integer
        Dim retVal As Integer = 0
        Dim datRow As DataRow

        ' Four Nothing restrictions return every column of every table. In each row, item 2 is
        ' TABLE_NAME and item 3 is COLUMN_NAME.
        Dim oleDt As DataTable = Me.m_DbCon.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, Nothing, Nothing})
        For Each datRow In oleDt.Rows
            ' Late-bound comparison under the default Option Compare Binary, so table and column
            ' names must match case exactly.
            If (datRow.Item(2) = table) Then
                ' Becomes -1 once any column of the table is seen; an exact column match sets 1
                ' and ends the loop.
                retVal = -1
                If (datRow.Item(3) = column) Then
                    retVal = 1
                    Exit For
                End If
            End If
        Next

        Return (retVal)
    End Function

End Class
End Namespace
