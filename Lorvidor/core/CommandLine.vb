Imports System.Text.RegularExpressions

Namespace Core.Environment
    Public NotInheritable Class CommandLine
        ''' <summary>
        ''' The keys of a command line that start with prefix, each with the value that follows it,
        ''' or an empty value for a flag. Quoted parts keep their spaces; what comes before the first
        ''' key, the program path, is no key.
        ''' </summary>
        Public Shared Function Split(commandLine As String, prefix As Char) As Dictionary(Of String, String)
            Dim args As New Dictionary(Of String, String)
            Dim key As String = Nothing
            For Each token As Match In Regex.Matches(commandLine, "(?:""[^""]*""|[^\s""])+")
                If token.Value.StartsWith(prefix) Then
                    key = token.Value
                    args(key) = String.Empty
                ElseIf key IsNot Nothing Then
                    args(key) = token.Value.Replace("""", "")
                    key = Nothing
                End If
            Next
            Return args
        End Function
    End Class
End Namespace
