' Stand-in for the report control, an ActiveX report renderer and printer that can't be had
' here. Execute opens the layout file it was given, as the control does, and instead of
' printing writes one line to standard output: the file, the printer and the parameters set.
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class AxReportManX
    Inherits Control
    Implements ISupportInitialize

    Private ReadOnly _params As New List(Of String)

    Public Property OcxState As AxHost.State
    Public Property filename As String = ""
    Public Property DefaultPrinter As String = ""
    Public Property ShowProgress As Boolean = True
    Public Property ShowPrintDialog As Boolean = True

    Public Sub SetParamValue(paramname As String, paramvalue As Object)
        _params.Add(paramname & "=" & paramvalue.ToString())
    End Sub

    Public Function Execute() As Boolean
        Using layout = IO.File.OpenRead(filename)
        End Using
        Console.WriteLine($"Printed {filename} on printer '{DefaultPrinter}' with parameters {String.Join(", ", _params)}")
        Return True
    End Function

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub
End Class
