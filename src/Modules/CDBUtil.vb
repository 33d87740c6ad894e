Imports MySql.Data.MySqlClient

Namespace POSMySQL.POSControl
    Public Class CDBUtil
        ' An open connection by the connection string "POSInventory" of web.config.
        Public Function EstablishConnection() As MySqlConnection
            Dim objCnn As New MySqlConnection(Configuration.ConfigurationManager.ConnectionStrings("POSInventory").ConnectionString)
            objCnn.Open()
            Return objCnn
        End Function

        ' The rows of a query whose parameters are named @p0, @p1, ... in the order of values.
        Public Function List(ByVal sql As String, ByVal objCnn As MySqlConnection, ByVal ParamArray values() As Object) As DataTable
            Dim cmd As New MySqlCommand(sql, objCnn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Dim dt As New DataTable
            Call New MySqlDataAdapter(cmd).Fill(dt)
            Return dt
        End Function
    End Class
End Namespace
