Imports System.Runtime.CompilerServices

Namespace Database.SqlClient
    Public Module Extensions
        ''' <summary>
        ''' The column's value as T, or default when the row has no such column or it is null.
        ''' </summary>
        <Extension()>
        Public Function Cast(Of T)(row As DataRow, column As String, [default] As T) As T
            If Not row.Table.Columns.Contains(column) OrElse row.IsNull(column) Then Return [default]
            Return DirectCast(Convert.ChangeType(row(column), GetType(T)), T)
        End Function
    End Module
End Namespace
