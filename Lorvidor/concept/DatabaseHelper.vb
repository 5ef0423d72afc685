Imports System.Text.RegularExpressions

Namespace Database
    Public NotInheritable Class Helper
        ''' <summary>
        ''' The SQL with each table name of firm (firm, separator, name) turned into the same name
        ''' of firm azi: A01_UBI_MAG becomes B02_UBI_MAG for azi "B02". An empty azi leaves it.
        ''' </summary>
        Public Shared Function ReplaceFirm(sql As String, azi As String, firm As String, Optional separator As String = "_") As String
            If azi.Length = 0 Then Return sql
            Return Regex.Replace(sql, "\b" & Regex.Escape(firm & separator), azi & separator)
        End Function
    End Class
End Namespace
