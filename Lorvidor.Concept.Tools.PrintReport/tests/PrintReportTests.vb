Imports System.IO
Imports Xunit

''' <summary>
''' Runs PrintReport as its users do, under Mono on the test's X display, against the SQL Server
''' stand-in; the report control stand-in writes a line for each report it prints.
''' </summary>
Public Class PrintReportTests
    Private ReadOnly _db As New TestDatabase("Concept")
    Private ReadOnly _layouts As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
    Private ReadOnly _events As String = Path.Combine(_layouts, "events")

    Public Sub New()
        For Each layout In {"000042_01_INV.rep", "000007_INV.rep", "02_INV.rep", "INV.rep"}
            File.WriteAllText(Path.Combine(_layouts, layout), "layout")
        Next
    End Sub

    Private Function Start(args As String) As (Process As Process, Printed As List(Of String))
        Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LorvidorConceptToolsPrintReport.exe")
        Dim info As New ProcessStartInfo("mono", $"""{exe}"" {args}") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        info.EnvironmentVariables("MONO_EVENTLOG_TYPE") = "local:" & _events
        Dim printed As New List(Of String)
        Dim process As New Process With {.StartInfo = info}
        AddHandler process.OutputDataReceived, Sub(sender, e)
                                                   If e.Data IsNot Nothing Then SyncLock printed : printed.Add(e.Data.Replace(_layouts & Path.DirectorySeparatorChar, "")) : End SyncLock
                                               End Sub
        process.Start()
        process.BeginOutputReadLine()
        Return (process, printed)
    End Function

    Private Function Run(args As String) As List(Of String)
        Dim started = Start(args)
        Assert.True(started.Process.WaitForExit(30000), "PrintReport did not close")
        started.Process.WaitForExit()
        Return started.Printed
    End Function

    Private ReadOnly Property Connection As String
        Get
            Return $"-c ""{_db.ConnectionString}"" -d ""{_layouts}"""
        End Get
    End Property

    Private Function EventLog(entryType As Integer) As String
        If Not Directory.Exists(_events) Then Return ""
        Return String.Join(vbLf, Directory.GetFiles(_events, "*.log", SearchOption.AllDirectories).Select(AddressOf File.ReadAllText).
                                      Where(Function(entry) entry.Contains("EntryType: " & entryType)))
    End Function

    Private Function Queue(report As String, firm As String, printer As String, params As String, terminal As Integer, Optional status As Integer = 0) As Integer
        _db.Execute("INSERT INTO TMP_PRT_REP (PRREP, PRAZI, PRPRT, PRPAR, IDTER, PRSTA) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)", report, firm, printer, params, terminal, status)
        Return _db.Execute("SELECT MAX(RECORD_ID) FROM TMP_PRT_REP").Rows(0)(0)
    End Function

    Private Function Status(id As Integer) As Integer
        Return _db.Execute("SELECT PRSTA FROM TMP_PRT_REP WHERE RECORD_ID = @p0", id).Rows(0)(0)
    End Function

    Private Declare Function XOpenDisplay Lib "libX11.so.6" (name As IntPtr) As IntPtr
    Private Declare Function XDefaultRootWindow Lib "libX11.so.6" (display As IntPtr) As IntPtr
    Private Declare Function XQueryTree Lib "libX11.so.6" (display As IntPtr, window As IntPtr, ByRef root As IntPtr, ByRef parent As IntPtr, ByRef children As IntPtr, ByRef count As Integer) As Integer
    Private Declare Function XFetchName Lib "libX11.so.6" (display As IntPtr, window As IntPtr, ByRef name As IntPtr) As Integer
    Private Declare Function XInternAtom Lib "libX11.so.6" (display As IntPtr, name As String, onlyIfExists As Boolean) As IntPtr
    Private Declare Function XSendEvent Lib "libX11.so.6" (display As IntPtr, window As IntPtr, propagate As Boolean, mask As IntPtr, xEvent As Long()) As Integer
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (display As IntPtr) As Integer

    ''' <summary>
    ''' Closes the windows with the title given as a window manager does: a WM_DELETE_WINDOW message.
    ''' </summary>
    Private Shared Sub CloseWindow(title As String)
        Dim display = XOpenDisplay(IntPtr.Zero), root, parent, children, name As IntPtr, count As Integer
        XQueryTree(display, XDefaultRootWindow(display), root, parent, children, count)
        For index = 0 To count - 1
            Dim window = Runtime.InteropServices.Marshal.ReadIntPtr(children, index * IntPtr.Size)
            If XFetchName(display, window, name) <> 0 AndAlso Runtime.InteropServices.Marshal.PtrToStringAnsi(name) = title Then
                ' A ClientMessage (33) of format 32: WM_PROTOCOLS naming WM_DELETE_WINDOW.
                Dim message(23) As Long
                message(0) = 33 : message(4) = window.ToInt64() : message(6) = 32
                message(5) = XInternAtom(display, "WM_PROTOCOLS", False).ToInt64()
                message(7) = XInternAtom(display, "WM_DELETE_WINDOW", False).ToInt64()
                XSendEvent(display, window, False, IntPtr.Zero, message)
            End If
        Next
        XCloseDisplay(display)
    End Sub

    <Fact>
    Public Sub PrintsTheReportNamedOnTheCommandLineAndCloses()
        Dim printed = Run($"{Connection} --report INV.rep --firm 01 --terminal 42 --printer P1 --params ""CUST;42|TYPE;A|broken""")

        Assert.Equal({"Printed 000042_01_INV.rep on printer 'P1' with parameters CUST=42, TYPE=A"}, printed)
    End Sub

    <Fact>
    Public Sub PrintsEachPendingRowOfTheQueueWithItsOwnLayoutAndMarksItDone()
        Dim terminalFirm = Queue("INV", "01", "P2", "A;1", 42)
        Dim terminalOnly = Queue("INV", "01", "", "", 7)
        Dim firmOnly = Queue("INV.rep", "02", "", "", 0)
        Dim reportOnly = Queue("INV", "03", "", "", 42)
        Dim missing = Queue("MISSING", "01", "", "", 0)
        Dim done = Queue("INV", "01", "", "", 42, 1)

        Dim printed = Run($"{Connection} --printqueue")

        Assert.Equal({"Printed 000042_01_INV.rep on printer 'P2' with parameters A=1",
                      "Printed 000007_INV.rep on printer '' with parameters ",
                      "Printed 02_INV.rep on printer '' with parameters ",
                      "Printed INV.rep on printer '' with parameters "}, printed)
        Assert.Equal({1, 1, 1, 1, 0, 1}, {terminalFirm, terminalOnly, firmOnly, reportOnly, missing, done}.Select(AddressOf Status))
        Assert.Contains("Unable to find report file" & vbLf & "report: MISSING", EventLog(2))
    End Sub

    <Fact>
    Public Sub PrintsOnlyTheQueuedRowsGivenById()
        Dim first = Queue("INV", "02", "", "", 0)
        Dim second = Queue("INV", "02", "", "", 0)
        Dim third = Queue("INV", "02", "", "", 0)

        Dim printed = Run($"{Connection} -id {first},{third}")

        Assert.Equal(2, printed.Count)
        Assert.Equal({1, 0, 1}, {first, second, third}.Select(AddressOf Status))
    End Sub

    <Fact>
    Public Sub ReadsTheQueueAgainEveryInterval()
        Dim first = Queue("INV", "02", "", "", 0)
        Dim started = Start($"{Connection} --printqueue --interval 1 --log 4")
        Try
            Dim later As Integer = 0
            For wait = 1 To 100
                If later = 0 AndAlso Status(first) = 1 Then later = Queue("INV", "01", "", "", 7)
                If later > 0 AndAlso Status(later) = 1 Then Exit For
                Threading.Thread.Sleep(200)
            Next
            Assert.NotEqual(0, later)
            Assert.Equal(1, Status(later))
            Assert.False(started.Process.HasExited)

            CloseWindow("Lorvidor Concept PrintReport")
            Assert.True(started.Process.WaitForExit(10000), "PrintReport did not close while it waited")
        Finally
            If Not started.Process.HasExited Then started.Process.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub AQueuedRowWhoseLayoutCannotBeOpenedStaysPending()
        Process.Start("ln", $"-s ""{Path.Combine(_layouts, "gone.rep")}"" ""{Path.Combine(_layouts, "LOST.rep")}""").WaitForExit()
        Dim lost = Queue("LOST", "01", "", "", 0)

        Assert.Empty(Run($"{Connection} --printqueue --log 4 -q"))

        Assert.Equal(0, Status(lost))
        Assert.Contains("Error printing report!" & vbLf & "report file: LOST.rep", EventLog(1))
    End Sub

    <Fact>
    Public Sub ArgumentErrorsAreLoggedAndNothingIsPrinted()
        Queue("INV", "01", "", "", 42)

        Assert.Empty(Run($"-d ""{_layouts}"" --printqueue -q"))
        Assert.Empty(Run($"-c ""{_db.ConnectionString}"" --printqueue -q"))
        Assert.Empty(Run($"{Connection} --report INV -q"))

        Dim errors = EventLog(1)
        Assert.Contains("Argument exception!" & vbLf & "exception: No connection string specified", errors)
        Assert.Contains("Argument exception!" & vbLf & "exception: No directory specified", errors)
        Assert.Contains("Argument exception!" & vbLf & "exception: No report to print specified", errors)
    End Sub

    <Fact>
    Public Sub QuitClosesAfterAnErrorInTheFirstPass()
        Assert.Empty(Run($"-c ""Server=127.0.0.1,1;Database=Concept;User ID=sa;Password=any;Connect Timeout=2"" -d ""{_layouts}"" --printqueue -q"))

        Assert.Contains("Errors finding reports to print!", EventLog(1))
    End Sub

    <Fact>
    Public Sub TheWindowStaysOpenOnAnErrorAndAboveInformation()
        Dim onError = Start($"-d ""{_layouts}"" --report INV --firm 01")
        Dim verbose = Start($"{Connection} --report INV --firm 02 --log 4")
        Try
            For wait = 1 To 100
                If verbose.Printed.Count > 0 AndAlso EventLog(1).Length > 0 Then Exit For
                Threading.Thread.Sleep(200)
            Next
            Threading.Thread.Sleep(2000)

            Assert.False(onError.Process.HasExited)
            Assert.False(verbose.Process.HasExited)
            Assert.Equal({"Printed 02_INV.rep on printer '' with parameters "}, verbose.Printed)
        Finally
            onError.Process.Kill()
            verbose.Process.Kill()
        End Try
    End Sub
End Class
