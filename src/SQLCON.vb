''' <summary>
''' Each new instance creates its own connection from the Security connection string in
''' configuration.
''' </summary>
Public Class SQLCON
    Public SqlCon As New Data.SqlClient.SqlConnection(Configuration.ConfigurationManager.ConnectionStrings("Security").ConnectionString)
End Class
