''' <summary>
''' An id and its description, as a grid's foreign-key column lists them.
''' </summary>
Public Class ListaBasica
    Public Sub New(ByVal id As Integer, ByVal descripcion As String)
        Me.Id = id
        Me.Descripcion = descripcion
    End Sub

    Public Property Id As Integer
    Public Property Descripcion As String
End Class
