''' <summary>
''' The start of AutoStoreReader, and what its parts share: the connection string, the log, the
''' SQL handler and the Concept helper. Runs the scheduler of the warehouse plugins once.
''' </summary>
Public Module Main
    Public ConnectionString As String = String.Empty
    Public Log As Core.Diagnostics.Log.Pool
    Public SqlHandler As Lorvidor.Database.SqlClient.Handler
    Public ConceptHelper As Lorvidor.Concept.Helper

    Private WithEvents ConsoleLog As Core.Diagnostics.Log.WithEventsLog

    Public Sub Main()
        Dim level = Core.Diagnostics.Log.Levels.Information
        Dim args = Core.Environment.CommandLine.Split(Environment.CommandLine, "-"c)
        For Each key In args.Keys
            Select Case key
                Case "-c"
                    ConnectionString = args(key)
                Case "--log"
                    level = CInt(args(key))
            End Select
        Next

        ConsoleLog = New Core.Diagnostics.Log.WithEventsLog(level)
        Log = New Core.Diagnostics.Log.Pool({New Core.Diagnostics.Log.EventLog("Lorvidor Concept AutoStoreReader", level), ConsoleLog})
        SqlHandler = New Lorvidor.Database.SqlClient.Handler(Log, New Core.Settings.Objects.SqlClient.Connection(ConnectionString))
        ConceptHelper = New Lorvidor.Concept.Helper(SqlHandler)

        Dim warehouses As New Scheduler()
        warehouses.Execute()
    End Sub

    Private Sub ConsoleLog_NewMessage(message As String, type As Core.Diagnostics.Log.Types, level As Core.Diagnostics.Log.Levels) Handles ConsoleLog.NewMessage
        Console.WriteLine($"{type}: {message}")
    End Sub
End Module
