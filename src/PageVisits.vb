''' <summary>
''' Each call adds one row to the PageVisits table with the page name and the client IP.
''' </summary>
Public Class PageVisits
    Public Sub PageRegister(PageName As String, IP As String)
        Dim SQl As New SQLCON
        Dim cmd As New Data.SqlClient.SqlCommand("Insert Into PageVisits(PageName,IP) Values(@PageName,@IP)", SQl.SqlCon)
        cmd.Parameters.AddWithValue("@PageName", PageName)
        cmd.Parameters.AddWithValue("@IP", IP)
        SQl.SqlCon.Open()
        Try
            cmd.ExecuteNonQuery()
        Finally
            SQl.SqlCon.Close()
        End Try
    End Sub
End Class
