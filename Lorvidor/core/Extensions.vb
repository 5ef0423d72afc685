Imports System.Runtime.CompilerServices

Namespace Core
    Public Module Extensions
        ''' <summary>
        ''' The first length characters of value, or all of it when it is shorter.
        ''' </summary>
        <Extension()>
        Public Function Left(value As String, length As Integer) As String
            Return If(value.Length > length, value.Substring(0, length), value)
        End Function
    End Module
End Namespace
