' Abstract base for warehouse plugins: it loads the plugin's numbered settings from SYS_CFG, lets
' derived classes read and update them, and supplies database helpers for storage locations, stock
' rows, articles, sheet formats and materials. The constructor reads every key shaped
' AUTOSTOREREADER_<name>_NN_<setting> and groups the values by the two-digit slot NN into _config.
' ReadConfig serves values from that cache. UpdateConfig changes the cache and saves the value
' under the same key shape, so a later construction reads it back. Each helper catches its own
' exceptions, logs them and returns False; derived classes put their work in Execute.
Imports System.Data.SqlClient
Imports Lorvidor.Concept
Imports Lorvidor.Core

Public MustInherit Class Warehouse
    ''' <summary>
    ''' Slot index parsed from the key's two digits (0 to 99) maps to a dictionary of setting name
    ''' to value; it is filled by the constructor and changed only by UpdateConfig.
    ''' </summary>
    Private ReadOnly _config As Dictionary(Of Integer, Dictionary(Of String, String))

    ''' <summary>
    ''' Any failure while loading is logged and swallowed, so the instance is still created with
    ''' whatever slots were read before the error; _config is assigned before the query, so
    ''' ReadConfig always has a dictionary to search.
    ''' </summary>
    Protected Sub New(name As String)
        Try
            _Name = name
            _config = New Dictionary(Of Integer, Dictionary(Of String, String))

            Dim dct As Dictionary(Of String, String)
            ' Parsed indexes are never negative, so the first row always opens a new slot.
            Dim lastIdx = -1
            Dim msg As Core.Diagnostics.Log.Message
            Using cn = New SqlConnection(Main.ConnectionString)
                cn.Open()
                ' ESCAPE makes the backslash-escaped underscores literal, and [0-9][0-9] demands
                ' exactly two digits; ORDER BY KEYCF keeps each slot's rows contiguous, which the
                ' lastIdx grouping relies on, because a slot reappearing later would make
                ' _config.Add throw on a duplicate key.
                Dim query As String = "SELECT KEYCF, CFVAL FROM SYS_CFG WHERE KEYCF Like @KEYCF ESCAPE @ESCAPE ORDER BY KEYCF"
                Using cmd = New SqlCommand(query, cn)
                    ' With name WH1 this pattern matches AUTOSTOREREADER_WH1_03_PATH but not
                    ' AUTOSTOREREADER_WH1_3_PATH.
                    cmd.Parameters.AddWithValue("@KEYCF", "AUTOSTOREREADER\_" + _Name + "\_[0-9][0-9]\_%")
                    cmd.Parameters.AddWithValue("@ESCAPE", "\")
                    Using rd = Main.SqlHandler.ExecuteReader(cmd)
                        ' A Nothing reader from SqlHandler leaves the configuration empty rather
                        ' than failing.
                        While rd IsNot Nothing AndAlso rd.Read()
                            Dim key = rd.Item("KEYCF").ToString()
                            ' The two digits start right after the prefix; for WH1 the prefix
                            ' AUTOSTOREREADER_WH1_ is 20 characters long, so characters 20 and 21
                            ' ("03") give idx 3.
                            Dim idx = Convert.ToInt32(key.Substring(("AUTOSTOREREADER_" & _Name & "_").Length, 2))
                            ' The "00" only supplies the length of a two-digit slot; for WH1 the
                            ' setting name starts at character 23, so AUTOSTOREREADER_WH1_03_PATH
                            ' yields PATH.
                            Dim cfg = key.Substring(("AUTOSTOREREADER_" & _Name & "_00_").Length)
                            If idx <> lastIdx Then
                                ' A new slot is created already holding its first row's setting.
                                dct = New Dictionary(Of String, String) From {{cfg, rd.Item("CFVAL").ToString()}}
                                _config.Add(idx, dct)
                                lastIdx = idx
                            Else
                                ' Dictionary.Add throws if a setting name repeats within a slot;
                                ' the catch below then logs it, and the rows after it are not
                                ' read.
                                _config(idx).Add(cfg, rd.Item("CFVAL").ToString())
                            End If
                        End While
                    End Using
                End Using
            End Using
            ' Reached only when every row loaded without error.
            msg = New Core.Diagnostics.Log.Message("Warehouse plugin added")
            msg.Append("name", name)
            Main.Log.Log(msg,
                         Core.Diagnostics.Log.Types.Trace,
                         Core.Diagnostics.Log.Levels.Information)
        Catch ex As Exception
            ' On failure only the error is logged, not the informational message.
            Main.Log.[Error](New Core.Diagnostics.Log.Message("Error creating warehouse plugin").Append("name", name), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Derived plugins implement their processing here, using the configuration and helpers of this
    ''' class.
    ''' </summary>
    Public MustOverride Sub Execute()

    ''' <summary>
    ''' Set once by the constructor; it is part of every configuration key this instance reads or
    ''' writes.
    ''' </summary>
    Private _Name As String = ""

    Public ReadOnly Property Name As String
        Get
            Return _Name
        End Get
    End Property

    ''' <summary>
    ''' Shared, so it is the same for every plugin regardless of its name.
    ''' </summary>
    Public Shared ReadOnly Property Prefix As String
        Get
            Return "AUTOSTOREREADER_WAREHOUSE_"
        End Get
    End Property

    ''' <summary>
    ''' Same prefix the constructor searches under; UpdateConfig appends _NN_&lt;setting&gt; to it.
    ''' </summary>
    Protected ReadOnly Property PluginPrefix As String
        Get
            Return "AUTOSTOREREADER_" + _Name
        End Get
    End Property

    ''' <summary>
    ''' As the default property, derived code can write Me(2, "PATH", "x"); the default is returned
    ''' when either the slot or the setting is missing, and lookups are case-sensitive because the
    ''' dictionaries use the default string comparer.
    ''' </summary>
    Protected Default ReadOnly Property ReadConfig(index As Integer, configName As String, Optional [default] As String = "") As String
        Get
            Dim slot As Dictionary(Of String, String) = Nothing
            If _config.TryGetValue(index, slot) Then
                Dim value As String = ""
                If slot.TryGetValue(configName, value) Then
                    Return value
                End If
            End If
            Return [default]
        End Get
    End Property

    ''' <summary>
    ''' The cache is changed before SaveConfig runs and nothing here catches, so a save failure
    ''' propagates to the caller after the in-memory value has already changed.
    ''' </summary>
    Protected Sub UpdateConfig(index As Integer, configName As String, value As String)
        Dim slot As Dictionary(Of String, String) = Nothing
        ' A missing slot is created on the fly, so a new index can be written without being loaded
        ' first.
        If _config.TryGetValue(index, slot) Then
            If slot.ContainsKey(configName) Then
                slot(configName) = value
            Else
                slot.Add(configName, value)
            End If
        Else
            slot = New Dictionary(Of String, String)
            slot.Add(configName, value)
            _config.Add(index, slot)
        End If
        ' index.ToString("00") rebuilds the constructor's key shape: index 3 and PATH on WH1 give
        ' AUTOSTOREREADER_WH1_03_PATH. Index 100 or -1 gives three characters, which the
        ' constructor's two-digit pattern will not match on the next load.
        Main.ConceptHelper.SaveConfig(PluginPrefix & "_" & index.ToString("00") & "_" & configName, String.Empty, value, "Lorvidor Services")
    End Sub

    ''' <summary>
    '''     Clear SAU base on CDMAG
    ''' </summary>
    ''' <param name="azi">Cofirm</param>
    ''' <param name="cdmag">Warehouse ERP</param>
    Public Function ClearSAU(azi As String, cdmag As String, Optional tpmag As String = "M", Optional ubaut As Boolean = True, Optional prefixUbi As String = "") As Boolean
        ' Deletes A01_ART_SAU rows of warehouse cdmag and type tpmag whose location in A01_UBI_MAG
        ' has the given UBAUT flag, optionally limited to location codes starting with prefixUbi.
        ' True means no exception was raised; it does not mean any row was deleted.
        Try
            Dim query As New Concept.Database.SqlBuilder.Query(Main.SqlHandler)
            query.Sql.AppendLine("DELETE SAU ")
            query.Sql.AppendLine("FROM   A01_ART_SAU SAU")

            query.Sql.AppendLine("INNER JOIN A01_UBI_MAG UBI ON SAU.CDUBI = UBI.CDUBI")

            query.Sql.AppendLine("WHERE  SAU.CDMAG = @CDMAG")
            query.Sql.AppendLine("AND    SAU.TPMAG = @TPMAG")
            query.Sql.AppendLine("AND    UBI.UBAUT = @UBAUT")

            ' The LIKE filter is added only for a non-empty prefix; prefix A1 becomes A1%,
            ' matching A1, A10 and A1-B.
            If prefixUbi.Length > 0 Then
                query.Sql.AppendLine("AND    UBI.CDUBI LIKE @PREFIXUBI")
            End If

            query.Parameters.Add("@TPMAG", tpmag)
            query.Parameters.Add("@CDMAG", cdmag)
            query.Parameters.Add("@UBAUT", ubaut)
            ' The parameter is always added, with value % when there is no prefix, even though the
            ' SQL then does not reference it.
            query.Parameters.Add("@PREFIXUBI", prefixUbi & "%")
            Call query.Execute(azi)

            Return True
        Catch ex As Exception
            Main.Log.[Error](New Core.Diagnostics.Log.Message("Error Clear SAU"), ex)
            Return False
        End Try
    End Function

    ''' <summary>
    '''     Clear UBI base on CDMAG
    ''' </summary>
    ''' <param name="azi">Data check</param>
    ''' <param name="cdmag">Warehouse ERP</param>
    Public Function ClearUbi(azi As String, cdmag As String, Optional tpmag As String = "M", Optional ubaut As Boolean = True, Optional prefixUbi As String = "") As Boolean
        ' Deletes the location rows rather than the stock rows, but only locations that still have
        ' matching A01_ART_SAU rows qualify through the inner join. With the same filters, running
        ' ClearSAU first leaves nothing joined, so this then deletes nothing.
        Try
            Dim query As New Concept.Database.SqlBuilder.Query(Main.SqlHandler)
            query.Sql.AppendLine("DELETE UBI ")
            query.Sql.AppendLine("FROM   A01_ART_SAU SAU")
            query.Sql.AppendLine("INNER JOIN A01_UBI_MAG UBI ON SAU.CDUBI = UBI.CDUBI")
            query.Sql.AppendLine("WHERE  SAU.CDMAG = @CDMAG")
            query.Sql.AppendLine("AND    SAU.TPMAG = @TPMAG")
            query.Sql.AppendLine("AND    UBI.UBAUT = @UBAUT")

            ' Same optional prefix filter as in ClearSAU.
            If prefixUbi.Length > 0 Then
                query.Sql.AppendLine("AND    UBI.CDUBI LIKE @PREFIXUBI")
            End If

            query.Parameters.Add("@TPMAG", tpmag)
            query.Parameters.Add("@CDMAG", cdmag)
            query.Parameters.Add("@UBAUT", ubaut)
            query.Parameters.Add("@PREFIXUBI", prefixUbi & "%")
            Call query.Execute(azi)

            Return True
        Catch ex As Exception
            Main.Log.[Error](New Core.Diagnostics.Log.Message("Error Clear UBI"), ex)
            Return False
        End Try
    End Function

    ''' <summary>
    '''     Create UBI
    ''' </summary>
    ''' <param name="azi">Data check</param>
    ''' <param name="cdmag">Warehouse ERP</param>
    ''' <param name="cdubi">Cofirm</param>
    ''' <param name="desubi">Cofirm</param>
    ''' <param name="usins">Cofirm</param>
    ''' <param name="ubaut">Cofirm</param>
    Public Function CreaterUbi(azi As String, cdmag As String, cdubi As String, desubi As String, usins As String, Optional ubaut As Boolean = True) As Boolean
        ' Inserts a location only when no row with this CDUBI exists; an existing row is left
        ' untouched (its description and UBAUT are not updated), and either outcome returns True.
        Try
            Using cn = New SqlConnection(Main.ConnectionString)
                cn.Open()

                Dim azExist As DataTable
                ' The SELECT text goes through ReplaceFirm with the same azi and "A01" that the
                ' Insert builder below receives.
                Using cmd = New SqlCommand(Database.Helper.ReplaceFirm("SELECT CDUBI FROM A01_UBI_MAG WHERE CDUBI = @CDUBI", azi, "A01"), cn)
                    cmd.Parameters.AddWithValue("@CDUBI", cdubi)
                    azExist = Main.SqlHandler.FillDataTable(cmd)
                End Using

                ' A Nothing result is treated like an empty one, so the insert is attempted.
                If azExist Is Nothing OrElse azExist.Rows.Count <= 0 Then
                    Dim query As New Concept.Database.SqlBuilder.Insert("A01_UBI_MAG", Main.SqlHandler, azi, "A01", "_")
                    query.Columns.Add("CDUBI", cdubi)
                    query.Columns.Add("UBDES", desubi)
                    query.Columns.Add("CDMAG", cdmag)
                    query.Columns.Add("UBAUT", ubaut)
                    query.Columns.Add("USINS", usins)
                    ' DTINS takes the local clock time of this process.
                    query.Columns.Add("DTINS", DateTime.Now)
                    Call query.Execute
                End If
            End Using

            Return True
        Catch ex As Exception
            Main.Log.Error(New Core.Diagnostics.Log.Message("Error Create UBI"), ex)
            Return False
        End Try
    End Function

    ''' <summary>
    '''     Create or Update DET_UBI
    ''' </summary>
    ''' <param name="azi">Data check</param>
    ''' <param name="cdmag">Warehouse ERP</param>
    ''' <param name="cdubi">Cofirm</param>
    ''' <param name="cdart">Article (Sheet) code</param>
    ''' <param name="qta">Weight</param>
    ''' <param name="tpmag">Cofirm</param>
    ''' <param name="cdfmt">Sheet dimension code</param>
    Public Function WriteDetUbi(azi As String, cdmag As String, cdubi As String, cdart As String, qta As Integer, Optional tpmag As String = "M", Optional cdfmt As String = "") As Boolean

        ' Upserts the stock quantity for one article, format and location, keyed on CDMAG, CDART,
        ' TPMAG, CDUBI, CDFMT and SQLAV = -1.
        Try
            Using cn = New SqlConnection(Main.ConnectionString)
                cn.Open()

                Dim queryCheck As New Concept.Database.SqlBuilder.Query(Main.SqlHandler)
                queryCheck.Sql.AppendLine("SELECT RECORD_ID")
                queryCheck.Sql.AppendLine("FROM   A01_ART_SAU")
                queryCheck.Sql.AppendLine("WHERE  CDMAG = @CDMAG")
                queryCheck.Sql.AppendLine("AND    CDART = @CDART")
                queryCheck.Sql.AppendLine("AND    TPMAG = @TPMAG")
                queryCheck.Sql.AppendLine("AND    CDUBI = @CDUBI")
                queryCheck.Sql.AppendLine("AND    SQLAV = @SQLAV")
                ' Equality on CDFMT means the default empty cdfmt matches only rows whose CDFMT is
                ' an empty string, not NULL.
                queryCheck.Sql.AppendLine("AND    CDFMT = @CDFMT")

                queryCheck.Parameters.Add("@CDMAG", cdmag)
                queryCheck.Parameters.Add("@CDART", cdart)
                queryCheck.Parameters.Add("@TPMAG", tpmag)
                queryCheck.Parameters.Add("@CDUBI", cdubi)
                queryCheck.Parameters.Add("@CDFMT", cdfmt)
                queryCheck.Parameters.Add("@SQLAV", -1)

                Dim found = queryCheck.ExecuteScalar(azi)
                ' A missing or NULL result becomes 0, which takes the insert branch.
                Dim recordId As Integer = DirectCast(If(found IsNot Nothing AndAlso found IsNot DBNull.Value, found, 0), Integer)

                If recordId > 0 Then
                    Dim queryUpdate As New Concept.Database.SqlBuilder.Update("A01_ART_SAU", Main.SqlHandler, azi, "A01", "_")
                    ' Only SUGIA is overwritten on an existing row; the quantity is replaced, not
                    ' added.
                    queryUpdate.Columns.Add("SUGIA", qta)

                    ' recordId comes from the lookup above, so exactly that row is updated.
                    Call queryUpdate.Execute("WHERE RECORD_ID = {0}", recordId)
                Else
                    Dim queryInsert As New Concept.Database.SqlBuilder.Insert("A01_ART_SAU", Main.SqlHandler, azi, "A01", "_")
                    queryInsert.Columns.Add("TPMAG", tpmag)
                    queryInsert.Columns.Add("CDMAG", cdmag)
                    queryInsert.Columns.Add("CDART", cdart)
                    queryInsert.Columns.Add("CDFMT", cdfmt)
                    ' The insert uses the same SQLAV -1 that the lookup filters on, so a second
                    ' call with the same keys finds this row and updates it.
                    queryInsert.Columns.Add("SQLAV", -1)
                    queryInsert.Columns.Add("CDLAV", "")
                    queryInsert.Columns.Add("TPDET", "")
                    queryInsert.Columns.Add("CDDET", "")
                    queryInsert.Columns.Add("CDUBI", cdubi)
                    queryInsert.Columns.Add("SUGIA", qta)

                    Call queryInsert.Execute
                End If
            End Using

            Return True
        Catch ex As Exception
            Main.Log.Error(New Core.Diagnostics.Log.Message("Error Check DET UBI"), ex)
            Return False
        End Try
    End Function

    ''' <summary>
    '''     Get sheet info based on extMaterial param
    ''' </summary>
    ''' <param name="azi">Cofirm</param>
    ''' <param name="cdext">ext x mm = Dim X </param>
    ''' <param name="cdart">Article (Sheet) code</param>
    ''' <param name="cdfmt">Sheet format code</param>
    ''' <param name="getByCodext">If get by cdext, value true; Others, value false</param>
    Public Function GetSheetInfo(azi As String, ByRef cdext As String, ByRef cdart As String, ByRef cdfmt As String, Optional getByCodext As Boolean = True) As Boolean
        ' Depending on getByCodext it searches A01_ART_FMT by LMCOE or by CDART plus CDFMT, and on
        ' a hit overwrites all three ByRef arguments from the first row. On a miss or an error
        ' they keep their input values.
        Try
            Dim tab As DataTable
            Using cn = New SqlConnection(Main.ConnectionString)
                cn.Open()

                Dim query As New Database.SqlBuilder.Query(Main.SqlHandler)

                ' Example: with getByCodext True and cdext "E1", a matching row fills cdart and
                ' cdfmt, and cdext is set to the stored LMCOE.
                If getByCodext Then
                    query.Sql.AppendLine("SELECT *")
                    query.Sql.AppendLine("FROM   A01_ART_FMT")
                    query.Sql.AppendLine("WHERE  LMCOE = @LMCOE")
                    query.Parameters.Add("@LMCOE", cdext)
                Else
                    query.Sql.AppendLine("SELECT *")
                    query.Sql.AppendLine("FROM   A01_ART_FMT")
                    query.Sql.AppendLine("WHERE  CDART = @CDART")
                    query.Sql.AppendLine("AND  CDFMT = @CDFMT")
                    query.Parameters.Add("@CDART", cdart)
                    query.Parameters.Add("@CDFMT", cdfmt)
                End If

                tab = query.Execute(azi)
            End Using

            If tab IsNot Nothing AndAlso tab.Rows.Count > 0 Then
                ' With several matching rows only the first is used, and without ORDER BY which
                ' row comes first is not fixed.
                cdart = tab.Rows(0).Item("CDART").ToString()
                cdfmt = tab.Rows(0).Item("CDFMT").ToString()
                cdext = tab.Rows(0).Item("LMCOE").ToString()
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Main.Log.Error(New Core.Diagnostics.Log.Message("Error Get Sheet Info").Append("cdext", cdext).Append("cdart", cdart), ex)
            Return False
        End Try
    End Function

    ''' <summary>
    '''     Check article exist
    ''' </summary>
    ''' <param name="azi">Data check</param>
    ''' <param name="cdart">Article code</param>
    Public Function ArticleExist(azi As String, ByRef cdart As String) As Boolean
        ' Returns True when A01_ART_ICO has a row for cdart. A query error also returns False, so
        ' False alone does not tell "missing" apart from "failed"; cdart is passed ByRef but never
        ' assigned.
        Try
            Dim tab As DataTable
            Using cn = New SqlConnection(Main.ConnectionString)
                cn.Open()

                Dim query As New Database.SqlBuilder.Query(Main.SqlHandler)
                query.Sql.AppendLine("SELECT *")
                query.Sql.AppendLine("FROM   A01_ART_ICO")
                query.Sql.AppendLine("WHERE  CDART = @CDART")
                query.Parameters.Add("@CDART", cdart)

                tab = query.Execute(azi)
            End Using

            If tab IsNot Nothing AndAlso tab.Rows.Count > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Main.Log.Error(New Core.Diagnostics.Log.Message("Error Function Article Exist").Append("cdart", cdart), ex)
            Return False
        End Try

    End Function

    ''' <summary>
    '''     Get material info base on extMaterial param
    ''' </summary>
    ''' <param name="extMaterial">ExtMaterial comme ref the material table</param>
    Public Function GetMaterialInfo(extMaterial As String, ByRef material As String, ByRef description As String, ByRef mapsp As Double) As Boolean
        ' Looks up TAB_MAT by its external code and copies CDMAT, MADES and MAPSP into the ByRef
        ' outputs from the first matching row.
        Try
            Dim tab As DataTable
            Using cn = New SqlConnection(Main.ConnectionString)
                cn.Open()

                Dim query As New Database.SqlBuilder.Query(Main.SqlHandler)
                query.Sql.AppendLine("SELECT *")
                query.Sql.AppendLine("FROM   TAB_MAT")
                query.Sql.AppendLine("WHERE  MAEXT = @MAEXT")
                query.Parameters.Add("@MAEXT", extMaterial)

                tab = query.Execute("")

                If tab IsNot Nothing AndAlso tab.Rows.Count > 0 Then
                    material = tab.Rows(0).Item("CDMAT").ToString()
                    description = tab.Rows(0).Item("MADES").ToString()
                    ' MAPSP is converted through its text using the current culture; a NULL gives
                    ' an empty string, which throws, so the method returns False after material
                    ' and description have already been assigned.
                    mapsp = Convert.ToDouble(tab.Rows(0).Item("MAPSP").ToString())
                    Return True
                Else
                    Return False
                End If
            End Using
        Catch ex As Exception
            Main.Log.Error(New Core.Diagnostics.Log.Message("Error Get Material").Append("extmaterial", extMaterial), ex)
            Return False
        End Try

    End Function

    ''' <summary>
    '''     Create article sheet
    ''' </summary>
    ''' <param name="azi">Data check</param>
    ''' <param name="cdart">Sheet code</param>
    ''' <param name="desart">Description sheet</param>
    ''' <param name="material">Code material </param>
    ''' <param name="dimz">Thickness</param>
    ''' <param name="usins">user login system</param>
    Public Function CreateArticleSheet(azi As String, cdart As String, desart As String, material As String, dimz As Double, usins As String) As Boolean

        ' Inserts one A01_ART_ICO row with fixed classification, unit (KG) and flag values around
        ' the given code, description, material and thickness; True only when Execute returns a
        ' positive count.
        Try
            Using cn = New SqlConnection(Main.ConnectionString)
                cn.Open()
                Dim query As New Database.SqlBuilder.Insert("A01_ART_ICO", Main.SqlHandler, azi, "A01", "_")
                query.Columns.Add("CDART", cdart)
                query.Columns.Add("USINS", usins)
                query.Columns.Add("DTINS", DateTime.Now)
                query.Columns.Add("ARANN", False)
                ' ARINV gets the same current local time as DTINS.
                query.Columns.Add("ARINV", DateTime.Now)
                query.Columns.Add("ARDES", desart)
                ' Left(100) caps the combined text: cdart S1 and desart Steel give "S1 - Steel",
                ' and longer combinations are cut to 100 characters.
                query.Columns.Add("ARCDR", $"{cdart} - {desart}".Left(100))
                query.Columns.Add("ARSD2", True)
                query.Columns.Add("ARCLA", "LM")
                query.Columns.Add("ARUMS", "KG")
                query.Columns.Add("ARUM2", "KG")
                query.Columns.Add("ARUMP", "KG")
                query.Columns.Add("ARMAT", material)
                query.Columns.Add("ARDMZ", dimz)
                query.Columns.Add("ARCOE", 1)
                query.Columns.Add("ARCOP", 1)
                query.Columns.Add("ARMAG", 1)
                query.Columns.Add("ARMAA", "D")
                query.Columns.Add("ARTPG", "CO")
                query.Columns.Add("ARIVA", "022")

                Dim ret = query.Execute
                Return (ret > 0)
            End Using
        Catch ex As Exception
            Main.Log.Error(
                New Core.Diagnostics.Log.Message("Error Create Article Sheet").Append("cdart", cdart).Append(
                    "desart",
                    desart).Append("material", material).Append("thickness", dimz.ToString()),
                ex)
            Return False
        End Try

    End Function

    ''' <summary>
    '''     Create sheet format
    ''' </summary>
    ''' <param name="azi">Data check</param>
    ''' <param name="cdart">Code sheet</param>
    ''' <param name="dimx">Dim X</param>
    ''' <param name="dimy">Dim Y</param>
    ''' <param name="cdfmt">Sheet code</param>
    ''' <param name="lmdes">Description</param>
    ''' <param name="lmpes">Weight</param>
    ''' <param name="lmcoe">ext x mm</param>
    ''' <param name="usins">User login system</param>
    ''' <param name="lmcol">Color</param>
    Public Function CreateSheetFormat(azi As String, cdart As String, dimx As Double, dimy As Double, cdfmt As String, lmdes As String, lmpes As Double, lmcoe As String, usins As String, Optional lmcol As String = "") As Boolean

        ' Inserts one A01_ART_FMT row for an article's sheet format; unlike CreaterUbi, no
        ' existence check is made first, and True depends only on Execute returning a positive
        ' count.
        Try
            Using cn = New SqlConnection(Main.ConnectionString)
                cn.Open()
                Dim query As New Database.SqlBuilder.Insert("A01_ART_FMT", Main.SqlHandler, azi, "A01", "_")
                query.Columns.Add("CDART", cdart)
                query.Columns.Add("LMDMX", dimx)
                query.Columns.Add("LMDMY", dimy)
                query.Columns.Add("LMCOL", lmcol)
                query.Columns.Add("USINS", usins)
                query.Columns.Add("DTINS", DateTime.Now)
                query.Columns.Add("LMPES", lmpes)
                query.Columns.Add("LMCOE", lmcoe)
                query.Columns.Add("CDFMT", cdfmt)
                query.Columns.Add("LMDES", lmdes)
                ' The single weight argument fills both LMPES and LMPSR.
                query.Columns.Add("LMPSR", lmpes)

                Dim ret = query.Execute
                Return (ret > 0)
            End Using
        Catch ex As Exception
            Main.Log.Error(
                New Core.Diagnostics.Log.Message("Error Create Sheet Format").Append("cdart", cdart).Append(
                    "cdfmt",
                    cdfmt),
                ex)
            Return False
        End Try

    End Function
End Class
