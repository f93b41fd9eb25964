' Stand-in for Syncfusion Essential JS 1 for Web Forms (see Grid.vb): a Grid column. With a
' DataSource it is a foreign-key column, and shows for each id the ForeignKeyValue of the item
' whose ForeignKeyField is that id.
Public Class Column
    Public Property Field As String
    Public Property HeaderText As String
    Public Property DataSource As Object
    Public Property ForeignKeyField As String
    Public Property ForeignKeyValue As String

    Friend Function Mostrar(ByVal valor As String) As String
        If DataSource Is Nothing Then Return valor
        For Each item As Object In CType(DataSource, IEnumerable)
            If Convert.ToString(DataBinder.Eval(item, ForeignKeyField)) = valor Then Return Convert.ToString(DataBinder.Eval(item, ForeignKeyValue))
        Next
        Return valor
    End Function
End Class
