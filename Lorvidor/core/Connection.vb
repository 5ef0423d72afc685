Namespace Core.Settings.Objects.SqlClient
    ''' <summary>
    ''' The settings of a SQL Server connection.
    ''' </summary>
    Public Class Connection
        Public ReadOnly Property ConnectionString As String

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub
    End Class
End Namespace
