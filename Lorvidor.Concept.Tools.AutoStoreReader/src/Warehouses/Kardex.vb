Namespace Warehouses
    ''' <summary>
    ''' Plugin for the Kardex store. Like MGTItalia it has no exchange of its own: it checks its
    ''' configurations and saves the last sync for each valid one.
    ''' </summary>
    Public Class Kardex
        Inherits MGTItalia

        Public Sub New(name As String)
            MyBase.New(name)
        End Sub
    End Class
End Namespace
