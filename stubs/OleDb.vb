' Stand-in for System.Data.OleDb with the Jet OLE DB provider (Provider=Microsoft.Jet.OLEDB.4.0),
' a Windows host component that Mono does not implement. It is compiled into the exe, where it
' takes the place of the framework types of the same name, and hands the work on to SQLite
' through Mono.Data.Sqlite. Only the members that the program calls are here. The Jet SQL that the
' program sends is translated to SQLite in OleDbCommand.ToSqlite; the log database is an SQLite
' file under its .mdb name.
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Columns As Guid = New Guid("c8b52214-5cf3-11ce-ade5-00aa0044773d")
    End Class

    Public Class OleDbConnection
        Inherits DbConnection

        Friend ReadOnly Inner As New SqliteConnection()
        Private m_ConnectionString As String = ""

        ''' <summary>
        ''' The Data Source of a Jet connection string as a path of this machine. The database
        ''' password has no counterpart in SQLite and is ignored.
        ''' </summary>
        Friend Shared Function DataSourcePath(ByVal conStr As String) As String
            For Each part As String In conStr.Split(";"c)
                Dim pos As Integer = part.IndexOf("="c)
                If pos > 0 AndAlso String.Compare(part.Substring(0, pos).Trim(), "Data Source", True) = 0 Then
                    Return part.Substring(pos + 1).Trim().Replace("\"c, IO.Path.DirectorySeparatorChar)
                End If
            Next
            Return ""
        End Function

        Public Overrides Property ConnectionString() As String
            Get
                Return m_ConnectionString
            End Get
            Set(ByVal value As String)
                m_ConnectionString = value
                Inner.ConnectionString = "Data Source=" & DataSourcePath(value)
            End Set
        End Property

        Public Overrides ReadOnly Property Database() As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource() As String
            Get
                Return DataSourcePath(m_ConnectionString)
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion() As String
            Get
                Return Inner.ServerVersion
            End Get
        End Property

        Public Overrides ReadOnly Property State() As ConnectionState
            Get
                Return Inner.State
            End Get
        End Property

        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
            Inner.ChangeDatabase(databaseName)
        End Sub

        Public Overrides Sub Open()
            Inner.Open()
        End Sub

        Public Overrides Sub Close()
            Inner.Close()
        End Sub

        Public Shadows Function BeginTransaction(ByVal isolationLevel As IsolationLevel) As OleDbTransaction
            Return New OleDbTransaction(Me, Inner.BeginTransaction(), "")
        End Function

        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
            Return BeginTransaction(isolationLevel)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return Inner.CreateCommand()
        End Function

        ''' <summary>
        ''' For OleDbSchemaGuid.Columns: one row per column of each table, TABLE_NAME at item 2 and
        ''' COLUMN_NAME at item 3.
        ''' </summary>
        Public Function GetOleDbSchemaTable(ByVal schema As Guid, ByVal restrictions As Object()) As DataTable
            Dim table As New DataTable()
            For Each name As String In {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "COLUMN_NAME"}
                table.Columns.Add(name)
            Next
            Using cmd As SqliteCommand = Inner.CreateCommand()
                cmd.CommandText = "SELECT m.name, p.name FROM sqlite_master m, pragma_table_info(m.name) p WHERE m.type = 'table'"
                Using reader As SqliteDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        table.Rows.Add(Nothing, Nothing, reader.GetString(0), reader.GetString(1))
                    End While
                End Using
            End Using
            Return table
        End Function
    End Class

    ''' <summary>
    ''' A transaction of the connection, or a nested one (Begin) kept as an SQLite savepoint.
    ''' </summary>
    Public Class OleDbTransaction
        Inherits DbTransaction

        Private ReadOnly m_Connection As OleDbConnection
        Friend ReadOnly Inner As SqliteTransaction
        Private ReadOnly m_Savepoint As String

        Friend Sub New(ByVal connection As OleDbConnection, ByVal inner As SqliteTransaction, ByVal savepoint As String)
            m_Connection = connection
            Me.Inner = inner
            m_Savepoint = savepoint
        End Sub

        Protected Overrides ReadOnly Property DbConnection() As DbConnection
            Get
                Return m_Connection
            End Get
        End Property

        Public Overrides ReadOnly Property IsolationLevel() As IsolationLevel
            Get
                Return Inner.IsolationLevel
            End Get
        End Property

        Public Function Begin() As OleDbTransaction
            Dim nested As New OleDbTransaction(m_Connection, Inner, "nested" & Guid.NewGuid().ToString("N"))
            nested.Run("SAVEPOINT " & nested.m_Savepoint)
            Return nested
        End Function

        Public Overrides Sub Commit()
            If m_Savepoint = "" Then
                Inner.Commit()
            Else
                Run("RELEASE SAVEPOINT " & m_Savepoint)
            End If
        End Sub

        Public Overrides Sub Rollback()
            If m_Savepoint = "" Then
                Inner.Rollback()
            Else
                Run("ROLLBACK TO SAVEPOINT " & m_Savepoint & "; RELEASE SAVEPOINT " & m_Savepoint)
            End If
        End Sub

        Private Sub Run(ByVal sql As String)
            Using cmd As SqliteCommand = m_Connection.Inner.CreateCommand()
                cmd.CommandText = sql
                cmd.ExecuteNonQuery()
            End Using
        End Sub
    End Class

    Public Class OleDbCommand
        Private ReadOnly m_Sql As String
        Private ReadOnly m_Connection As OleDbConnection
        Private m_Transaction As OleDbTransaction

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            m_Sql = cmdText
            m_Connection = connection
        End Sub

        Public Property Transaction() As OleDbTransaction
            Get
                Return m_Transaction
            End Get
            Set(ByVal value As OleDbTransaction)
                m_Transaction = value
            End Set
        End Property

        ''' <summary>
        ''' Jet SQL to SQLite: #...# date literals outside quoted text become 'yyyy-MM-dd HH:mm:ss'
        ''' (the form the dates are stored in, so = and range comparisons hold), FORMAT(col,
        ''' 'yyyy/MM') becomes strftime, and an ALTER TABLE ... ADD of several columns becomes one
        ''' ALTER per column.
        ''' </summary>
        Friend Shared Function ToSqlite(ByVal sql As String) As String
            sql = Regex.Replace(sql, "'(?:[^']|'')*'|#([^#']+)#",
                Function(m As Match) If(m.Groups(1).Success, "'" & CDate(m.Groups(1).Value).ToString("yyyy-MM-dd HH:mm:ss") & "'", m.Value))
            sql = Regex.Replace(sql, "FORMAT\(\s*(\w+)\s*,\s*'yyyy/MM'\s*\)", "strftime('%Y/%m', $1)", RegexOptions.IgnoreCase)
            Dim alter As Match = Regex.Match(sql, "^\s*(ALTER\s+TABLE\s+\w+\s+ADD)\s+(.+)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If alter.Success Then
                sql = alter.Groups(1).Value & " " & String.Join("; " & alter.Groups(1).Value & " ", alter.Groups(2).Value.Split(","c))
            End If
            Return sql
        End Function

        Friend Function CreateInner() As SqliteCommand
            Dim cmd As SqliteCommand = m_Connection.Inner.CreateCommand()
            cmd.CommandText = ToSqlite(m_Sql)
            If m_Transaction IsNot Nothing Then
                cmd.Transaction = m_Transaction.Inner
            End If
            Return cmd
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(CreateInner().ExecuteReader())
        End Function

        Public Function ExecuteScalar() As Object
            Using cmd As SqliteCommand = CreateInner()
                Return cmd.ExecuteScalar()
            End Using
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using cmd As SqliteCommand = CreateInner()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function
    End Class

    Public Class OleDbDataReader
        Private ReadOnly m_Inner As SqliteDataReader

        Friend Sub New(ByVal inner As SqliteDataReader)
            m_Inner = inner
        End Sub

        Public Function Read() As Boolean
            Return m_Inner.Read()
        End Function

        Public ReadOnly Property FieldCount() As Integer
            Get
                Return m_Inner.FieldCount
            End Get
        End Property

        Public Function GetName(ByVal ordinal As Integer) As String
            Return m_Inner.GetName(ordinal)
        End Function

        Public Function GetOrdinal(ByVal name As String) As Integer
            Return m_Inner.GetOrdinal(name)
        End Function

        Public Function GetValue(ByVal ordinal As Integer) As Object
            Return m_Inner.GetValue(ordinal)
        End Function

        Public Sub Close()
            m_Inner.Close()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Private m_SelectCommand As OleDbCommand

        Public Property SelectCommand() As OleDbCommand
            Get
                Return m_SelectCommand
            End Get
            Set(ByVal value As OleDbCommand)
                m_SelectCommand = value
            End Set
        End Property

        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Using reader As SqliteDataReader = m_SelectCommand.CreateInner().ExecuteReader()
                dataTable.Load(reader)
            End Using
            Return dataTable.Rows.Count
        End Function
    End Class

    ''' <summary>
    ''' SelectSqlToDataTable makes one for its adapter; nothing here writes a DataTable back.
    ''' </summary>
    Public Class OleDbCommandBuilder
        Public Sub New(ByVal adapter As OleDbDataAdapter)
        End Sub
    End Class

End Namespace
