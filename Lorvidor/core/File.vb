Namespace Core.IO
    Public NotInheritable Class File
        ''' <summary>
        ''' Copies source over destination, trying up to retries times a second apart. True once
        ''' copied; when every try failed, the failure is logged and False comes back.
        ''' </summary>
        Public Shared Function Copy(log As Diagnostics.Log.Pool, source As String, destination As String, retries As Integer) As Boolean
            For attempt = 1 To retries
                Try
                    System.IO.File.Copy(source, destination, True)
                    Return True
                Catch ex As Exception
                    If attempt = retries Then
                        log.Error(New Diagnostics.Log.Message("Error copying file").Append("source", source).
                                  Append("destination", destination).Append("tries", retries.ToString()), ex)
                    Else
                        System.Threading.Thread.Sleep(1000)
                    End If
                End Try
            Next
            Return False
        End Function
    End Class
End Namespace
