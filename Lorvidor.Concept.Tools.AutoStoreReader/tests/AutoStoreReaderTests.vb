Imports System.IO
Imports Xunit

''' <summary>
''' Runs AutoStoreReader as its users do, under Mono in the Italian culture that its plugins parse
''' numbers and dates in, against the SQL Server stand-in; the rows and files are the result.
''' </summary>
Public Class AutoStoreReaderTests
    Private ReadOnly _db As New TestDatabase("Concept")
    Private ReadOnly _folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName

    Private Function Run(Optional db As TestDatabase = Nothing) As String
        Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LorvidorConceptToolsAutoStoreRea.exe")
        Dim info As New ProcessStartInfo("mono", $"""{exe}"" -c ""{If(db, _db).ConnectionString}"" --log 4") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        info.EnvironmentVariables("LANG") = "it_IT.UTF-8"
        Using process = Diagnostics.Process.Start(info)
            Dim output = process.StandardOutput.ReadToEnd()
            process.WaitForExit()
            Return output
        End Using
    End Function

    Private Sub Configure(plugin As String, slot As Integer, ParamArray settings() As String)
        For index = 0 To settings.Length - 1 Step 2
            _db.Execute("INSERT INTO SYS_CFG (KEYCF, CFUSR, CFVAL) VALUES (@p0, '', @p1)", $"AUTOSTOREREADER_{plugin}_{slot:00}_{settings(index)}", settings(index + 1))
        Next
    End Sub

    Private Sub Enable(plugin As String, Optional enabled As String = "1")
        _db.Execute("INSERT INTO SYS_CFG (KEYCF, CFUSR, CFVAL) VALUES (@p0, '', @p1)", "AUTOSTOREREADER_WAREHOUSE_" & plugin, enabled)
    End Sub

    Private Function LastSync(db As TestDatabase) As String()
        Return db.Execute("SELECT KEYCF || ' ' || CFUSR || ' ' || USINS FROM SYS_CFG WHERE KEYCF LIKE 'MACHINELINK%' ORDER BY KEYCF").
            Rows.Cast(Of DataRow).Select(Function(row) row(0).ToString()).ToArray()
    End Function

    Private Function Values(sql As String, Optional db As TestDatabase = Nothing) As Object()
        Return If(db, _db).Execute(sql).Rows.Cast(Of DataRow).SelectMany(Function(row) row.ItemArray).ToArray()
    End Function

    <Fact>
    Public Sub SchedulerRunsTheEnabledPluginsInTheOrderReadAndEachSavesItsLastSync()
        Enable("KARDEX")
        Enable("MGTITALIA", "0")
        Enable("UNKNOWN")
        Enable("MGTItalia")
        Configure("KARDEX", 1, "AZI", "A01", "MAC", "K1", "MAG", "01")
        _db.Execute("INSERT INTO SYS_CFG (KEYCF, CFUSR, CFVAL) VALUES ('AUTOSTOREREADERXKARDEX_02_AZI', '', 'A01')")
        Configure("MGTItalia", 1, "AZI", "B02", "MAC", "G1", "MAG", "02")

        Dim output = Run()

        Dim executed = output.Split({"Warehouse plugin executed" & vbLf & "warehouse: "}, StringSplitOptions.None).Skip(1).Select(Function(part) part.Split(ControlChars.Lf)(0))
        Assert.Equal({"KARDEX", "MGTItalia"}, executed)
        Assert.DoesNotContain("not configured", output)
        Assert.Equal({"MACHINELINK_LASTSYNC_G1 B02 MGTItalia", "MACHINELINK_LASTSYNC_K1 A01 KARDEX"}, LastSync(_db))
    End Sub

    <Fact>
    Public Sub StopaExportsTheSheetsChangedSinceTheLastWrite()
        Enable("STOPA")
        Configure("STOPA", 1, "AZI", "A01", "MAC", "S1", "MAG", "01", "WRITE", "1", "PATH_DEST", _folder, "LASTWRITE", "01/06/2024 00:00:00")
        _db.Execute("INSERT INTO TAB_MAT (CDMAT, MADES, MAPSP) VALUES ('M1', 'S235', 7.85)")
        _db.Execute("INSERT INTO A01_ART_ICO (CDART, ARDES, ARMAT, ARDMZ, ARLAM) VALUES ('NEW', 'Sheet', 'M1', 2.5, 1), ('OLD', 'Sheet', 'M1', 3, 1), ('PLATE', 'Plate', 'M1', 3, 0)")
        _db.Execute("INSERT INTO A01_ART_FMT (CDART, CDFMT, LMCOE, LMDMX, LMDMY, DTINS) VALUES ('NEW', '3000X1500', 'ID-NEW', 3000, 1500, '2024-06-02 08:00:00'), ('OLD', '2000X1000', 'ID-OLD', 2000, 1000, '2024-05-01 08:00:00'), ('PLATE', '2000X1000', 'ID-PLATE', 2000, 1000, '2024-06-02 08:00:00')")

        Run()

        Dim export = Assert.Single(Directory.GetFiles(_folder, "MastarDataImp_*.xml"))
        Dim sheet = Assert.Single(XDocument.Load(export).Root.Element("RawSheets").Elements("RawSheet"))
        Assert.Equal("ID-NEW", sheet.Attribute("IdentNo").Value)
        Assert.Equal({"Sheet 3000X1500", "M1", "7,85", "M1-2,5", "S235", "2,5", "3000", "1500"},
                     {"Description", "BasicMaterial", "SpecificWeight", "Material", "MaterialDescription", "MaterialThickness", "Length", "Width"}.Select(Function(name) sheet.Element(name).Value))
        Dim lastWrite = DateTime.ParseExact(Values("SELECT CFVAL FROM SYS_CFG WHERE KEYCF = 'AUTOSTOREREADER_STOPA_01_LASTWRITE'")(0).ToString(), "dd/MM/yyyy HH:mm:ss", Nothing)
        Assert.InRange(lastWrite, DateTime.Now.AddMinutes(-5), DateTime.Now)
        Assert.Equal({"MACHINELINK_LASTSYNC_S1 A01 STOPA"}, LastSync(_db))
    End Sub

    <Fact>
    Public Sub StopaBooksTheStockOfEachFileItReadsAndArchivesIt()
        Enable("STOPA")
        Configure("STOPA", 1, "AZI", "A01", "MAC", "S1", "MAG", "01", "READ", "1", "PATH_SRC", _folder, "FILE_FILTER", "*.xml", "CLEARSAU", "1")
        _db.Execute("INSERT INTO A01_ART_FMT (CDART, CDFMT, LMCOE) VALUES ('S1', '3000X1500', '2.5PLY_X')")
        _db.Execute("INSERT INTO A01_UBI_MAG (CDUBI, CDMAG, UBAUT) VALUES ('OLD', '01', 1)")
        _db.Execute("INSERT INTO A01_ART_SAU (TPMAG, CDMAG, CDART, CDFMT, SQLAV, CDUBI, SUGIA) VALUES ('M', '01', 'S1', '3000X1500', -1, 'OLD', 4)")
        File.WriteAllText(Path.Combine(_folder, "stock.xml"),
            "<PPSExport><Store Description=""Pulpit 1""><StorageLocation Description=""Area A000012""><Stock><Container StockCarrierIdentNo=""C7"">" &
            "<SingleStock StockIdentNo=""2.5PLY_X""><Quantity Unit=""Stk"">2.000000000</Quantity><AdjustmentDate>2023-08-09T08:58:15</AdjustmentDate></SingleStock>" &
            "<SingleStock StockIdentNo=""UNKNOWN""><Quantity Unit=""Stk"">1.000000000</Quantity></SingleStock>" &
            "</Container></Stock></StorageLocation></Store></PPSExport>")

        Run()

        Assert.False(File.Exists(Path.Combine(_folder, "stock.xml")))
        Assert.Single(Directory.GetFiles(Path.Combine(_folder, "_processed", DateTime.Now.ToString("yyyy"), DateTime.Now.ToString("yyyyMMdd")), "stock_*.xml"))
        Assert.Equal({"Area A000012-C7", "01", True}, Values("SELECT CDUBI, CDMAG, UBAUT FROM A01_UBI_MAG WHERE CDUBI <> 'OLD'"))
        Assert.Equal({"Area A000012-C7", "S1", "3000X1500", 2}, Values("SELECT CDUBI, CDART, CDFMT, SUGIA FROM A01_ART_SAU"))
    End Sub

    <Fact>
    Public Sub LantekTurnsTheStockOfItsWarehouseIntoTheFirmsSheetsAndLocations()
        Dim concept As New TestDatabase("Concept", "B02")
        Dim lantek As New TestDatabase("Lantek")
        lantek.Execute("INSERT INTO PPRR_PPRR_00000100 VALUES ('P1', 'STEEL', 3000, 1500, 3), ('P2', 'WOOD', 1000, 500, 2)")
        lantek.Execute("INSERT INTO WWHH_IIVV_00000200 (WrhRef, LocRef, PrdRef, StockQ) VALUES ('WH1', 'L01', 'P1', 5), ('WH1', 'L02', 'P2', 1), ('WH2', 'L03', 'P1', 9)")
        concept.Execute("INSERT INTO TAB_MAT (CDMAT, MADES, MAEXT, MAPSP) VALUES ('M1', 'S235', 'STEEL', 7.85)")
        concept.Execute("INSERT INTO SYS_CFG (KEYCF, CFUSR, CFVAL) VALUES ('AUTOSTOREREADER_WAREHOUSE_LANTEK', '', '1')")
        For Each setting In {{"AZI", "B02"}, {"MAC", "L1"}, {"MAG", "02"}, {"READ", "1"}, {"SERVERNAME", Environment.GetEnvironmentVariable("BACKEND_SQL_SERVER")},
                             {"DATABASENAME", lantek.Name}, {"USERNAME", "sa"}, {"PASSWORD", "test"}, {"WRHREF", "WH1"}, {"PREFIX_UBI", "LT-"}}.Cast(Of String).Select(Function(value, index) New With {value, index}).GroupBy(Function(item) item.index \ 2)
            concept.Execute("INSERT INTO SYS_CFG (KEYCF, CFUSR, CFVAL) VALUES (@p0, '', @p1)", "AUTOSTOREREADER_LANTEK_01_" & setting(0).value, setting(1).value)
        Next

        Dim output = Run(concept)

        Assert.Equal({"P1", "P1 - LAMIERA S235 3 MM", "M1", 3.0}, Values("SELECT CDART, ARCDR, ARMAT, ARDMZ FROM B02_ART_ICO", concept))
        Assert.Equal({"P1", "3000X1500", "S235", "M1-3000x1500x3", 1059.75}, Values("SELECT CDART, CDFMT, LMDES, LMCOE, LMPES FROM B02_ART_FMT", concept))
        Assert.Equal({"LT-L01", "02"}, Values("SELECT CDUBI, CDMAG FROM B02_UBI_MAG", concept))
        Assert.Equal({"LT-L01", "P1", "3000X1500", 5}, Values("SELECT CDUBI, CDART, CDFMT, SUGIA FROM B02_ART_SAU", concept))
        Assert.Contains("Mterial does not exist" & vbLf & "material: WOOD", output)
        Assert.Equal({"MACHINELINK_LASTSYNC_L1 B02 LANTEK"}, LastSync(concept))
    End Sub

    <Fact>
    Public Sub LantekGoesOnWhenItsDatabaseCannotBeOpened()
        Enable("LANTEK")
        Configure("LANTEK", 1, "AZI", "A01", "MAC", "L1", "MAG", "01", "READ", "1", "SERVERNAME", "127.0.0.1,1", "DATABASENAME", "Lantek")
        Configure("LANTEK", 2, "AZI", "A01", "MAC", "L2", "MAG", "02")

        Dim output = Run()

        Assert.Contains("Error on connecting to Lantek warehouse Database. Read from automated warehouse not executed." & vbLf & "configuration index: 01", output)
        Assert.Contains("Lantek warehouse plugin executed." & vbLf & "configuration index: 02", output)
        Assert.Equal({"MACHINELINK_LASTSYNC_L1 A01 LANTEK", "MACHINELINK_LASTSYNC_L2 A01 LANTEK"}, LastSync(_db))
    End Sub

    <Fact>
    Public Sub SlotsWithConfigurationErrorsAreAlertedAndSkipped()
        Enable("STOPA")
        Configure("STOPA", 1, "AZI", "A01")
        Configure("STOPA", 2, "AZI", "A01", "MAC", "S2", "MAG", "01", "WRITE", "1")
        Configure("STOPA", 3, "AZI", "A01", "MAC", "S3", "MAG", "01", "READ", "1")
        Configure("STOPA", 4, "AZI", "A01", "MAC", "S4", "MAG", "01", "READ", "1", "PATH_SRC", _folder, "FILE_FILTER", "*.xml")
        _db.Execute("INSERT INTO A01_ART_FMT (CDART, CDFMT, LMCOE) VALUES ('S1', '3000X1500', '2.5PLY_X')")
        File.WriteAllText(Path.Combine(_folder, "stock.xml"),
            "<PPSExport><Store><StorageLocation><Stock><Container StockCarrierIdentNo=""A12""><SingleStock StockIdentNo=""2.5PLY_X""><Quantity>1</Quantity></SingleStock></Container></Stock></StorageLocation></Store></PPSExport>")

        Dim output = Run()

        For Each alert In {"Warehouse machine not configured.", "Store not configured.", "Destination folder not configured.", "Source folder not configured.", "File filter not configured."}
            Assert.Contains(alert, output)
        Next
        For Each slot In {"01", "02", "03"}
            Assert.Contains("execution is not allowed for configuration issues." & vbLf & "warehouse plugin prefix: AUTOSTOREREADER_STOPA" & vbLf & "configuration index: " & slot, output)
        Next
        Assert.Contains("Stopa warehouse plugin - Error on Read File", output)
        Assert.Empty(Values("SELECT CDUBI FROM A01_UBI_MAG"))
        Assert.Equal({"MACHINELINK_LASTSYNC_S4 A01 STOPA"}, LastSync(_db))
    End Sub
End Class
