' Keeps a master grid of admission records and a detail grid of their notes in two DataTables held
' in session state. It applies each grid's server-side add, edit and delete events to those
' tables. On every request Page_Load fetches or builds both tables, binds them to their grids,
' sets the provider and user session values and stores the tables back in session. ASP.NET raises
' the grid postback events after Load, so each handler finds the table Page_Load stored. The
' handler changes the one row matched by its key, commits it with AcceptChanges, saves the table
' again and rebinds the grid.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Syncfusion.JavaScript.Web

Partial Public Class _Default
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Per-request reference to the master table. Page_Load fills it through
    ''' ObtenerDatosRegistroIngreso and then puts it into Session("DatosRegistroIngreso"), which is
    ''' what carries the rows from one postback to the next.
    ''' </summary>
    Private DatosRegistroIngreso As DataTable = Nothing
    ''' <summary>
    ''' Per-request reference to the notes table, filled and stored in session by Page_Load in the
    ''' same way as the master table.
    ''' </summary>
    Private DatosRegistroIngresoNota As DataTable = Nothing

#Region "###### REGISTROS DE INGRESO ###### (Grid Master)"
    ''' <summary>
    ''' Used by both grids. Assigning the table and calling DataBind makes the grid render the
    ''' table's current rows, so it runs after every change to show the committed state.
    ''' </summary>
    Protected Sub EnlazarDatosAGrid(ByVal reciver As Grid, ByVal datos As DataTable)
        reciver.DataSource = datos
        reciver.DataBind()
    End Sub

    ''' <summary>
    ''' Builds the master table's schema and three sample rows; it is used only when the session
    ''' holds no table yet. Values in each row array follow the column order above, and the
    ''' DataTable converts them to the column types: 0 in TieneAlta becomes False, and the integer 1
    ''' in IdUsuario becomes the string "1".
    ''' </summary>
    Protected Function CrearDatosRegistroIngreso() As DataTable
        'Debe realizarse el mapeo entre los nombres de campos del GRID y los nombres que se envían a la WEB API
        Dim retornoDatos As New DataTable

        With retornoDatos.Columns
            .Add("IdRegistro", GetType(System.Int32))
            .Add("idProveedor", GetType(System.Int32))
            .Add("FechaRegistro", GetType(System.DateTime))
            .Add("Diagnostico", GetType(System.String))
            .Add("Procedimiento", GetType(System.String))
            .Add("Medico", GetType(System.String))
            .Add("FechaProcedimiento", GetType(System.DateTime))
            .Add("Proveedor", GetType(System.String)) '<-- Columna derivada de JOIN
            .Add("NroCarnet", GetType(System.String)) '<-- Columna derivada de JOIN
            .Add("IdDiagnostico", GetType(System.Int32))
            .Add("CodigoCPT", GetType(System.String))
            .Add("CodPres", GetType(System.String))
            .Add("IdSolicitud", GetType(System.Int32))
            .Add("IdUsuario", GetType(System.String))
            .Add("Usuario", GetType(System.String)) '<-- Columna derivada de JOIN
            .Add("TieneAlta", GetType(System.Boolean))
            .Add("FechaAlta", GetType(System.DateTime))
        End With
        ' Example: IdRegistro 1, provider 14, registered now, procedure date five days later,
        ' Proveedor and NroCarnet as empty strings, Usuario LMENDEZ.
        retornoDatos.Rows.Add(New Object() {1, 14, Date.Now, "FLU", "PERONTITIS", "LUIS MENDEZ", Date.Now.AddDays(5), "", "", 1, "111", "121", 0, 1, "LMENDEZ", 0, Date.Now})
        retornoDatos.Rows.Add(New Object() {2, 14, Date.Now, "COUGH", "SLEEP", "PEDRO SALAS", Date.Now.AddDays(2), "", "", 1, "111", "121", 0, 1, "LMENDEZ", 0, Date.Now})
        retornoDatos.Rows.Add(New Object() {3, 14, Date.Now, "FEVER", "TYLENOL", "MARIO TORRES", Date.Now.AddDays(5), "", "", 1, "111", "121", 0, 1, "LMENDEZ", 0, Date.Now})
        Return retornoDatos
    End Function

    ''' <summary>
    ''' Sets provider id 12 and the user id that the master edit and add paths write into
    ''' idProveedor, IdUsuario and Usuario. Page_Load calls it on every request before any grid
    ''' event runs.
    ''' </summary>
    Protected Sub SetDUMMYSession()
        Session("idProv") = 12
        Session("IdUsuario") = "LMENDEZ"
    End Sub

    ''' <summary>
    ''' Reuses the session table on postbacks so earlier changes are kept. Only a request with no
    ''' stored table gets the sample rows, and the result is bound to the master grid right away.
    ''' </summary>
    Protected Sub ObtenerDatosRegistroIngreso(ByVal nroCarnet As String)
        If Session("DatosRegistroIngreso") Is Nothing Then
            DatosRegistroIngreso = CrearDatosRegistroIngreso()
        Else
            DatosRegistroIngreso = CType(Session("DatosRegistroIngreso"), DataTable)
        End If
        EnlazarDatosAGrid(RegistroIngresoGrid, DatosRegistroIngreso)
    End Sub

    ''' <summary>
    ''' Single entry point for the three master grid handlers; it passes the event type and the
    ''' row's field dictionary on unchanged.
    ''' </summary>
    Protected Sub CUDRegistroIngreso(ByVal tipoAccion As String, ByVal registro As Object)
        'Afectar los registros en memoria
        RegistroIngresoAfectarEnMemoria(tipoAccion, registro)
    End Sub

    ''' <summary>
    ''' Applies one grid event to the session copy of the master table. It casts
    ''' Session("DatosRegistroIngreso") without a null check, so it depends on Page_Load having
    ''' stored the table earlier in the same request. Event types other than endEdit, endAdd and
    ''' endDelete change no row, but they still commit, save and rebind.
    ''' </summary>
    Protected Sub RegistroIngresoAfectarEnMemoria(ByVal tipoAccion As String, ByVal registro As Object)
        ' This local shadows the page field of the same name, so the field is left as it is and
        ' the table from session is the one changed.
        Dim DatosRegistroIngreso As DataTable = CType(Session("DatosRegistroIngreso"), DataTable)

        Dim registroDatos As System.Collections.Generic.Dictionary(Of String, Object) = CType(registro, Dictionary(Of String, Object))
        Dim filaDatos As DataRow = Nothing
        Select Case tipoAccion
            Case "endEdit"
                ' The filter is built from the key's text, so IdRegistro 2 gives "IdRegistro = 2".
                ' If several rows share the key, only the first is changed; if none matches,
                ' nothing is changed.
                Dim filasDatos As DataRow() = DatosRegistroIngreso.Select(String.Format("IdRegistro = {0}", registroDatos.Item("IdRegistro")))
                If filasDatos.Length > 0 Then
                    filaDatos = filasDatos(0)
                    With filaDatos
                        .Item("IdRegistro") = Utilitarios.ConvertDBNull(registroDatos.Item("IdRegistro"))
                        ' idProveedor, IdUsuario and Usuario come from session rather than from
                        ' the grid. Editing a sample row with provider 14 therefore stores 12 once
                        ' SetDUMMYSession has run.
                        .Item("idProveedor") = Utilitarios.ConvertDBNull(Session("idProv"))
                        .Item("Proveedor") = Utilitarios.ConvertDBNull("")
                        ' Proveedor and NroCarnet are set to fixed values, not to the submitted
                        ' data.
                        .Item("NroCarnet") = Utilitarios.ConvertDBNull("1212321")
                        .Item("FechaRegistro") = Utilitarios.ConvertDBNull(registroDatos.Item("FechaRegistro"))
                        .Item("IdDiagnostico") = Utilitarios.ConvertDBNull(registroDatos.Item("IdDiagnostico"))
                        .Item("Diagnostico") = Utilitarios.ConvertDBNull(registroDatos.Item("Diagnostico"))
                        .Item("CodigoCPT") = Utilitarios.ConvertDBNull(registroDatos.Item("CodigoCPT"))
                        .Item("Procedimiento") = Utilitarios.ConvertDBNull(registroDatos.Item("Procedimiento"))
                        .Item("CodPres") = Utilitarios.ConvertDBNull(registroDatos.Item("CodPres"))
                        .Item("Medico") = Utilitarios.ConvertDBNull(registroDatos.Item("Medico"))
                        .Item("FechaProcedimiento") = Utilitarios.ConvertDBNull(registroDatos.Item("FechaProcedimiento"))
                        .Item("IdSolicitud") = Utilitarios.ConvertDBNull(registroDatos.Item("IdSolicitud"))
                        .Item("IdUsuario") = Utilitarios.ConvertDBNull(Session("IdUsuario"))
                        .Item("Usuario") = Utilitarios.ConvertDBNull(Session("IdUsuario"))
                        .Item("TieneAlta") = Utilitarios.ConvertDBNull(registroDatos.Item("TieneAlta"))
                        .Item("FechaAlta") = Utilitarios.ConvertDBNull(registroDatos.Item("FechaAlta"))
                    End With
                End If
            Case "endAdd"
                ' NewRow gives a detached row with the table's schema; it joins Rows only at the
                ' Rows.Add call below. The IdRegistro comes from the grid data, so no key is
                ' generated here.
                filaDatos = DatosRegistroIngreso.NewRow()
                With filaDatos
                    .Item("IdRegistro") = Utilitarios.ConvertDBNull(registroDatos.Item("IdRegistro"))
                    .Item("idProveedor") = Utilitarios.ConvertDBNull(Session("idProv"))
                    .Item("Proveedor") = Utilitarios.ConvertDBNull("")
                    .Item("NroCarnet") = Utilitarios.ConvertDBNull("1212321")
                    .Item("FechaRegistro") = Utilitarios.ConvertDBNull(registroDatos.Item("FechaRegistro"))
                    .Item("IdDiagnostico") = Utilitarios.ConvertDBNull(registroDatos.Item("IdDiagnostico"))
                    .Item("Diagnostico") = Utilitarios.ConvertDBNull(registroDatos.Item("Diagnostico"))
                    .Item("CodigoCPT") = Utilitarios.ConvertDBNull(registroDatos.Item("CodigoCPT"))
                    .Item("Procedimiento") = Utilitarios.ConvertDBNull(registroDatos.Item("Procedimiento"))
                    .Item("CodPres") = Utilitarios.ConvertDBNull(registroDatos.Item("CodPres"))
                    .Item("Medico") = Utilitarios.ConvertDBNull(registroDatos.Item("Medico"))
                    .Item("FechaProcedimiento") = Utilitarios.ConvertDBNull(registroDatos.Item("FechaProcedimiento"))
                    .Item("IdSolicitud") = Utilitarios.ConvertDBNull(registroDatos.Item("IdSolicitud"))
                    .Item("IdUsuario") = Utilitarios.ConvertDBNull(Session("IdUsuario"))
                    .Item("Usuario") = Utilitarios.ConvertDBNull(Session("IdUsuario"))
                    .Item("TieneAlta") = Utilitarios.ConvertDBNull(registroDatos.Item("TieneAlta"))
                    .Item("FechaAlta") = Utilitarios.ConvertDBNull(registroDatos.Item("FechaAlta"))
                End With
                DatosRegistroIngreso.Rows.Add(filaDatos)
            Case "endDelete"
                Dim filasDatos As DataRow() = DatosRegistroIngreso.Select(String.Format("IdRegistro = {0}", registroDatos.Item("IdRegistro")))
                If filasDatos.Length > 0 Then
                    filaDatos = filasDatos(0)
                    ' Delete only marks the row as Deleted; the AcceptChanges call below removes
                    ' it from Rows.
                    filaDatos.Delete()
                End If
        End Select
        ' Commits every pending change before the table is saved and bound: added and edited rows
        ' become Unchanged and deleted rows are dropped.
        DatosRegistroIngreso.AcceptChanges()
        ' Writes the table back under the same session key so the next postback reads the changed
        ' rows.
        Session("DatosRegistroIngreso") = DatosRegistroIngreso
        EnlazarDatosAGrid(RegistroIngresoGrid, DatosRegistroIngreso)
    End Sub

    Protected Function RegistroIngresoAfectarEnBaseDatos(ByVal tipoAccion As String, ByRef registro As Object) As Boolean
        Dim parametrosSP As Hashtable = Nothing
        Dim nombreSP As String = ""

        'SELECCIONAR EL ADAPTADOR CON EL SP ADECUADO PARA AFECTAR A LA B.D.
        If tipoAccion = "endAdd" Then nombreSP = "RegistroIngreso_ins"
        If tipoAccion = "endEdit" Then nombreSP = "RegistroIngreso_upd"
        If tipoAccion = "endDelete" Then nombreSP = "RegistroIngreso_del"

        Dim respuesta As Boolean = True
        Return respuesta
    End Function
#End Region

#Region "###### REGISTROS DE INGRESO NOTAS ###### (Grid Detail)"
    ''' <summary>
    ''' Schema of the notes table. It starts with no rows, so the detail grid stays empty until a
    ''' note is added during the session.
    ''' </summary>
    Protected Function CrearDatosRegistroIngresoNota() As DataTable
        'Debe realizarse el mapeo entre los nombres de campos del GRID y los nombres que se envían a la WEB API
        Dim retornoDatos As New DataTable

        With retornoDatos.Columns
            .Add("IdNota", GetType(System.Int32))
            .Add("IdRegistro", GetType(System.Int32))
            .Add("IdTipo", GetType(System.Int32))
            .Add("TipoNota", GetType(System.String))
            .Add("FechaNota", GetType(System.DateTime))
            .Add("IdUsuario", GetType(System.String))
            .Add("Usuario", GetType(System.String))

        End With
        Return retornoDatos
    End Function

    ''' <summary>
    ''' Builds the list of note types, ids 1 and 2 with their labels, and hands it to the grid's
    ''' first column as its data source. It then binds the notes table taken from session or newly
    ''' built.
    ''' </summary>
    Protected Sub ObtenerDatosRegistroIngresoNota(ByVal nroCarnet As String)
        Dim listadoTipo As New List(Of ListaBasica)
        listadoTipo.Add(New ListaBasica(1, "NOTA DE EVOLUCION"))
        listadoTipo.Add(New ListaBasica(2, "NOTA DE ALTA"))

        If Session("DatosRegistroIngresoNota") Is Nothing Then
            DatosRegistroIngresoNota = CrearDatosRegistroIngresoNota()
        Else
            DatosRegistroIngresoNota = CType(Session("DatosRegistroIngresoNota"), DataTable)
        End If

        ' Assigned on every request because the type list is rebuilt on each call and not kept in
        ' session.
        RegistroIngresoNotaGrid.Columns(0).DataSource = listadoTipo

        EnlazarDatosAGrid(RegistroIngresoNotaGrid, DatosRegistroIngresoNota)
    End Sub

    ''' <summary>
    ''' Single entry point for the three notes grid handlers, passing the event type and field
    ''' dictionary through.
    ''' </summary>
    Protected Sub CUDRegistroIngresoNota(ByVal tipoAccion As String, ByVal registro As Object)
        'Afectar los registros en memoria
        RegistroIngresoNotaAfectarEnMemoria(tipoAccion, registro)
    End Sub

    ''' <summary>
    ''' Same flow as the master version, keyed on IdNota. Every column, IdUsuario and Usuario
    ''' included, is taken from the submitted data and not from session.
    ''' </summary>
    Protected Sub RegistroIngresoNotaAfectarEnMemoria(ByVal tipoAccion As String, ByVal registro As Object)
        Dim DatosRegistroIngresoNota As DataTable = CType(Session("DatosRegistroIngresoNota"), DataTable)

        Dim registroDatos As System.Collections.Generic.Dictionary(Of String, Object) = CType(registro, Dictionary(Of String, Object))
        Dim filaDatos As DataRow = Nothing
        Select Case tipoAccion
            Case "endEdit"
                Dim filasDatos As DataRow() = DatosRegistroIngresoNota.Select(String.Format("IdNota = {0}", registroDatos.Item("IdNota")))
                If filasDatos.Length > 0 Then
                    filaDatos = filasDatos(0)
                    With filaDatos
                        .Item("IdNota") = Utilitarios.ConvertDBNull(registroDatos.Item("IdNota"))
                        .Item("IdTipo") = Utilitarios.ConvertDBNull(registroDatos.Item("IdTipo"))
                        ' The parent record id arrives under the key IdRegistro2 and is stored in
                        ' the IdRegistro column. If the grid data lacks that key, the dictionary's
                        ' Item lookup throws.
                        .Item("IdRegistro") = Utilitarios.ConvertDBNull(registroDatos.Item("IdRegistro2"))
                        .Item("FechaNota") = Utilitarios.ConvertDBNull(registroDatos.Item("FechaNota"))
                        .Item("IdUsuario") = Utilitarios.ConvertDBNull(registroDatos.Item("IdUsuario"))
                        .Item("TipoNota") = Utilitarios.ConvertDBNull(registroDatos.Item("TipoNota"))
                        .Item("Usuario") = Utilitarios.ConvertDBNull(registroDatos.Item("Usuario"))
                    End With
                End If
            Case "endAdd"
                filaDatos = DatosRegistroIngresoNota.NewRow()
                With filaDatos
                    .Item("IdNota") = Utilitarios.ConvertDBNull(registroDatos.Item("IdNota"))
                    .Item("IdTipo") = Utilitarios.ConvertDBNull(registroDatos.Item("IdTipo"))
                    ' Same key mapping as in the edit path: IdRegistro2 from the grid fills
                    ' IdRegistro.
                    .Item("IdRegistro") = Utilitarios.ConvertDBNull(registroDatos.Item("IdRegistro2"))
                    .Item("FechaNota") = Utilitarios.ConvertDBNull(registroDatos.Item("FechaNota"))
                    .Item("IdUsuario") = Utilitarios.ConvertDBNull(registroDatos.Item("IdUsuario"))
                    .Item("TipoNota") = Utilitarios.ConvertDBNull(registroDatos.Item("TipoNota"))
                    .Item("Usuario") = Utilitarios.ConvertDBNull(registroDatos.Item("Usuario"))
                End With
                DatosRegistroIngresoNota.Rows.Add(filaDatos)
            Case "endDelete"
                Dim filasDatos As DataRow() = DatosRegistroIngresoNota.Select(String.Format("IdNota = {0}", registroDatos.Item("IdNota")))
                If filasDatos.Length > 0 Then
                    filaDatos = filasDatos(0)
                    ' As with the master table, the row is only marked Deleted until AcceptChanges
                    ' runs.
                    filaDatos.Delete()
                End If
        End Select
        ' Commits the change so the saved and bound table holds no pending row states.
        DatosRegistroIngresoNota.AcceptChanges()
        Session("DatosRegistroIngresoNota") = DatosRegistroIngresoNota
        EnlazarDatosAGrid(RegistroIngresoNotaGrid, DatosRegistroIngresoNota)
    End Sub

    Protected Function RegistroIngresoNotaAfectarEnBaseDatos(ByVal tipoAccion As String, ByRef registro As Object) As Boolean
        Dim parametrosSP As Hashtable = Nothing
        Dim nombreSP As String = ""

        'SELECCIONAR EL ADAPTADOR CON EL SP ADECUADO PARA AFECTAR A LA B.D.
        If tipoAccion = "endAdd" Then nombreSP = "RegistroIngresoNota_ins"
        If tipoAccion = "endEdit" Then nombreSP = "RegistroIngresoNota_upd"
        If tipoAccion = "endDelete" Then nombreSP = "RegistroIngresoNota_del"

        Dim respuesta As Boolean = True
        Return respuesta
    End Function
#End Region


    ''' <summary>
    ''' Runs on every request, postbacks included, before the grid server events. The tables are
    ''' loaded and bound first, then the session user values are set and both tables are stored, so
    ''' the handlers that follow find them in session.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ObtenerDatosRegistroIngresoNota("") 'Se tiene que inicializar datatables nota y detalle de una nota
        ObtenerDatosRegistroIngreso("") 'Se tiene que enviar a este método el identificador de la solicitud
        SetDUMMYSession()
        Session("DatosRegistroIngreso") = DatosRegistroIngreso
        Session("DatosRegistroIngresoNota") = DatosRegistroIngresoNota

    End Sub

    ''' <summary>
    ''' e.Arguments("data") holds the row's field values keyed by field name, and e.EventType
    ''' selects the branch taken in RegistroIngresoAfectarEnMemoria.
    ''' </summary>
    Protected Sub RegistroIngresoGrid_ServerEditRow(sender As Object, e As GridEventArgs) Handles RegistroIngresoGrid.ServerEditRow
        'Los demás tipos son 'beginEdit, endEdit --> Add, 'endEdit'', 'delete'
        CUDRegistroIngreso(e.EventType, CType(e.Arguments, Dictionary(Of String, Object))("data"))
    End Sub

    ''' <summary>
    ''' Add events take the same path; only the endAdd event type inserts a row.
    ''' </summary>
    Protected Sub RegistroIngresoGrid_ServerAddRow(sender As Object, e As GridEventArgs) Handles RegistroIngresoGrid.ServerAddRow
        'Los demás tipos son 'beginAdd, endAdd --> Add, 'endEdit'', 'delete'
        CUDRegistroIngreso(e.EventType, CType(e.Arguments, Dictionary(Of String, Object))("data"))
    End Sub

    ''' <summary>
    ''' Delete events take the same path; only the endDelete event type removes a row.
    ''' </summary>
    Protected Sub RegistroIngresoGrid_ServerDeleteRow(sender As Object, e As GridEventArgs) Handles RegistroIngresoGrid.ServerDeleteRow
        'Los demás tipos son 'beginEdit, endEdit --> Add, 'endEdit'', 'delete'
        CUDRegistroIngreso(e.EventType, CType(e.Arguments, Dictionary(Of String, Object))("data"))
    End Sub


    ''' <summary>
    ''' Same pattern for the notes grid, routed to RegistroIngresoNotaAfectarEnMemoria.
    ''' </summary>
    Protected Sub RegistroIngresoNotaGrid_ServerEditRow(sender As Object, e As GridEventArgs) Handles RegistroIngresoNotaGrid.ServerEditRow
        'Los demás tipos son 'beginEdit, endEdit --> Add, 'endEdit'', 'delete'
        CUDRegistroIngresoNota(e.EventType, CType(e.Arguments, Dictionary(Of String, Object))("data"))
    End Sub

    ''' <summary>
    ''' Only the endAdd event type inserts a note row.
    ''' </summary>
    Protected Sub RegistroIngresoNotaGrid_ServerAddRow(sender As Object, e As GridEventArgs) Handles RegistroIngresoNotaGrid.ServerAddRow
        'Los demás tipos son 'beginAdd, endAdd --> Add, 'endEdit'', 'delete'
        CUDRegistroIngresoNota(e.EventType, CType(e.Arguments, Dictionary(Of String, Object))("data"))
    End Sub

    ''' <summary>
    ''' Only the endDelete event type removes a note row, matched by IdNota.
    ''' </summary>
    Protected Sub RegistroIngresoNotaGrid_ServerDeleteRow(sender As Object, e As GridEventArgs) Handles RegistroIngresoNotaGrid.ServerDeleteRow
        'Los demás tipos son 'beginEdit, endEdit --> Add, 'endEdit'', 'delete'
        CUDRegistroIngresoNota(e.EventType, CType(e.Arguments, Dictionary(Of String, Object))("data"))
    End Sub


End Class
