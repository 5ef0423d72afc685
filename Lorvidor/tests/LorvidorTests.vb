Imports System.Data.SqlClient
Imports System.IO
Imports Lorvidor.Core.Diagnostics
Imports Xunit

Public Class LorvidorTests

    Private Class Recorder
        Public ReadOnly Messages As New List(Of String)
        Public ReadOnly Log As New Log.WithEventsLog(Lorvidor.Core.Diagnostics.Log.Levels.Information)
        Public ReadOnly Pool As Log.Pool

        Public Sub New()
            Pool = New Log.Pool({Log})
            AddHandler Log.NewMessage, Sub(message, type, level) Messages.Add($"{type}|{message}")
        End Sub
    End Class

    <Fact>
    Public Sub CommandLineGivesEachKeyItsValueAndFlagsNone()
        Dim args = Lorvidor.Core.Environment.CommandLine.Split("""/opt/print report/PrintReport.exe"" -c ""Server=x;Database=Concept"" --printqueue -d /reps --params ""CUST;4 2|TYPE;A""", "-"c)

        Assert.Equal({"-c", "--printqueue", "-d", "--params"}, args.Keys)
        Assert.Equal("Server=x;Database=Concept", args("-c"))
        Assert.Equal("", args("--printqueue"))
        Assert.Equal("/reps", args("-d"))
        Assert.Equal("CUST;4 2|TYPE;A", args("--params"))
    End Sub

    <Fact>
    Public Sub MessagesAboveTheLevelAreNotLoggedAndAMessageIsItsLines()
        Dim recorder As New Recorder()

        recorder.Pool.Debug(New Log.Message("hidden"))
        recorder.Pool.Information(New Log.Message("Report printed").Append("printer", "P1").Append(TimeSpan.FromSeconds(2)))
        recorder.Pool.Alert(New Log.Message("Store not configured."))
        recorder.Pool.Error(New Log.Message("name", "value"), New InvalidOperationException("broken"))

        Assert.Equal({"Trace|Report printed" & vbLf & "printer: P1" & vbLf & "elapsed: 00:00:02",
                      "Warning|Store not configured.",
                      "Error|name: value" & vbLf & "exception: broken"}, recorder.Messages)
    End Sub

    <Fact>
    Public Sub HandlerLogsAFailingStatementAndThrowsOnlyWithRaiseError()
        Dim db As New TestDatabase("Concept")
        Dim recorder As New Recorder()
        Dim handler As New Lorvidor.Database.SqlClient.Handler(recorder.Pool, New Lorvidor.Core.Settings.Objects.SqlClient.Connection(db.ConnectionString))

        Using connection As New SqlConnection(db.ConnectionString)
            Assert.Null(handler.FillDataTable(New SqlCommand("SELECT * FROM MISSING", connection)))
            Assert.Equal(0, handler.ExecuteNonQuery(New SqlCommand("DELETE FROM MISSING", connection)))
            handler.RaiseError = True
            Assert.Throws(Of SqlException)(Sub() handler.ExecuteReader(New SqlCommand("SELECT * FROM MISSING", connection)))
        End Using

        Assert.Equal(3, recorder.Messages.Count)
        Assert.All(recorder.Messages, Sub(message) Assert.StartsWith("Error|Error executing SQL command" & vbLf & "command: ", message))
    End Sub

    <Fact>
    Public Sub BuildersPassValuesAsParametersAndPutTheFirmInTableNames()
        Dim db As New TestDatabase("Concept", "B02")
        Dim handler As New Lorvidor.Database.SqlClient.Handler(New Recorder().Pool, New Lorvidor.Core.Settings.Objects.SqlClient.Connection(db.ConnectionString))

        Dim insert As New Lorvidor.Concept.Database.SqlBuilder.Insert("A01_UBI_MAG", handler, "B02", "A01", "_")
        insert.Columns.Add("CDUBI", "O'Brien 1")
        insert.Columns.Add("UBAUT", True)
        Assert.Equal(1, insert.Execute())

        Dim update As New Lorvidor.Concept.Database.SqlBuilder.Update("A01_UBI_MAG", handler, "B02", "A01", "_")
        update.Columns.Add("UBDES", "first row")
        Assert.Equal(1, update.Execute("WHERE UBAUT = {0}", 1))

        Dim query As New Lorvidor.Concept.Database.SqlBuilder.Query(handler)
        query.Sql.Append("SELECT UBDES FROM A01_UBI_MAG WHERE CDUBI = @CDUBI")
        query.Parameters.Add("@CDUBI", "O'Brien 1")
        Assert.Equal("first row", query.ExecuteScalar("B02"))

        Dim material As New Lorvidor.Concept.Database.SqlBuilder.Query(handler)
        material.Sql.Append("SELECT COUNT(*) FROM TAB_MAT")
        Assert.Equal(0, material.Execute("").Rows(0)(0))
        Assert.Equal("SELECT * FROM A01_ART_ICO", Lorvidor.Concept.Database.Helper.ReplaceFirm("SELECT * FROM A01_ART_ICO", "", "A01"))
    End Sub

    <Fact>
    Public Sub SaveConfigInsertsTheRowThenUpdatesIt()
        Dim db As New TestDatabase("Concept")
        Dim handler As New Lorvidor.Database.SqlClient.Handler(New Recorder().Pool, New Lorvidor.Core.Settings.Objects.SqlClient.Connection(db.ConnectionString))
        Dim helper As New Lorvidor.Concept.Helper(handler)

        helper.SaveConfig("MACHINELINK_LASTSYNC_M1", "A01", "first", "Stopa")
        helper.SaveConfig("MACHINELINK_LASTSYNC_M1", "A01", "second", "Lantek")
        helper.SaveConfig("MACHINELINK_LASTSYNC_M1", "B02", "other firm", "Lantek")

        Dim rows = db.Execute("SELECT CFUSR, CFVAL, USINS, USMDF FROM SYS_CFG WHERE KEYCF = 'MACHINELINK_LASTSYNC_M1' ORDER BY CFUSR")
        Assert.Equal(2, rows.Rows.Count)
        Assert.Equal({"A01", "second", "Stopa", "Lantek"}, rows.Rows(0).ItemArray)
        Assert.Equal("other firm", rows.Rows(1)("CFVAL"))
    End Sub

    <Fact>
    Public Sub FileCopyGivesUpAfterItsRetries()
        Dim recorder As New Recorder()
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        File.WriteAllText(Path.Combine(folder, "stock.xml"), "<PPSExport />")

        Assert.True(Lorvidor.Core.IO.File.Copy(recorder.Pool, Path.Combine(folder, "stock.xml"), Path.Combine(folder, "copy.xml"), 2))
        Assert.False(Lorvidor.Core.IO.File.Copy(recorder.Pool, Path.Combine(folder, "missing.xml"), Path.Combine(folder, "copy2.xml"), 2))

        Assert.Equal("<PPSExport />", File.ReadAllText(Path.Combine(folder, "copy.xml")))
        Assert.False(File.Exists(Path.Combine(folder, "copy2.xml")))
        Assert.Single(recorder.Messages)
        Assert.Contains("tries: 2", recorder.Messages(0))
    End Sub
End Class
