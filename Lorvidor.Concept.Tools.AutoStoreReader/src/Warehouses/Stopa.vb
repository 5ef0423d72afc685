' Synchronises a sheet-metal stock system with a database in two directions for each numbered
' configuration of this warehouse plugin. The constructor reads configurations 1, 2, 3… until the
' first one without a firm (AZI) and records in _configurationCheck whether each has its required
' parameters. Execute walks the same indices and skips invalid ones. For each valid index it runs
' the write step, which exports changed article formats as an XML file into PATH_DEST, and then
' the read step, which archives each stock file found in PATH_SRC and turns its entries into
' locations and location details.
Imports System.IO
Imports System.Xml
Imports System.Xml.Linq
Imports Lorvidor.Core.Diagnostics.Log
Imports Lorvidor.Concept.Database
Imports System.Data.SqlClient

Namespace Warehouses
    Public Class Stopa
        Inherits Warehouse

#Region " Fields "

        ''' <summary>
        ''' Used in log messages and passed to CreaterUbi when a location is created.
        ''' </summary>
        Private Const WarehouseName As String = "Stopa"
        ''' <summary>
        ''' Prefix of the exported master-data file name, followed by a timestamp and ".xml".
        ''' </summary>
        Private Const MastarDataFileName As String = "MastarDataImp"

        ''' <summary>
        ''' Maps a configuration index to True when its required parameters are present; filled only
        ''' by the constructor and read by Execute, whose loop stops at the first missing key.
        ''' </summary>
        Private ReadOnly _configurationCheck As Dictionary(Of Integer, Boolean)

#End Region

#Region " Properties "

        ''' <summary>
        ''' Each access builds a new document with an empty RawSheets element, so one export never
        ''' carries sheets from an earlier run; the xsi attribute is placed in the xmlns namespace,
        ''' which makes it a namespace declaration.
        ''' </summary>
        Private ReadOnly Property MasterDataHeader As XDocument
            Get
                Dim xmlDocument = New XDocument(New XDeclaration("1.0", "UTF-8", "yes"),
                                   New XElement("PPSImport",
                                                New XAttribute(XName.Get("xsi",
                                                                         "http://www.w3.org/2000/xmlns/"),
                                                               "http://www.w3.org/2001/XMLSchema-instance"),
                                                New XElement("RawSheets", "")))

                Return xmlDocument
            End Get
        End Property

        ''' <summary>
        ''' Each access returns a new RawSheet template with mm and Stk fixed, so every database row
        ''' fills its own element and rows never overwrite each other.
        ''' </summary>
        Private ReadOnly Property MasterDataDetail As XElement
            Get
                Dim node = New XElement("RawSheet",
                               New XAttribute(XName.Get("IdentNo"), ""),
                               New XElement("Description", ""),
                         New XElement("BasicMaterial", ""),
                         New XElement("SpecificWeight", ""),
                         New XElement("UnitOfSpecificWeight", ""),
                         New XElement("Material", ""),
                         New XElement("MaterialDescription", ""),
                         New XElement("MaterialThickness", ""),
                         New XElement("Length", ""),
                         New XElement("Width", ""),
                         New XElement("UnitOfDimension", "mm"),
                         New XElement("StockUnit", "Stk"))

                Return node
            End Get
        End Property

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Reads and logs each configuration, checks it, and records the result per index before
        ''' Execute is ever called.
        ''' </summary>
        Public Sub New(name As String)
            MyBase.New(name)

            _configurationCheck = New Dictionary(Of Integer, Boolean)

            ' Indices must be contiguous: the loop ends at the first index whose AZI is empty, so
            ' with entries 1, 2 and 4 only 1 and 2 are read.
            For index As Integer = 1 To 99
                ' configuration loop
                If Me(index, "AZI", "").Length > 0 Then
                    Main.Log.Information(New Message($"{WarehouseName} Warehouse Plugin Configuration").
                      Append("warehouse plugin prefix", PluginPrefix).
                      Append("configuration index", index.ToString("00")).
                      Append("firm (AZI)", Me(index, "AZI", "")).
                      Append("machine (MAC)", Me(index, "MAC", "")).
                      Append("store (MAG)", Me(index, "MAG", "")).
                      Append("write enable (WRITE)", Me(index, "WRITE", "0")).
                      Append("read enable (READ)", Me(index, "READ", "0")).
                      Append("filter on article class (CLASS_FILTER)", Me(index, "CLASS_FILTER", "")).
                      Append("Stopa source folder (PATH_SRC)", Me(index, "PATH_SRC", "")).
                      Append("Stopa stock file filter (FILE_FILTER)", Me(index, "FILE_FILTER", "")).
                      Append("Stopa destination folder (PATH_DEST)", Me(index, "PATH_DEST", "")))

                    ' True here means a problem was found; it is stored inverted, so the
                    ' dictionary holds False for a configuration with a missing parameter.
                    Dim configurationCheck As Boolean = False

                    If Me(index, "AZI", "").Length = 0 Then
                        Main.Log.Alert(New Message("Firm not configured.").
                        Append("parameter", "AZI"))
                        configurationCheck = True
                    End If

                    If Me(index, "MAC", "").Length = 0 Then
                        Main.Log.Alert(New Message("Warehouse machine not configured.").
                        Append("parameter", "MAC"))
                        configurationCheck = True
                    End If

                    If Me(index, "MAG", "").Length = 0 Then
                        Main.Log.Alert(New Message("Store not configured.").
                        Append("parameter", "MAG"))
                        configurationCheck = True
                    End If

                    ' The flag text is parsed as an integer, so "0" is off and any other integer
                    ' is on; non-numeric text throws out of the constructor.
                    If Convert.ToBoolean(Convert.ToInt32(Me(index, "WRITE", "0"))) Then
                        If Me(index, "PATH_DEST", "").Length = 0 Then
                            Main.Log.Alert(New Message("Destination folder not configured.").
                                      Append("parameter", "PATH_DEST"))
                            configurationCheck = True
                        End If
                    End If

                    ' A reading configuration needs both a folder and a file pattern, since
                    ' ReadFromAutomatedWarehouse lists files with them.
                    If Convert.ToBoolean(Convert.ToInt32(Me(index, "READ", "0"))) Then
                        If Me(index, "PATH_SRC", "").Length = 0 Then
                            Main.Log.Alert(New Message("Source folder not configured.").
                                      Append("parameter", "PATH_SRC"))
                            configurationCheck = True
                        End If

                        If Me(index, "FILE_FILTER", "").Length = 0 Then
                            Main.Log.Alert(New Message("File filter not configured.").
                                      Append("parameter", "FILE_FILTER"))
                            configurationCheck = True
                        End If
                    End If

                    If configurationCheck Then
                        _configurationCheck.Add(index, False)
                    Else
                        _configurationCheck.Add(index, True)
                    End If
                Else
                    Exit For
                End If
            Next

            ' ORs every entry, so one valid index is enough; with no entries at all the alert is
            ' also raised.
            Dim configurationValid As Boolean = False
            For Each configuration As KeyValuePair(Of Integer, Boolean) In _configurationCheck
                configurationValid = configurationValid Or configuration.Value
            Next

            If Not configurationValid Then Main.Log.Alert(New Message("No valid configuration found!").
                                                        Append("warehouse", WarehouseName))
        End Sub

#End Region

#Region " Methods "

        ''' <summary>
        ''' Runs each valid configuration in index order; any exception that escapes is logged once
        ''' and ends the loop, so later configurations are skipped on that call.
        ''' </summary>
        Public Overrides Sub Execute()
            Try
                For index As Integer = 1 To 99
                    Dim isValid As Boolean = False

                    ' A missing key marks the end of the configured indices; only when index 1 is
                    ' missing is that reported as having no configuration.
                    If Not _configurationCheck.TryGetValue(index, isValid) Then
                        If index = 1 Then
                            Main.Log.Alert(New Message($"{WarehouseName} warehouse plugin execution is not allowed. No configurations found.").
                                     Append("warehouse plugin prefix", PluginPrefix))
                        End If

                        Exit For
                    End If

                    If Not isValid Then
                        Main.Log.Alert(New Message($"{WarehouseName} warehouse plugin execution is not allowed for configuration issues.").
                                             Append("warehouse plugin prefix", PluginPrefix).
                                             Append("configuration index", index.ToString("00")))

                        Continue For
                    End If

                    Dim executeOk As Boolean = True

                    ' Both steps run whenever enabled; a failed write does not stop the read, it
                    ' only clears executeOk.
                    If Convert.ToBoolean(Convert.ToInt32(Me(index, "WRITE", "0"))) Then
                        executeOk = executeOk And WriteToAutomatedWarehouse(index)
                    End If

                    If Convert.ToBoolean(Convert.ToInt32(Me(index, "READ", "0"))) Then
                        executeOk = executeOk And ReadFromAutomatedWarehouse(index)
                    End If

                    ' The sync time is saved per machine and firm after both steps, even when one
                    ' of them failed, and only the success message depends on executeOk.
                    Main.ConceptHelper.SaveConfig($"MACHINELINK_LASTSYNC_{Me(index, "MAC", "")}", Me(index, "AZI", ""), DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss"), Name)

                    If executeOk Then
                        Main.Log.Information(New Message($"{WarehouseName} warehouse plugin executed.").
                                              Append("configuration index", index.ToString("00")))
                    End If
                Next
            Catch ex As Exception
                Main.Log.Error(New Message($"Error executing {WarehouseName} plugin"), ex)
            End Try
        End Sub

        ''' <summary>
        ''' Returns False when the database cannot be opened or any step throws, True otherwise,
        ''' including when nothing changed.
        ''' </summary>
        Private Function WriteToAutomatedWarehouse(configurationIndex As Integer) As Boolean
            Try
                ' Taken before the query and later stored as LASTWRITE, so rows modified while the
                ' export runs are selected again on the next run.
                Dim startProcessDate = Now
                Dim treated As Integer = 0

                ' Build file name (if required)
                Dim xmlMasterData As String = Path.Combine(Me(configurationIndex, "PATH_DEST", ""), "tmp", $"{MastarDataFileName}_{Format(DateTime.Now, "yyyyMMddHHmmss")}.xml")

                Dim lastWriteDate As DateTime
                ' With no stored LASTWRITE the cut-off falls back to the year 2000, which selects
                ' practically every row; the stored text is parsed with the current culture, the
                ' same one that wrote it.
                If Me(configurationIndex, "LASTWRITE", "").Trim.Length > 0 Then
                    lastWriteDate = Convert.ToDateTime(Me(configurationIndex, "LASTWRITE", "").ToString)
                Else
                    lastWriteDate = New DateTime(2000, 1, 1)
                End If

                Dim dt As DataTable = Nothing

                ' If the connection cannot be opened the function returns False before any query
                ' is run.
                Using cn As New SqlConnection(Main.ConnectionString)
                    Try
                        cn.Open()
                    Catch ex As Exception
                        Main.Log.Error(New Message($"{WarehouseName} warehouse plugin - Error on open database"), ex)
                        Return False
                    End Try

                    Dim qArt As New SqlBuilder.Query(Main.SqlHandler)
                    With qArt
                        .Sql.AppendLine("SELECT * FROM A01_ART_ICO ART")
                        ' ARLAM = 1 is part of the join condition, so only articles with that flag
                        ' are joined to their formats.
                        .Sql.AppendLine("INNER JOIN A01_ART_FMT FMT ON ART.CDART = FMT.CDART AND ART.ARLAM = 1")
                        .Sql.AppendLine("INNER JOIN TAB_MAT MAT ON ART.ARMAT = MAT.CDMAT")
                        ' A format is exported when it was inserted or modified on or after the
                        ' cut-off.
                        .Sql.AppendLine("WHERE FMT.DTINS >= @LASTDATE")
                        .Sql.AppendLine("OR FMT.DTMDF >= @LASTDATE")

                        .Parameters.Add("LASTDATE", lastWriteDate)

                        dt = qArt.Execute(Me(configurationIndex, "AZI", ""))
                    End With
                End Using

                ' With no rows no file is written and LASTWRITE is left unchanged, so the same
                ' cut-off is used next time.
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    If Not Directory.Exists(Path.Combine(Me(configurationIndex, "PATH_DEST", ""), "tmp")) Then Directory.CreateDirectory(Path.Combine(Me(configurationIndex, "PATH_DEST", ""), "tmp"))

                    Dim xmlHeader = MasterDataHeader
                    For Each dr As DataRow In dt.Rows()
                        Dim newStockDetail = MasterDataDetail
                        ' IdentNo carries LMCOE, the same kind of code the read step later
                        ' resolves through GetSheetInfo.
                        newStockDetail.Attribute("IdentNo").Value = dr("LMCOE").ToString
                        newStockDetail.Elements("Description").Value = dr("ARDES").ToString & " " & dr("CDFMT").ToString
                        newStockDetail.Elements("BasicMaterial").Value = dr("ARMAT").ToString
                        newStockDetail.Elements("SpecificWeight").Value = dr("MAPSP").ToString
                        newStockDetail.Elements("UnitOfSpecificWeight").Value = "kg/dm3"
                        ' Material joins the material code and thickness with a dash, so ARMAT
                        ' "S235" and ARDMZ "2.5" give "S235-2.5".
                        newStockDetail.Elements("Material").Value = dr("ARMAT").ToString & "-" & dr("ARDMZ").ToString
                        newStockDetail.Elements("MaterialDescription").Value = dr("MADES").ToString
                        newStockDetail.Elements("MaterialThickness").Value = dr("ARDMZ").ToString
                        newStockDetail.Elements("Length").Value = dr("LMDMX").ToString
                        newStockDetail.Elements("Width").Value = dr("LMDMY").ToString

                        xmlHeader.Element("PPSImport").Element("RawSheets").Add(newStockDetail)

                        treated += 1
                    Next

                    ' The file is written into the tmp subfolder and only then moved into
                    ' PATH_DEST, so the destination holds only complete files.
                    xmlHeader.Save(xmlMasterData)
                    File.Move(xmlMasterData, Path.Combine(Me(configurationIndex, "PATH_DEST", ""), Path.GetFileName(xmlMasterData)))

                    ' Reached only after the file has been moved; if saving or moving throws, the
                    ' cut-off stays at its old value and the same rows are exported again.
                    UpdateConfig(configurationIndex, "LASTWRITE", startProcessDate.ToString)
                End If

                If treated > 0 Then
                    Main.Log.Information(New Message("WriteToAutomatedWarehouse executed").
                            Append("art updated", treated.ToString))
                Else
                    Main.Log.Debug(New Message("WriteToAutomatedWarehouse executed"))
                End If

                Return True
            Catch ex As Exception
                Main.Log.Error(New Message($"{WarehouseName} warehouse plugin - Error on writing to automated warehouse"), ex)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Files are handled one at a time; True is returned unless listing, archiving or deleting
        ''' throws, whatever ReadFile reports.
        ''' </summary>
        Private Function ReadFromAutomatedWarehouse(configurationIndex As Integer) As Boolean
            Try
                Dim sourceFolder = Me(configurationIndex, "PATH_SRC", "")
                Dim readed As Integer = 0

                ' Only the top level of PATH_SRC is searched, so the _processed archive beneath it
                ' is never listed again.
                For Each sourceFile In Directory.GetFiles(sourceFolder,
                                         Me(configurationIndex, "FILE_FILTER", "*.txt"),
                                         SearchOption.TopDirectoryOnly)
                    ' The archive path is _processed, then the year, then the day, and the file
                    ' name gets a _yyyyMMdd_HHmmss suffix, so files with the same name on the same
                    ' day stay apart.
                    Dim newFolder = Path.Combine(Path.Combine(Path.Combine(sourceFolder, "_processed"), DateTime.Now.ToString("yyyy")), DateTime.Now.ToString("yyyyMMdd"))
                    Directory.CreateDirectory(newFolder)
                    newFolder = Path.Combine(newFolder, $"{Path.GetFileNameWithoutExtension(sourceFile)}_{DateTime.Now.ToString("yyyyMMdd_HHmmss")}{Path.GetExtension(sourceFile)}")

                    ' The source is deleted only after a successful copy, and the archived copy is
                    ' the one parsed, so a file is never read twice even if parsing fails.
                    If Core.IO.File.Copy(Main.Log, sourceFile, newFolder, 5) Then
                        File.Delete(sourceFile)

                        readed += ReadFile(configurationIndex, newFolder)
                    Else
                        Main.Log.Warning(New Message("Problems copying the file to be processed at the destination").
                                    Append("source file", sourceFile).
                                    Append("destination", newFolder))
                    End If
                Next

                Return True
            Catch ex As Exception
                Main.Log.Error(New Message($"{WarehouseName} warehouse plugin - Error on reading from automated warehouse"), ex)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Returns how many SingleStock entries were matched to an article, or 0 when loading or
        ''' processing throws; anything written before the exception stays written.
        ''' </summary>
        Private Function ReadFile(configurationIndex As Integer, inputFile As String) As Integer
            Try
                Dim stockDocument As New XmlDocument()
                Dim mvtCount As Integer = 0

                stockDocument.LoadXml(File.ReadAllText(inputFile))

                ' The optional clearing runs for each processed file, before any of its entries
                ' are written.
                If Convert.ToBoolean(Convert.ToInt32(Me(configurationIndex, "CLEARSAU", "0"))) Then
                    ClearSAU(Me(configurationIndex, "AZI", ""), Me(configurationIndex, "MAG", ""), "M", True, "")
                End If

                If Convert.ToBoolean(Convert.ToInt32(Me(configurationIndex, "CLEARUBI", "0"))) Then
                    ClearUbi(Me(configurationIndex, "AZI", ""), Me(configurationIndex, "MAG", ""), "M", True, "")
                End If

                'pattern
                '<PPSExport>
                '<Store Description="Pulpit 1">
                '   <StorageLocation Description="Stock Area Number A000000A00012">
                '       <Stock Description="Bogen, PLY, 2.5X1.22X2.44M, MS235JR">
                '           <Container StockCarrierIdentNo="A000000A00012">
                '               <SingleStock Description="Bogen, PLY, 2.5X1.22X2.44M, MS235JR" StockIdentNo="2.5PLY_1.22X2.44WSHD36_MS235JR_10094948">
                '                   <Quantity Unit="Stk">1.000000000</Quantity>
                '                   <RestQuantity Unit="Stk">1.000000000</RestQuantity>
                '                   <AdjustmentDate>2023-08-09T08:58:15</AdjustmentDate>
                '               </SingleStock>
                '           </Container>
                '       </Stock>
                '       <Stock Description="Rest, Blech, 1.14X0.47M, MS460">
                '           <Container StockCarrierIdentNo="A000000A00012">
                '               <SingleStock Description="Rest, Blech, 1.14X0.47M, MS460" StockIdentNo="12AB_1.14X0.47REJERNVERT201_MS460_1010442">
                '                   <Quantity Unit="Stk">1.000000000</Quantity>
                '                   <RestQuantity Unit="Stk">1.000000000</RestQuantity>
                '                   <AdjustmentDate>2023-08-09T08:58:15</AdjustmentDate>
                '               </SingleStock>
                '           </Container>
                '       </Stock>
                '   </StorageLocation>
                '   <StorageLocation Description="Stock Area Number A000000A00014">
                '<Stock Description="Bogen, PLY, 2.5X1.22X2.44M, MS235JR">
                '    <Container StockCarrierIdentNo="A000000A00014">
                '        <SingleStock Description="Bogen, PLY, 2.5X1.22X2.44M, MS235JR" StockIdentNo="2.5PLY_1.22X2.44WSHD36_MS235JR_10097081">
                '            <Quantity Unit="Stk">1.000000000</Quantity>
                '            <RestQuantity Unit="Stk">1.000000000</RestQuantity>
                '            <AdjustmentDate>2023-08-10T07:06:44</AdjustmentDate>
                '        </SingleStock>
                '    </Container>
                '</Stock>
                '</StorageLocation>
                '< /Store></PPSExport>


                For Each storageLocation As XmlNode In stockDocument.SelectNodes("PPSExport/Store/StorageLocation")
                    ' <Container StockCarrierIdentNo = "A000000A00012">
                    '     <SingleStock Description="Bogen, PLY, 2.5X1.22X2.44M, MS235JR" StockIdentNo="2.5PLY_1.22X2.44WSHD36_MS235JR_10094948">
                    '         <Quantity Unit = "Stk">1.000000000</Quantity>
                    '         <RestQuantity Unit="Stk">1.000000000</RestQuantity>
                    '         <AdjustmentDate>2023-08-09T08:58:15</AdjustmentDate>
                    '     </SingleStock>
                    '</Container>

                    For Each Stock As XmlNode In storageLocation.SelectNodes("Stock")
                        ' Descends StorageLocation, Stock, Container and SingleStock, so each
                        ' SingleStock is handled together with the StorageLocation and Container
                        ' that hold it.
                        For Each Container As XmlNode In Stock.SelectNodes("Container")
                            For Each singleStock As XmlNode In Container.SelectNodes("SingleStock")
                                Dim cdart As String = ""
                                Dim cdfmt As String = ""

                                ' GetSheetInfo fills cdart and cdfmt from the StockIdentNo;
                                ' entries it does not match are skipped and not counted.
                                If GetSheetInfo(Me(configurationIndex, "AZI", ""), singleStock.Attributes("StockIdentNo").Value, cdart, cdfmt, True) Then
                                    ' The location is named by its StorageLocation's description
                                    ' and its Container's carrier. The quantity is written with a
                                    ' dot, whatever the culture.
                                    Dim newUbiNumber = $"{storageLocation.Attributes("Description").Value}-{Container.Attributes("StockCarrierIdentNo").Value}"
                                    ' Convert.ToInt32 rounds a Double to the nearest integer, ties
                                    ' to even, so "1.000000000" gives 1 and "2.5" gives 2.
                                    Dim quantity As Double = Convert.ToDouble(singleStock("Quantity").InnerText, Globalization.CultureInfo.InvariantCulture)
                                    If CreaterUbi(Me(configurationIndex, "AZI", ""), Me(configurationIndex, "MAG", ""), newUbiNumber, newUbiNumber, WarehouseName, True) Then
                                        WriteDetUbi(Me(configurationIndex, "AZI", ""), Me(configurationIndex, "MAG", ""), newUbiNumber, cdart, Convert.ToInt32(quantity), "M", cdfmt)
                                    End If
                                    ' Counted once the sheet is matched, even when CreaterUbi
                                    ' returns False and no detail is written.
                                    mvtCount += 1
                                End If
                            Next
                        Next
                    Next
                Next

                Return mvtCount
            Catch ex As Exception
                Main.Log.Error(New Message($"{WarehouseName} warehouse plugin - Error on Read File"), ex)
                Return 0
            End Try
        End Function

#End Region

    End Class
End Namespace
