' Builds the list of warehouse plugins from SYS_CFG and runs them. The constructor reads every
' SYS_CFG row whose KEYCF starts with Warehouse.Prefix and whose CFUSR is empty, keeps the enabled
' ones, and creates a plugin class from the rest of the key. Execute then calls each plugin's
' Execute in list order and returns how many finished. Both methods catch and log their own
' exceptions, so a failure leaves a partial list or a partial count instead of throwing to the
' caller.
Imports Lorvidor.Concept.Tools.AutoStoreReader.Warehouses
Imports Lorvidor.Core.Diagnostics.Log
Imports System.Data.SqlClient

Public Class Scheduler

#Region "Variables"
    Private ReadOnly _warehouses As List(Of Warehouse)

    Public ReadOnly Property Warehouses() As List(Of Warehouse)
        Get
            Return _warehouses
        End Get
    End Property
#End Region

#Region "Constructors"
    Public Sub New()
        _warehouses = New List(Of Warehouse)
        Try
            'Load warehouses
            Using sqlConnection As New SqlConnection(Main.ConnectionString)
                sqlConnection.Open()

                Using sqlCommand As New SqlCommand("SELECT KEYCF, CFVAL FROM SYS_CFG WHERE KEYCF LIKE @KEYCF AND CFUSR = @CFUSR", sqlConnection)
                    sqlCommand.Parameters.AddWithValue("@KEYCF", Warehouse.Prefix & "%")
                    sqlCommand.Parameters.AddWithValue("@CFUSR", String.Empty)
                    Using reader As SqlDataReader = Main.SqlHandler.ExecuteReader(sqlCommand)
                        While reader IsNot Nothing AndAlso reader.Read()
                            ' CFVAL must be integer text, and any nonzero value enables the
                            ' warehouse. Non-numeric text throws, which is logged at the catch
                            ' below and stops loading the remaining rows, while warehouses already
                            ' added are kept.
                            If Convert.ToBoolean(Convert.ToInt32(reader("CFVAL"))) Then
                                Dim newWarehouse As Warehouse = Nothing
                                ' For a key of Warehouse.Prefix followed by "Kardex", name is
                                ' "Kardex". It is matched case-insensitively below but passed on
                                ' with its original casing.
                                Dim name As String = reader("KEYCF").ToString.Substring(Warehouse.Prefix.Length)

                                'Load devices
                                Select Case name.ToUpper
                                    Case "MGTITALIA"
                                        newWarehouse = New MGTItalia(name)

                                    Case "KARDEX"
                                        newWarehouse = New Kardex(name)

                                    Case "STOPA"
                                        newWarehouse = New Stopa(name)

                                    Case "LANTEK"
                                        newWarehouse = New Lantek(name)

                                End Select

                                ' Names that match no case leave newWarehouse as Nothing and are
                                ' skipped without a log entry.
                                If newWarehouse IsNot Nothing Then
                                    _warehouses.Add(newWarehouse)
                                End If
                            End If
                        End While
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Log.Error(New Message("Error creating warehouses plugin scheduler"), ex)

        End Try
    End Sub
#End Region

#Region "Public methods"
    Public Function Execute() As Integer
        Dim warehousesExecuted As Integer = 0

        'Execute warehouses
        Try
            For Each wrhs As Warehouse In _warehouses
                Dim startTime As DateTime = DateTime.Now
                wrhs.Execute()
                ' The count goes up only after wrhs.Execute returns. A throwing plugin ends the
                ' loop, so the plugins after it are not run and are not counted.
                warehousesExecuted += 1

                ' Elapsed time is wall-clock time from DateTime.Now, rebuilt from its total
                ' seconds.
                Dim elapsed As TimeSpan = TimeSpan.FromSeconds(DateTime.Now.Subtract(startTime).TotalSeconds)
                Log.Debug(
                    New Message("Warehouse plugin executed").
                    Append("warehouse", wrhs.Name).
                    Append(elapsed))
            Next

        Catch ex As Exception
            Log.Error(New Message("Error executing warehouses plugin scheduler"), ex)

        End Try

        Return warehousesExecuted
    End Function
#End Region

End Class
