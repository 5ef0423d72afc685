Imports System.Data.SqlClient
Imports System.IO

''' <summary>
''' A new database on the SQL Server stand-in that test.sh starts (BACKEND_SQL_SERVER), with the
''' schema files of database/ loaded, A01_ turned into the firm given.
''' </summary>
Public Class TestDatabase
    Public Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../.."))

    Public ReadOnly Name As String = "t" & Guid.NewGuid().ToString("N")
    Public ReadOnly ConnectionString As String = $"Server={Environment.GetEnvironmentVariable("BACKEND_SQL_SERVER")};Database={Name};User ID=sa;Password=test;Pooling=false"

    Public Sub New(schema As String, Optional firm As String = "A01")
        Execute(File.ReadAllText(Path.Combine(Root, "database", schema & ".sql")).Replace("A01_", firm & "_"))
    End Sub

    ''' <summary>
    ''' Runs the SQL with @p0, @p1, ... for the values; gives the rows it returned.
    ''' </summary>
    Public Function Execute(sql As String, ParamArray values() As Object) As DataTable
        Using connection As New SqlConnection(ConnectionString), command As New SqlCommand(sql, connection)
            For index = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & index, values(index))
            Next
            connection.Open()
            Dim table As New DataTable()
            table.Load(command.ExecuteReader())
            Return table
        End Using
    End Function
End Class
