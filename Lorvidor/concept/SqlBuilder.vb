Imports Lorvidor.Database.SqlClient

Namespace Database
    ''' <summary>
    ''' The SqlClient builders on the firm's tables: where the SQL or the table names firm A01, the
    ''' firm given (azi) stands instead; an empty firm leaves them as they are.
    ''' </summary>
    Public Class SqlBuilder

        Public Class Query
            Inherits Lorvidor.Database.SqlClient.SqlBuilder.Query

            Public Sub New(handler As Handler)
                MyBase.New(handler)
            End Sub

            Public Overloads Function Execute(azi As String) As DataTable
                Return Run(Helper.ReplaceFirm(Sql.ToString(), azi, "A01"), AddressOf Handler.FillDataTable)
            End Function

            Public Function ExecuteScalar(azi As String) As Object
                Return Run(Helper.ReplaceFirm(Sql.ToString(), azi, "A01"), AddressOf Handler.ExecuteScalar)
            End Function
        End Class

        Public Class Insert
            Inherits Lorvidor.Database.SqlClient.SqlBuilder.Insert

            Public Sub New(table As String, handler As Handler, azi As String, firm As String, separator As String)
                MyBase.New(Helper.ReplaceFirm(table, azi, firm, separator), handler)
            End Sub
        End Class

        Public Class Update
            Inherits Lorvidor.Database.SqlClient.SqlBuilder.Update

            Public Sub New(table As String, handler As Handler, azi As String, firm As String, separator As String)
                MyBase.New(Helper.ReplaceFirm(table, azi, firm, separator), handler)
            End Sub
        End Class
    End Class
End Namespace
