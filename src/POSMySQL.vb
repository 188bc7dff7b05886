Imports System.Configuration
Imports MySql.Data.MySqlClient

Namespace POSMySQL.POSControl
    Public Class CDBUtil
        Public Function EstablishConnection() As MySqlConnection
            ' The connection string named POSMySQL is read from the application config. The caller
            ' owns the opened connection and must close it.
            Dim cnn As New MySqlConnection(ConfigurationManager.ConnectionStrings("POSMySQL").ConnectionString)
            cnn.Open()
            Return cnn
        End Function

        ' The values go in as the parameters @p0, @p1, ...
        Public Function List(ByVal sql As String, ByVal cnn As MySqlConnection, ByVal ParamArray values() As Object) As DataTable
            Dim cmd As New MySqlCommand(sql, cnn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Dim dt As New DataTable
            ' Fill opens a closed connection and closes it again afterwards, but leaves an already
            ' open connection open.
            Using da As New MySqlDataAdapter(cmd)
                da.Fill(dt)
            End Using
            Return dt
        End Function
    End Class
End Namespace
