Imports System.IO
Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

' Loads data.sql (a receive-from-transfer document 7 of shop 1) into the database of Web.config, once.
Public Class TestData
    Private Shared ReadOnly loadLock As New Object
    ''' <summary>
    ''' Guarded by loadLock, so tests running in parallel run data.sql only once per process.
    ''' </summary>
    Private Shared loaded As Boolean

    Public Shared Function Connection() As MySqlConnection
        Dim cnn As MySqlConnection = New CDBUtil().EstablishConnection()
        SyncLock loadLock
            If Not loaded Then
                ' data.sql is read from the test output directory, and the whole script runs as a
                ' single command.
                Dim sql As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data.sql"))
                Call New MySqlCommand(sql, cnn).ExecuteNonQuery()
                loaded = True
            End If
        End SyncLock
        ' The caller owns the returned open connection and must dispose of it.
        Return cnn
    End Function
End Class
