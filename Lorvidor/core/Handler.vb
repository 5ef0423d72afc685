Imports System.Data.SqlClient

Namespace Database.SqlClient
    ''' <summary>
    ''' Runs commands on their own connection, opened here when it is closed. An error is logged
    ''' and Nothing, or 0 for a count, comes back; with RaiseError it is thrown after logging.
    ''' </summary>
    Public Class Handler
        Public Property RaiseError As Boolean
        Public ReadOnly Property Log As Core.Diagnostics.Log.Pool
        Public ReadOnly Property Connection As Core.Settings.Objects.SqlClient.Connection

        Public Sub New(log As Core.Diagnostics.Log.Pool, connection As Core.Settings.Objects.SqlClient.Connection)
            Me.Log = log
            Me.Connection = connection
        End Sub

        Public Function ExecuteReader(command As SqlCommand) As SqlDataReader
            Return Run(command, Function() command.ExecuteReader(), Nothing)
        End Function

        Public Function FillDataTable(command As SqlCommand) As DataTable
            Return Run(command, Function()
                                    Dim table As New DataTable()
                                    table.Load(command.ExecuteReader())
                                    Return table
                                End Function, Nothing)
        End Function

        Public Function ExecuteNonQuery(command As SqlCommand) As Integer
            Return Run(command, Function() command.ExecuteNonQuery(), 0)
        End Function

        Public Function ExecuteScalar(command As SqlCommand) As Object
            Return Run(command, Function() command.ExecuteScalar(), Nothing)
        End Function

        Private Function Run(Of T)(command As SqlCommand, action As Func(Of T), failed As T) As T
            Try
                If command.Connection.State = ConnectionState.Closed Then command.Connection.Open()
                Return action()
            Catch ex As Exception
                Log.Error(New Core.Diagnostics.Log.Message("Error executing SQL command").Append("command", command.CommandText), ex)
                If RaiseError Then Throw
                Return failed
            End Try
        End Function
    End Class
End Namespace
