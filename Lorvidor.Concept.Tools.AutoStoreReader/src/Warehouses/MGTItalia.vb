Imports Lorvidor.Core.Diagnostics.Log

Namespace Warehouses
    ''' <summary>
    ''' Plugin for the MGT Italia store. It has no exchange of its own: it checks its numbered
    ''' configurations as the other plugins do and saves the last sync for each valid one.
    ''' </summary>
    Public Class MGTItalia
        Inherits Warehouse

        ''' <summary>
        ''' Configuration index to whether MAC and MAG are set.
        ''' </summary>
        Private ReadOnly _configurationCheck As New Dictionary(Of Integer, Boolean)

        Public Sub New(name As String)
            MyBase.New(name)

            ' Configurations are numbered from 01; the first index with an empty AZI ends the scan.
            For index As Integer = 1 To 99
                If Me(index, "AZI").Length = 0 Then Exit For

                Dim configurationValid As Boolean = True
                If Me(index, "MAC").Length = 0 Then
                    Log.Alert(New Message("Warehouse machine not configured.").Append("parameter", "MAC"))
                    configurationValid = False
                End If
                If Me(index, "MAG").Length = 0 Then
                    Log.Alert(New Message("Store not configured.").Append("parameter", "MAG"))
                    configurationValid = False
                End If
                _configurationCheck.Add(index, configurationValid)
            Next

            If Not _configurationCheck.ContainsValue(True) Then
                Log.Alert(New Message("No valid configuration found!").Append("warehouse", Name))
            End If
        End Sub

        Public Overrides Sub Execute()
            If _configurationCheck.Count = 0 Then
                Log.Alert(New Message($"{Name} warehouse plugin execution is not allowed. No configurations found.").
                          Append("warehouse plugin prefix", PluginPrefix))
            End If

            For Each configuration As KeyValuePair(Of Integer, Boolean) In _configurationCheck
                If Not configuration.Value Then
                    Log.Alert(New Message($"{Name} warehouse plugin execution is not allowed for configuration issues.").
                              Append("warehouse plugin prefix", PluginPrefix).
                              Append("configuration index", configuration.Key.ToString("00")))
                    Continue For
                End If

                Main.ConceptHelper.SaveConfig($"MACHINELINK_LASTSYNC_{Me(configuration.Key, "MAC")}", Me(configuration.Key, "AZI"),
                                              DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss"), Name)
                Log.Information(New Message($"{Name} warehouse plugin executed.").
                                Append("configuration index", configuration.Key.ToString("00")))
            Next
        End Sub
    End Class
End Namespace
