''' <summary>
''' The site, started as the README says (start.sh), on a port of its own for the tests.
''' </summary>
Public Class Sitio
    Implements IDisposable

    Public Const Direccion As String = "http://127.0.0.1:8095/"
    Private ReadOnly proceso As Process

    Public Sub New()
        Dim inicio As New ProcessStartInfo("bash", IO.Path.GetFullPath(IO.Path.Combine(AppContext.BaseDirectory, "../../../../start.sh")))
        inicio.Environment("PORT") = "8095"
        proceso = Process.Start(inicio)
        Using cliente As New HttpClient
            For intento As Integer = 1 To 120
                Try
                    If cliente.GetAsync(Direccion).Result.IsSuccessStatusCode Then Return
                Catch ex As AggregateException
                End Try
                Threading.Thread.Sleep(500)
            Next
        End Using
        Throw New InvalidOperationException("The site did not answer at " & Direccion)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("kill", proceso.Id.ToString()).WaitForExit()
        proceso.WaitForExit()
    End Sub
End Class

''' <summary>
''' One visitor of the page, with a session of its own: it opens the page and posts back what the
''' grid's Save and Delete post.
''' </summary>
Public Class Pagina
    Private ReadOnly cliente As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer})
    Public Property Html As String

    Public Sub Abrir()
        html = cliente.GetStringAsync(Sitio.Direccion).Result
    End Sub

    Public Sub Publicar(ByVal grid As String, ByVal tipo As String, ByVal datos As Dictionary(Of String, String))
        Dim campos As New Dictionary(Of String, String)
        For Each oculto As Match In Regex.Matches(html, "name=""(__\w+)"" id=""\w+"" value=""([^""]*)""")
            campos(oculto.Groups(1).Value) = oculto.Groups(2).Value
        Next
        campos("__EVENTTARGET") = grid
        campos("__EVENTARGUMENT") = JsonSerializer.Serialize(New With {.eventType = tipo, .data = datos})
        Dim respuesta = cliente.PostAsync(Sitio.Direccion & "Default.aspx", New FormUrlEncodedContent(campos)).Result
        html = respuesta.Content.ReadAsStringAsync().Result
        Assert.True(respuesta.IsSuccessStatusCode, html)
    End Sub

    ''' <summary>The rows that the grid shows, each as its cells joined by "|".</summary>
    Public Function Filas(ByVal grid As String) As List(Of String)
        Dim tabla As String = Regex.Match(html, "<div id=""" & grid & """.*?<tbody>(.*?)</tbody>", RegexOptions.Singleline).Groups(1).Value
        Return Regex.Matches(tabla, "<tr>(.*?)</tr>").Select(Function(fila) WebUtility.HtmlDecode(Regex.Replace(fila.Groups(1).Value.Replace("</td><td>", "|"), "</?td>", ""))).ToList()
    End Function
End Class
