''' <summary>
''' What the page does, through its postbacks, on the site started as the README says.
''' </summary>
Public Class PaginaTests
    Implements IClassFixture(Of Sitio)

    ''' <summary>
    ''' Each constant is both the id of the grid's div, which Filas looks for, and the __EVENTTARGET
    ''' that Publicar posts, so it has to match the control's id on the page.
    ''' </summary>
    Private Const Registros As String = "RegistroIngresoGrid"
    Private Const Notas As String = "RegistroIngresoNotaGrid"
    Private ReadOnly pagina As New Pagina

    ''' <summary>
    ''' xUnit makes a new instance for every test, so each test gets a new Pagina with its own
    ''' cookies and session, while the one Sitio fixture keeps the site running; Abrir fetches the
    ''' page whose hidden fields Publicar posts back.
    ''' </summary>
    Public Sub New(ByVal sitio As Sitio)
        pagina.Abrir()
    End Sub

    ''' <summary>What the master template's inputs post.</summary>
    Private Shared Function Registro(ByVal id As String, ByVal diagnostico As String, ByVal medico As String) As Dictionary(Of String, String)
        ' Every value is the text an input posts, so a blank field is "" and dates are yyyy-MM-dd;
        ' Registro("4", "ASMA", "") shows as 4|2026-12-01|ASMA|REPOSO||2026-12-03, with the empty
        ' Medico as an empty cell.
        Return New Dictionary(Of String, String) From {
            {"IdRegistro", id}, {"IdSolicitud", "0"}, {"TieneAlta", "False"}, {"FechaAlta", ""},
            {"FechaRegistro", "2026-12-01"}, {"FechaProcedimiento", "2026-12-03"}, {"Diagnostico", diagnostico},
            {"IdDiagnostico", "1"}, {"Procedimiento", "REPOSO"}, {"CodigoCPT", "111"}, {"Medico", medico}, {"CodPres", "121"}}
    End Function

    ''' <summary>What the notes template's inputs post.</summary>
    Private Shared Function Nota(ByVal idNota As String, ByVal idTipo As String) As Dictionary(Of String, String)
        ' IdRegistro2 is always 3 and TipoNota is left blank; the row shows the type by name,
        ' IdTipo 1 as NOTA DE EVOLUCION and 2 as NOTA DE ALTA.
        Return New Dictionary(Of String, String) From {
            {"IdNota", idNota}, {"IdRegistro2", "3"}, {"IdUsuario", ""}, {"Usuario", ""},
            {"IdTipo", idTipo}, {"TipoNota", ""}, {"FechaNota", "2026-12-10"}}
    End Function

    <Fact>
    Public Sub ShowsTheSampleRecordsAndNoNotes()
        Dim filas = pagina.Filas(Registros)
        Assert.Equal(3, filas.Count)
        ' The first sample's date is five days after today, so the expected text is worked out
        ' when the test runs.
        Assert.EndsWith("|FLU|PERONTITIS|LUIS MENDEZ|" & Date.Today.AddDays(5).ToString("yyyy-MM-dd"), filas(0))
        Assert.Contains("|COUGH|SLEEP|PEDRO SALAS|", filas(1))
        Assert.Contains("|FEVER|TYLENOL|MARIO TORRES|", filas(2))
        Assert.Empty(pagina.Filas(Notas))
        Assert.Contains("<th>Tipo</th><th>Registro</th><th>Fecha</th><th>Usuario</th>", pagina.Html)
    End Sub

    <Fact>
    Public Sub AddsARecordThatStaysInTheSessionWithEmptyFieldsEmpty()
        pagina.Publicar(Registros, "endAdd", Registro("4", "ASMA", ""))
        ' A fresh GET in the same session shows the added record as the fourth row, after the
        ' three samples.
        pagina.Abrir()
        Assert.Equal("4|2026-12-01|ASMA|REPOSO||2026-12-03", pagina.Filas(Registros)(3))
    End Sub

    <Fact>
    Public Sub EditsTheRecordWithThePostedIdTakingProviderAndUserFromTheSession()
        pagina.Publicar(Registros, "endEdit", Registro("2", "ASMA", "ANA RUIZ"))
        Assert.Equal("2|2026-12-01|ASMA|REPOSO|ANA RUIZ|2026-12-03", pagina.Filas(Registros)(1))
        Assert.Contains("|FEVER|", pagina.Filas(Registros)(2))
        ' The posted record holds neither idProveedor nor Usuario, so these values in the grid's
        ' model are filled in by the page and not by the post; their quotes appear as &quot;
        ' inside the data-model attribute.
        Assert.Matches("&quot;IdRegistro&quot;:&quot;2&quot;,&quot;idProveedor&quot;:&quot;12&quot;.*?&quot;Usuario&quot;:&quot;LMENDEZ&quot;", pagina.Html)
    End Sub

    <Fact>
    Public Sub DeletesARecord()
        pagina.Publicar(Registros, "endDelete", Registro("1", "FLU", "LUIS MENDEZ"))
        Dim filas = pagina.Filas(Registros)
        Assert.Equal(2, filas.Count)
        Assert.DoesNotContain(filas, Function(fila) fila.Contains("FLU"))
    End Sub

    <Fact>
    Public Sub AddsANoteShowingItsTypeByName()
        pagina.Publicar(Notas, "endAdd", Nota("1", "2"))
        Assert.Equal({"NOTA DE ALTA|3|2026-12-10|"}, pagina.Filas(Notas))
    End Sub

    <Fact>
    Public Sub EditsANoteKeepingItsRecord()
        pagina.Publicar(Notas, "endAdd", Nota("1", "2"))
        pagina.Publicar(Notas, "endAdd", Nota("2", "2"))
        ' Editing note 1 to type 1 keeps it first, ahead of note 2, and keeps its record 3.
        pagina.Publicar(Notas, "endEdit", Nota("1", "1"))
        Assert.Equal({"NOTA DE EVOLUCION|3|2026-12-10|", "NOTA DE ALTA|3|2026-12-10|"}, pagina.Filas(Notas))
    End Sub

    <Fact>
    Public Sub DeletesANote()
        pagina.Publicar(Notas, "endAdd", Nota("1", "1"))
        pagina.Publicar(Notas, "endAdd", Nota("2", "2"))
        pagina.Publicar(Notas, "endDelete", Nota("1", "1"))
        Assert.Equal({"NOTA DE ALTA|3|2026-12-10|"}, pagina.Filas(Notas))
    End Sub

    <Fact>
    Public Sub EditAndDeleteOfAnIdThatNoRowHasChangeNothing()
        pagina.Publicar(Notas, "endAdd", Nota("1", "1"))
        ' The rows are taken after the note is added, so an unchanged notes grid also shows that
        ' id 99 touched no existing note.
        Dim antes = pagina.Filas(Registros)
        pagina.Publicar(Registros, "endEdit", Registro("99", "ASMA", ""))
        pagina.Publicar(Registros, "endDelete", Registro("99", "ASMA", ""))
        pagina.Publicar(Notas, "endEdit", Nota("99", "2"))
        pagina.Publicar(Notas, "endDelete", Nota("99", "2"))
        Assert.Equal(antes, pagina.Filas(Registros))
        Assert.Equal({"NOTA DE EVOLUCION|3|2026-12-10|"}, pagina.Filas(Notas))
    End Sub
End Class
