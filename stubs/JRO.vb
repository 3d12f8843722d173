' Stand-in for the COM library JRO (Jet and Replication Objects), which has no counterpart here.
' JetEngine.CompactDatabase writes a compacted copy of the SQLite log database that the OleDb
' stand-in uses (SQLite's VACUUM INTO), as Other.CompactMDB calls it.
Imports System.Data.OleDb
Imports Mono.Data.Sqlite

Namespace Global.JRO

    Public Class JetEngine
        Public Sub CompactDatabase(ByVal SourceConnection As String, ByVal Destconnection As String)
            Using con As New OleDbConnection()
                con.ConnectionString = SourceConnection
                con.Open()
                Using cmd As SqliteCommand = con.Inner.CreateCommand()
                    cmd.CommandText = "VACUUM INTO @destination"
                    cmd.Parameters.AddWithValue("@destination", OleDbConnection.DataSourcePath(Destconnection))
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub
    End Class

End Namespace
