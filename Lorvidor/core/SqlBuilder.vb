Imports System.Data.SqlClient
Imports System.Text

Namespace Database.SqlClient
    ''' <summary>
    ''' Builds a command, its values passed as parameters, and runs it through a Handler on a
    ''' connection of its own.
    ''' </summary>
    Public Class SqlBuilder

        Public Class Query
            Protected ReadOnly Handler As Handler

            Public ReadOnly Property Sql As New StringBuilder()
            Public ReadOnly Property Parameters As New Dictionary(Of String, Object)

            Public Sub New(handler As Handler)
                Me.Handler = handler
            End Sub

            Public Function Execute() As DataTable
                Return Run(Sql.ToString(), AddressOf Handler.FillDataTable)
            End Function

            Protected Function Run(Of T)(text As String, action As Func(Of SqlCommand, T)) As T
                Using connection As New SqlConnection(Handler.Connection.ConnectionString)
                    Using command As New SqlCommand(text, connection)
                        For Each parameter In Parameters
                            command.Parameters.AddWithValue(parameter.Key, If(parameter.Value, DBNull.Value))
                        Next
                        Return action(command)
                    End Using
                End Using
            End Function
        End Class

        ''' <summary>
        ''' INSERT INTO table of the columns added; Execute gives the rows inserted.
        ''' </summary>
        Public Class Insert
            Inherits Query

            Private ReadOnly _table As String

            Public ReadOnly Property Columns As New Dictionary(Of String, Object)

            Public Sub New(table As String, handler As Handler)
                MyBase.New(handler)
                _table = table
            End Sub

            Public Overloads Function Execute() As Integer
                For Each column In Columns
                    Parameters("@" & column.Key) = column.Value
                Next
                Return Run($"INSERT INTO {_table} ({String.Join(", ", Columns.Keys)}) VALUES ({String.Join(", ", Columns.Keys.Select(Function(name) "@" & name))})",
                           AddressOf Handler.ExecuteNonQuery)
            End Function
        End Class

        ''' <summary>
        ''' UPDATE table SET the columns added; Execute formats the WHERE text with args, as the
        ''' caller gives it, and gives the rows updated.
        ''' </summary>
        Public Class Update
            Inherits Query

            Private ReadOnly _table As String

            Public ReadOnly Property Columns As New Dictionary(Of String, Object)

            Public Sub New(table As String, handler As Handler)
                MyBase.New(handler)
                _table = table
            End Sub

            Public Overloads Function Execute(where As String, ParamArray args() As Object) As Integer
                For Each column In Columns
                    Parameters("@" & column.Key) = column.Value
                Next
                Return Run($"UPDATE {_table} SET {String.Join(", ", Columns.Keys.Select(Function(name) $"{name} = @{name}"))} {String.Format(where, args)}",
                           AddressOf Handler.ExecuteNonQuery)
            End Function
        End Class
    End Class
End Namespace
