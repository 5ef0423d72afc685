Imports Lorvidor.Database.SqlClient

''' <summary>
''' Concept settings, kept in SYS_CFG by key and user.
''' </summary>
Public Class Helper
    Private ReadOnly _handler As Handler

    Public Sub New(handler As Handler)
        _handler = handler
    End Sub

    ''' <summary>
    ''' Sets CFVAL of the row with this key and user, inserting the row when there is none, and
    ''' records who changed it and when.
    ''' </summary>
    Public Sub SaveConfig(key As String, user As String, value As String, by As String)
        Dim update As New Lorvidor.Database.SqlClient.SqlBuilder.Update("SYS_CFG", _handler)
        update.Columns.Add("CFVAL", value)
        update.Columns.Add("USMDF", by)
        update.Columns.Add("DTMDF", DateTime.Now)
        update.Parameters.Add("@KEYCF", key)
        update.Parameters.Add("@CFUSR", user)
        If update.Execute("WHERE KEYCF = @KEYCF AND CFUSR = @CFUSR") > 0 Then Return

        Dim insert As New Lorvidor.Database.SqlClient.SqlBuilder.Insert("SYS_CFG", _handler)
        insert.Columns.Add("KEYCF", key)
        insert.Columns.Add("CFUSR", user)
        insert.Columns.Add("CFVAL", value)
        insert.Columns.Add("USINS", by)
        insert.Columns.Add("DTINS", DateTime.Now)
        insert.Execute()
    End Sub
End Class
