' Prints report layout files from a tray-resident form, either from pending rows of a database
' queue table or from a single report named on the command line. Load parses the command-line
' switches into fields, then builds a log pool that writes to the event log and to this form's
' list. Shown hides or shows the form, awaits PrintReports, then may dispose the form.
' PrintReports reads pending rows, hands each to PrintReport and marks printed rows, repeating
' every interval when one is set. Any error or exception logged through FormLog sets _onError,
' which keeps the form visible and stops later printing and the final dispose.
Imports System.Threading
Imports System.Drawing.Printing
Imports Lorvidor.Core.Diagnostics
Imports Lorvidor.Database.SqlClient

Public Class Main

    ''' <summary>
    ''' Declared WithEvents so that Log_NewMessage receives every message that this log in the pool
    ''' accepts.
    ''' </summary>
    Private WithEvents FormLog As Log.WithEventsLog
    Private Log As Log.Pool
    Private _logLevel As Log.Levels
    Private _connectionString As String
    Private _reportPath As String
    Private _reportsId As String
    Private _printQueue As Boolean
    ''' <summary>
    ''' Wait between polling passes, in milliseconds; zero, the default, means a single pass.
    ''' </summary>
    Private Shared _interval As Integer = 0
    Private _quit As Boolean
    Private _report As String
    Private _firm As String
    Private _printer As String
    Private _params As String
    Private _terminal As Integer
    ''' <summary>
    ''' System default printer read at Load; it is the fallback whenever a report names no printer.
    ''' </summary>
    Private _defaultPrinter As String
    ''' <summary>
    ''' Set by Log_NewMessage on the first error or exception; no shown code resets it.
    ''' </summary>
    Private _onError As Boolean

    Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

        _logLevel = Core.Diagnostics.Log.Levels.Information
        _connectionString = String.Empty
        _reportPath = String.Empty
        _reportsId = String.Empty
        _printQueue = False
        _quit = False
        _report = String.Empty
        _firm = String.Empty
        _printer = String.Empty
        _params = String.Empty
        _terminal = 0
        _defaultPrinter = ""
        _onError = False

    End Sub

    Private Sub Main_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        NotifyIcon.ContextMenu = NotifyIconMenu

        ' The parsed arguments are looked up by switch text with its leading dashes, so each Case
        ' below must match the switch exactly as typed.
        Dim args = Lorvidor.Core.Environment.CommandLine.Split(Environment.CommandLine, "-"c)
        For Each key In args.Keys
            Select Case key
                Case "-c"
                    _connectionString = args(key)
                Case "-d", "--directory"
                    _reportPath = args(key)
                Case "-id", "--reportsid"
                    _reportsId = args(key)
                Case "--printqueue"
                    _printQueue = True
                Case "-q", "--quit"
                    _quit = True
                Case "--report"
                    _report = args(key)
                Case "--firm"
                    _firm = args(key)
                Case "--printer"
                    _printer = args(key)
                Case "--params"
                    _params = args(key)
                Case "--terminal"
                    ' A terminal that is not a number is ignored and stays 0, which later skips
                    ' the terminal-specific layout lookups.
                    Try
                        _terminal = Convert.ToInt32(args(key))
                    Catch ex As Exception

                    End Try
                Case "--log"
                    _logLevel = CInt(args(key))
                Case "--interval"
                    ' Seconds are turned into milliseconds, e.g. --interval 30 gives 30000.
                    _interval = Convert.ToInt32(args(key)) * 1000
                Case Else
                    ' Thrown before the log pool exists, so an unknown switch is not written to
                    ' either log.
                    Throw New ArgumentException("Unknown command line argument", key)
            End Select
        Next

        ' The logs are built only after parsing so that a --log level applies to them.
        FormLog = New Log.WithEventsLog(_logLevel)
        Dim eventLog = New Log.EventLog("Lorvidor Concept PrintReport", _logLevel)
        Log = New Log.Pool({eventLog, FormLog})

        Log.Debug(New Log.Message("report path", _reportPath))
        Log.Debug(New Log.Message("reports id", _reportsId))
        Log.Debug(New Log.Message("print queue", _printQueue.ToString()))
        Log.Debug(New Log.Message("report", _report))
        Log.Debug(New Log.Message("firm", _firm))
        Log.Debug(New Log.Message("printer", _printer))
        Log.Debug(New Log.Message("params", _params))
        Log.Debug(New Log.Message("terminal", _terminal.ToString()))
        Log.Debug(New Log.Message("interval", _interval.ToString()))

        ' Validation errors are caught and logged rather than thrown; logging one sets _onError,
        ' so nothing prints and the form stays open.
        Try
            If _connectionString.Length = 0 Then
                Throw New ArgumentException("No connection string specified", "-c")
            End If
            If _reportPath.Length = 0 Then
                Throw New ArgumentException("No directory specified", "-d")
            End If
            ' Printing needs ids, or queue mode, or both a report and a firm.
            If _reportsId.Length = 0 And Not _printQueue And (_report.Length = 0 Or _firm.Length = 0) Then
                Throw New ArgumentException("No report to print specified", "-id")
            End If
        Catch ex As ArgumentException
            Log.[Error](New Log.Message("Argument exception!"), ex)
        End Try

        Try
            ' A new PrinterSettings reports the system default printer name.
            Dim pSet As New PrinterSettings()
            _defaultPrinter = pSet.PrinterName

        Catch ex As Exception
            Log.[Error](New Log.Message("Error reading default printer name!"), ex)
        End Try


    End Sub

    Private Sub Main_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Minimizing sends the form back to the tray unless an error is showing.
        If Me.WindowState = FormWindowState.Minimized And Not _onError Then
            HideForm(True)
        End If
    End Sub

    Private Async Sub Main_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Mono raises Shown again when ShowForm runs inside this handler. The work below runs
        ' once, as on .NET, which raises Shown once.
        RemoveHandler Me.Shown, AddressOf Main_Shown
        If Not _onError Then
            HideForm()
        Else
            ShowForm()
        End If

        ' This runs on the UI thread. In polling mode the await ends only after an exception, so
        ' DisposeForm is reached otherwise only after a single pass.
        Await PrintReports()

        ' Whether the form is disposed depends on _quit, _onError and the log level.
        DisposeForm()

    End Sub

    Private Sub MainNotifyIcon_DoubleClick(sender As Object, e As EventArgs) Handles NotifyIcon.DoubleClick
        ShowForm()
    End Sub

    Private Sub NotifyIconMenuOpenItem_Click(sender As Object, e As EventArgs) Handles NotifyIconMenuOpenItem.Click
        ShowForm()
    End Sub

    Private Sub NotifyIconMenuExitItem_Click(sender As Object, e As EventArgs) Handles NotifyIconMenuExitItem.Click
        Me.Dispose()
    End Sub

    Private Sub LogList_Resize(sender As Object, e As EventArgs) Handles LogList.Resize
        Try
            ' Keeps the message column filling the list less 32 pixels; errors thrown during early
            ' layout are ignored.
            LogListMessageCol.Width = LogList.Width - 32
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Log_NewMessage(message As String, type As Log.Types, level As Log.Levels) Handles FormLog.NewMessage
        ' Errors and exceptions raise the form so the user sees them.
        If type = Core.Diagnostics.Log.Types.[Error] Or type = Core.Diagnostics.Log.Types.Exception Then
            _onError = True
            ShowForm()
        End If
        ' Inserting at rising indexes from 0 puts the newest message on top with its own lines in
        ' order; e.g. "a\nb" lands as rows 0 and 1 above older entries. Empty lines are skipped
        ' and do not advance the index.
        Dim row_index As Integer = 0
        For Each text As String In message.Split(ControlChars.Lf)
            If text.Length > 0 Then
                Dim item = LogList.Items.Insert(row_index, text)
                ' Only the first line of a message gets an icon: 2 for errors, 1 for exceptions
                ' and warnings, 0 otherwise.
                If row_index = 0 Then
                    Select Case type
                        Case Core.Diagnostics.Log.Types.[Error]
                            item.StateImageIndex = 2
                        Case Core.Diagnostics.Log.Types.Exception, Core.Diagnostics.Log.Types.Warning
                            item.StateImageIndex = 1
                        Case Else
                            item.StateImageIndex = 0
                    End Select
                End If
                row_index += 1
            End If
        Next
    End Sub


    Private Sub ShowForm(Optional forceMinimized As Boolean = False)
        Me.ShowInTaskbar = True
        Me.Show()
        Me.WindowState = If(forceMinimized, FormWindowState.Minimized, FormWindowState.Normal)
        ' DoEvents lets the form repaint before the long work that follows on the UI thread.
        Application.DoEvents()
    End Sub

    Private Sub HideForm(Optional forceMinimized As Boolean = False)
        ' At Information or lower the form goes to the tray; higher levels keep it on screen,
        ' minimized when forceMinimized is set.
        If _logLevel <= Core.Diagnostics.Log.Levels.Information Then
            Me.Hide()
            Me.WindowState = FormWindowState.Minimized
        Else
            ShowForm(forceMinimized)
        End If
        Application.DoEvents()
    End Sub

    Private Sub DisposeForm()

        ' The form closes when --quit was given, or when no error occurred and the log level is at
        ' most Information; otherwise it stays open so the log can be read.
        If _quit Or (Not _onError And _logLevel <= Core.Diagnostics.Log.Levels.Information) Then
            Me.Dispose()
        End If

    End Sub

    Private Async Function PrintReports() As Task
        ' Skips all printing when an argument error was already logged.
        If Not _onError Then
            Dim [loop] As Boolean
            Try
                Dim connection As New Core.Settings.Objects.SqlClient.Connection(_connectionString)
                Dim dbHandler As New Database.SqlClient.Handler(Log, connection) With {.RaiseError = True}
                ' With a positive interval the queue is polled until an exception ends the loop
                ' or the form is closed. The wait leaves the form and the tray menu answering.
                [loop] = _interval > 0

                Do
                    ' Queue mode has priority; the single report from --report and --firm is used
                    ' only without ids or --printqueue.
                    If _reportsId.Length > 0 OrElse _printQueue Then
                        Dim query As New Database.SqlClient.SqlBuilder.Query(dbHandler)
                        query.Sql.AppendLine("SELECT * FROM TMP_PRT_REP")
                        query.Sql.AppendLine("WHERE PRSTA = @status")
                        ' One parameter per comma-separated id, e.g. "5,7" gives IN (@id0,@id1).
                        If _reportsId.Length > 0 Then
                            query.Sql.AppendLine("AND RECORD_ID IN (")
                            For param_index = 0 To _reportsId.Split(","c).Count - 1
                                query.Sql.Append(If(param_index > 0, ",", ""))
                                query.Sql.AppendFormat("@id{0}", param_index.ToString)
                            Next
                            query.Sql.AppendLine(")")

                        End If
                        ' Status 0 selects rows not yet marked printed; a successful print sets it
                        ' to 1.
                        query.Parameters.Add("@status", 0)
                        For param_index = 0 To _reportsId.Split(","c).Count - 1
                            query.Parameters.Add(String.Format("@id{0}", param_index), _reportsId.Split(","c)(param_index))
                        Next
                        Dim dt As DataTable = query.Execute
                        Log.Debug(New Log.Message("Searching reports to print").Append("toPrint", dt.Rows.Count.ToString))
                        For Each dr As DataRow In dt.Rows

                            ' Columns map to report, firm, printer, params, terminal and id, with
                            ' "" and 0 passed as fallbacks for printer, params and terminal.
                            If Me.PrintReport(dr("PRREP").ToString(), dr("PRAZI").ToString(), dr.Cast(Of String)("PRPRT", ""), dr.Cast(Of String)("PRPAR", ""), dr.Cast(Of Integer)("IDTER", 0), Convert.ToInt64(dr("RECORD_ID"))) Then
                                Dim update As New Database.SqlClient.SqlBuilder.Update("TMP_PRT_REP", dbHandler)
                                update.Columns.Add("PRSTA", 1)
                                ' Only successfully printed rows are marked, so failed rows stay
                                ' pending for the next pass or run.
                                update.Execute("WHERE RECORD_ID = {0}", dr("RECORD_ID"))
                            End If
                        Next
                    ElseIf _report.Length > 0 And _firm.Length > 0 Then
                        Log.Debug(New Log.Message("Printing single report").Append("report", _report))
                        ' The result is ignored; a single report leaves nothing to mark.
                        Me.PrintReport(_report, _firm, _printer, _params, _terminal)
                    End If
                    If [loop] Then
                        ' Awaiting the delay leaves the form and the tray menu answering between
                        ' passes.
                        Await Task.Delay(_interval)
                    End If
                Loop While [loop]
            Catch ex As Exception
                ' Any exception here ends the polling loop as well as the current pass.
                Log.[Error](New Log.Message("Errors finding reports to print!"), ex)

            End Try
        End If
    End Function

    ''' <summary>
    ''' Finds the layout file for a report, sets its printer and parameters, and prints it
    ''' without a dialog. Returns False when no layout file is found, the report is not
    ''' printed or an unexpected error occurs.
    ''' </summary>
    Public Function PrintReport(report As String, firm As String, printer As String, params As String, terminal As Long, Optional id As Long = 0) As Boolean
        ' Starts empty so the first lookup below runs.
        Dim reportFile As String = ""
        Try

            Log.Debug(New Log.Message("Printing report").Append("report", report).Append("firm", firm).Append("printer", printer).Append("params", params).Append("terminal", terminal.ToString()).Append("id", id.ToString()))
            ' A ".rep" extension in any case is dropped along with any directory, e.g. "INV.REP"
            ' becomes "INV".
            If System.IO.Path.GetExtension(report).ToLower() = ".rep" Then report = System.IO.Path.GetFileNameWithoutExtension(report)

            ' Lookups run from most to least specific and the first existing file wins; terminal
            ' 12, firm "A", report "INV" try "000012_A_INV.rep", "000012_INV.rep", "A_INV.rep",
            ' then "INV.rep". With terminal 0 only the last two are tried.
            If reportFile.Length = 0 And terminal > 0 Then
                reportFile = IO.Path.Combine(_reportPath, String.Format("{0}_{1}_{2}.rep", terminal.ToString("000000"), firm, report))
                If Not IO.File.Exists(reportFile) Then
                    reportFile = ""
                End If
            End If

            If reportFile.Length = 0 And terminal > 0 Then
                reportFile = System.IO.Path.Combine(_reportPath, String.Format("{0}_{1}.rep", terminal.ToString("000000"), report))
                If Not IO.File.Exists(reportFile) Then
                    reportFile = ""
                End If
            End If

            If reportFile.Length = 0 Then
                reportFile = System.IO.Path.Combine(_reportPath, String.Format("{0}_{1}.rep", firm, report))
                If Not IO.File.Exists(reportFile) Then
                    reportFile = ""
                End If
            End If

            If reportFile.Length = 0 Then
                reportFile = System.IO.Path.Combine(_reportPath, String.Format("{0}.rep", report))
                If Not IO.File.Exists(reportFile) Then
                    reportFile = ""
                End If
            End If

            If reportFile.Length = 0 Then
                Log.Warning(New Log.Message("Unable to find report file").Append("report", report).Append("firm", firm).Append("terminal", terminal.ToString()).Append("id", id.ToString()))
                ' A missing layout is logged as a warning, not an error, so it does not set
                ' _onError or raise the form.
                Return False
            End If

            Dim report_done As Boolean = False
            Using rep_mgr As New ReportManager()
                rep_mgr.ReportControl.filename = reportFile
                ' The default printer is set first and then replaced by an explicit printer when
                ' one is given.
                rep_mgr.ReportControl.DefaultPrinter = Me._defaultPrinter

                If printer.Length > 0 Then rep_mgr.ReportControl.DefaultPrinter = printer

                rep_mgr.ReportControl.ShowProgress = False
                rep_mgr.ReportControl.ShowPrintDialog = False

                If params.Length > 0 Then
                    ' Parameters come as "name;value|name;value"; entries without exactly one
                    ' semicolon are skipped, and values the report rejects are ignored.
                    For Each param As String In params.Split("|"c)
                        Dim prm As String() = param.Split(";"c)
                        If prm.Length = 2 Then
                            Try
                                rep_mgr.ReportControl.SetParamValue(prm(0), prm(1))
                            Catch ex As Exception

                            End Try
                        End If
                    Next
                End If

                Try
                    ' A print exception is logged and leaves report_done False, so the queue row
                    ' stays pending.
                    report_done = rep_mgr.ReportControl.Execute
                Catch ex As Exception
                    Log.[Error](New Log.Message("Error printing report!").Append("report file", IO.Path.GetFileName(reportFile)).Append("report", report).Append("firm", firm).Append("printer", If(printer.Length > 0, printer, Me._defaultPrinter)).Append("params", params).Append("terminal", terminal.ToString()).Append("id", id.ToString()), ex)
                End Try
                If report_done Then
                    Log.Information(New Log.Message("Report printed").Append("report file", IO.Path.GetFileName(reportFile)).Append("printer", If(printer.Length > 0, printer, Me._defaultPrinter)))
                End If

                ' Puts the default printer back before the manager is disposed.
                rep_mgr.ReportControl.DefaultPrinter = Me._defaultPrinter

            End Using

            Return report_done

        Catch ex As Exception
            ' Any other failure, such as a path or file check error, is logged and reported as not
            ' printed.
            Log.[Error](New Log.Message("Error on PrintReport!").Append("report", report).Append("firm", firm).Append("printer", printer).Append("params", params).Append("terminal", terminal.ToString()).Append("id", id.ToString()), ex)

            Return False

        End Try

    End Function

End Class
