' Copies stock held in an external Lantek SQL Server database into local article, sheet-format and
' location records. The constructor scans configuration indices 1 to 99, stops at the first index
' with no AZI, and records in _configurationCheck whether each index has AZI, MAC and MAG. Execute
' walks the same indices in order. For each valid index it runs ReadFromAutomatedWarehouse when
' READ is enabled, then saves a last-sync timestamp. The read queries stock rows joined to product
' dimensions and can first clear local data. For each row it makes sure the material, article,
' sheet format and location exist before writing the location detail.
Imports System.Data.SqlClient
Imports System.Text
Imports Lorvidor.Core.Diagnostics.Log

Namespace Warehouses
    Public Class Lantek
        Inherits Warehouse

#Region "Constants"
        Private Const WarehouseName As String = "Lantek"
#End Region

#Region "Variables"
        ''' <summary>
        ''' Keys run from 1 without gaps because the constructor stops at the first unconfigured
        ''' index. Execute depends on this, since it also stops at the first missing key.
        ''' </summary>
        Private ReadOnly _configurationCheck As Dictionary(Of Integer, Boolean)
#End Region

#Region "Constructors"
        Public Sub New(name As String)
            MyBase.New(name)

            _configurationCheck = New Dictionary(Of Integer, Boolean)

            ' A gap hides the indices after it. With indices 1, 2 and 4 configured and 3 empty,
            ' only 1 and 2 are recorded.
            For idx As Integer = 1 To 99
                If Me(idx, "AZI", String.Empty).Length > 0 Then
                    'Display warehouse configuration
                    Log.Information(
                        New Message(String.Format("{0} Warehouse Plugin Configuration", WarehouseName)).
                        Append("warehouse plugin prefix", PluginPrefix).
                        Append("configuration index", idx.ToString("00")).
                        Append("firm (AZI)", Me(idx, "AZI", String.Empty)).
                        Append("machine (MAC)", Me(idx, "MAC", String.Empty)).
                        Append("store (MAG)", Me(idx, "MAG", String.Empty)).
                        Append("read enable (READ)", Me(idx, "READ", "0")).
                        Append("Lantek database server name (SERVERNAME)", Me(idx, "SERVERNAME", String.Empty)).
                        Append("Lantek database name (DATABASENAME)", Me(idx, "DATABASENAME", String.Empty)).
                        Append("Lantek user name (USERNAME)", Me(idx, "USERNAME", String.Empty)).
                        Append("Lantek use network credential (NETWORKCREDENTIAL)", Me(idx, "NETWORKCREDENTIAL", "0")))

                    'Check configuration
                    Dim configurationError As Boolean = False
                    If Me(idx, "AZI", String.Empty).Length = 0 Then
                        'Firm not configured
                        Log.Alert(New Message("Firm not configured.").Append("parameter", "AZI"))
                        configurationError = True
                    End If
                    ' Each missing parameter logs its own alert before the result is stored, so
                    ' all problems of one index are reported together.
                    If Me(idx, "MAC", String.Empty).Length = 0 Then
                        'Warehouse mahine not configured
                        Log.Alert(New Message("Warehouse machine not configured.").Append("parameter", "MAC"))
                        configurationError = True
                    End If
                    If Me(idx, "MAG", String.Empty).Length = 0 Then
                        'Store not configured
                        Log.Alert(New Message("Store not configured.").Append("parameter", "MAG"))
                        configurationError = True
                    End If

                    ' Invalid indices are stored as False, not left out, so Execute can report
                    ' them by index without ending its loop early.
                    If configurationError Then
                        _configurationCheck.Add(idx, False)
                    Else
                        _configurationCheck.Add(idx, True)
                    End If
                Else
                    Exit For
                End If
            Next

            'Check overall configuration
            Dim valid As Boolean = False
            ' The result is True if at least one index passed. An empty dictionary leaves it False
            ' and raises the alert.
            For Each kv As KeyValuePair(Of Integer, Boolean) In _configurationCheck
                valid = valid Or kv.Value
            Next

            If Not valid Then
                Log.Alert(
                New Message("No valid configuration found!").
                Append("warehouse", WarehouseName))
            End If
        End Sub
#End Region

#Region "Public methods"
        Public Overrides Sub Execute()
            Try
                For configurationIndex As Integer = 1 To 99
                    Dim execution As Boolean = False
                    ' The first missing key ends the walk. Missing at index 1 means nothing was
                    ' configured, and only that case is logged.
                    If Not _configurationCheck.TryGetValue(configurationIndex, execution) Then
                        If configurationIndex = 1 Then
                            Log.Alert(
                            New Message($"{WarehouseName} warehouse plugin execution is not allowed. No configurations found.").
                            Append("warehouse plugin prefix", PluginPrefix))
                        End If
                        Exit For
                    Else
                        ' An invalid index is logged and skipped, and the loop moves on to the
                        ' next index.
                        If Not execution Then
                            Log.Alert(
                            New Message($"{WarehouseName} warehouse plugin execution is not allowed for configuration issues.").
                            Append("warehouse plugin prefix", PluginPrefix).
                            Append("configuration index", configurationIndex.ToString("00")))
                        Else
                            Dim executed As Boolean = True

                            ' READ must be integer text. When it is "0", no read happens, executed
                            ' stays True, and the sync time is still saved.
                            If Convert.ToBoolean(Convert.ToInt32(Me(configurationIndex, "READ", "0"))) Then
                                executed = executed And ReadFromAutomatedWarehouse(configurationIndex)
                            End If

                            'Update last sync date time
                            Main.ConceptHelper.SaveConfig("MACHINELINK_LASTSYNC_" & Me(configurationIndex, "MAC", String.Empty),
                                                          Me(configurationIndex, "AZI", String.Empty),
                                                          DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss"),
                                                          Name)

                            ' executed is False only when the read returned False, and then no
                            ' success message is logged.
                            If executed Then
                                Log.Information(
                                New Message($"{WarehouseName} warehouse plugin executed.").
                                Append("configuration index", configurationIndex.ToString("00")))
                            End If
                        End If
                    End If
                Next

            Catch ex As Exception
                ' An exception at one index abandons all the indices after it.
                Log.Error(
                    New Message($"Error executing {WarehouseName} plugin"),
                    ex)
            End Try
        End Sub
#End Region

#Region "Methods"
        Private Function ReadFromAutomatedWarehouse(configurationIndex As Integer) As Boolean
            Try
                Dim aziRif As String = Me(configurationIndex, "AZI", String.Empty)
                Dim MagRif As String = Me(configurationIndex, "MAG", String.Empty)

                'Read from Database
                Dim dataTable As DataTable
                ' NETWORKCREDENTIAL "1" sets IntegratedSecurity. Otherwise USERNAME and PASSWORD
                ' are used for the login.
                Dim builder As New SqlConnectionStringBuilder With {
                .DataSource = Me(configurationIndex, "SERVERNAME", String.Empty),
                .IntegratedSecurity = Convert.ToBoolean(Convert.ToInt32(Me(configurationIndex, "NETWORKCREDENTIAL", "0"))),
                .InitialCatalog = Me(configurationIndex, "DATABASENAME", String.Empty),
                .UserID = Me(configurationIndex, "USERNAME", String.Empty),
                .Password = Me(configurationIndex, "PASSWORD", String.Empty)
            }
                Using sqlConnection As New SqlConnection(builder.ConnectionString)
                    ' A failed connection returns False before any clearing or writing, so local
                    ' records are left as they were.
                    Try
                        sqlConnection.Open()
                    Catch ex As Exception
                        Log.Error(New Message("Error on connecting to Lantek warehouse Database. Read from automated warehouse not executed.").
                                  Append("configuration index", configurationIndex.ToString("00")),
                                  ex)
                        Return False
                    End Try

                    Dim sqlCommandText = New StringBuilder().
                    AppendLine("SELECT WrhRef, LocRef, MAG.PrdRef, StockQ, MAG.CrtDate, MAG.LastDate,").
                    AppendLine("DIS_MatRef, DIS_Length, DIS_Width, DIS_Thickness").
                    AppendLine("FROM WWHH_IIVV_00000200 MAG").
                    AppendLine("INNER JOIN PPRR_PPRR_00000100 FMT ON FMT.PrdRef = MAG.PrdRef").
                    AppendLine("WHERE WrhRef = @WRHREF")

                    Using sqlCommand As New SqlCommand(sqlCommandText.ToString(), sqlConnection)
                        sqlCommand.Parameters.AddWithValue("@WRHREF", Me(configurationIndex, "WRHREF", String.Empty))
                        ' All rows are loaded into dataTable, and the connection closes at End
                        ' Using before any local records are written.
                        dataTable = Main.SqlHandler.FillDataTable(sqlCommand)
                    End Using

                End Using
                ' A Nothing table skips the clearing steps as well as the row loop, but the method
                ' still returns True.
                If Not dataTable Is Nothing Then

                    Dim prefix_ubi As String
                    ' Clearing runs before the rows are processed and runs even when the query
                    ' returns no rows. CLEARSAU and CLEARUBI are independent flags.
                    If Convert.ToBoolean(Convert.ToInt32(Me(configurationIndex, "CLEARSAU", "0"))) Then
                        'Clear SAU
                        ClearSAU(Me(configurationIndex, "AZI", String.Empty), Me(configurationIndex, "MAG", String.Empty), "M", True, Me(configurationIndex, "PREFIX_UBI", String.Empty))
                    End If
                    If Convert.ToBoolean(Convert.ToInt32(Me(configurationIndex, "CLEARUBI", "0"))) Then
                        'Clear UBI
                        ClearUbi(Me(configurationIndex, "AZI", String.Empty), Me(configurationIndex, "MAG", String.Empty), "M", True, Me(configurationIndex, "PREFIX_UBI", String.Empty))
                    End If

                    If dataTable.Rows.Count > 0 Then
                        For Each row As DataRow In dataTable.Rows

                            Dim cdart As String = row("PrdRef").ToString
                            ' Dimensions go through ToString and current-culture parsing. A NULL
                            ' column becomes empty text, which throws; the catch below then ends
                            ' the whole read with the remaining rows unprocessed.
                            Dim length As Double = Convert.ToDouble(row("DIS_Length").ToString)
                            Dim width As Double = Convert.ToDouble(row("DIS_Width").ToString)
                            Dim quota As Double = Convert.ToDouble(row("DIS_Thickness").ToString)

                            'Find and create sheet in materials and format
                            Dim mtrRif As String = String.Empty
                            Dim abbreviation As String = String.Empty
                            Dim weight As Double = 0.0

                            ' Length 3000 and width 1500 give "3000X1500". Fractional sizes use
                            ' the current culture's decimal separator.
                            Dim formato As String = length & "X" & width

                            ' mtrRif, abbreviation and weight are used only after this returns
                            ' True. An unknown DIS_MatRef gets the warning below and the row is
                            ' skipped.
                            If GetMaterialInfo(row("DIS_MatRef").ToString, mtrRif, abbreviation, weight) Then

                                ' Abbreviation "S235" with thickness 5 gives "LAMIERA S235 5 MM".
                                Dim description As String = $"LAMIERA {abbreviation} {quota} MM"

                                ' OrElse calls CreateArticleSheet only for an article that does
                                ' not exist yet. If creation fails, the row is skipped with no log
                                ' entry.
                                If ArticleExist(aziRif, cdart) OrElse
                                CreateArticleSheet(aziRif, cdart, description, mtrRif, quota, WarehouseName) Then

                                    Dim cdext As String = String.Empty
                                    Dim desFmt As String
                                    Dim peso As Double
                                    ' A format is created only when none is found for this article
                                    ' and formato.
                                    If Not GetSheetInfo(aziRif, cdext, cdart, formato, False) Then
                                        ' Length 3000, width 1500, thickness 5 and weight 7.85
                                        ' give 176625000 / 100000 = 1766.25.
                                        peso = (length * width * quota * weight) / 100000

                                        desFmt = String.Format("{0}-{1}x{2}x{3}", mtrRif, length.ToString(), width.ToString(), quota.ToString())
                                        ' If the format cannot be created, the row is dropped
                                        ' before any location is written.
                                        If Not CreateSheetFormat(aziRif, cdart, length, width, formato, abbreviation, peso, desFmt, WarehouseName, String.Empty) Then
                                            Continue For
                                        End If
                                    End If

                                    prefix_ubi = Me(configurationIndex, "PREFIX_UBI", String.Empty)
                                    ' PREFIX_UBI "L" with LocRef "A01" gives "LA01", which is
                                    ' passed as both the code and the description.
                                    Dim cdubi As String = prefix_ubi & row("LocRef").ToString

                                    If CreaterUbi(aziRif, MagRif, cdubi, cdubi, WarehouseName, True) Then
                                        ' StockQ is parsed as text, so a fractional value such as
                                        ' "2.5" throws and ends the read. Rows whose location
                                        ' cannot be created get no detail and no log entry.
                                        WriteDetUbi(aziRif, MagRif, cdubi, cdart, Convert.ToInt32(row("StockQ").ToString()), "M", formato)
                                    End If
                                End If
                            Else
                                Log.Warning(
                                        New Message("Mterial does not exist").
                                           Append("material", row("DIS_MatRef").ToString))
                            End If

                        Next
                    End If

                End If

                Log.Debug(
                    New Message("ReadFromAutomatedWarehouse executed"))

                ' True means the read finished without an exception, even if some rows were
                ' skipped above.
                Return True

            Catch ex As Exception
                Log.Error(
                    New Message($"{WarehouseName} warehouse plugin - Error on reading from automated warehouse"),
                ex)
                Return False
            End Try
        End Function
#End Region

    End Class
End Namespace
