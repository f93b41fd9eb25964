Public Class Utilitarios
    ''' <summary>
    ''' A missing value (Nothing, or the empty string that an empty form field posts) becomes
    ''' DBNull.Value; any other value comes back unchanged.
    ''' </summary>
    Public Shared Function ConvertDBNull(ByVal valor As Object) As Object
        If valor Is Nothing OrElse valor.Equals("") Then Return DBNull.Value
        Return valor
    End Function
End Class
