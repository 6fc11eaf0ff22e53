Namespace POSMySQL.POSControl
    Public Class CDBUtil
        'Opens the connection named POSConnection in web.config
        Public Function EstablishConnection() As MySqlConnection
            Dim objCnn As New MySqlConnection(ConfigurationManager.ConnectionStrings("POSConnection").ConnectionString)
            objCnn.Open()
            Return objCnn
        End Function

        'Rows of a query; values are passed as the parameters @p0, @p1, ...
        Public Function List(ByVal sql As String, ByVal objCnn As MySqlConnection, ByVal ParamArray values() As Object) As DataTable
            Dim cmd As New MySqlCommand(sql, objCnn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Dim dt As New DataTable
            Dim adapter As New MySqlDataAdapter(cmd)
            adapter.Fill(dt)
            Return dt
        End Function
    End Class
End Namespace
