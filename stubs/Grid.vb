' Stand-in for the Grid of Syncfusion Essential JS 1 for Web Forms, a commercial library that the
' package registry does not serve: only what this site uses. It renders the bound rows as an HTML
' table; Add and Edit open a dialog made from the page's edit template, and Save, like Delete,
' posts the record back and raises ServerAddRow, ServerEditRow or ServerDeleteRow.
<ParseChildren(True), PersistChildren(False)>
Public Class Grid
    Inherits WebControl
    Implements IPostBackEventHandler

    Private registros As New List(Of Dictionary(Of String, Object))

    Public Event ServerAddRow(ByVal sender As Object, ByVal e As GridEventArgs)
    Public Event ServerEditRow(ByVal sender As Object, ByVal e As GridEventArgs)
    Public Event ServerDeleteRow(ByVal sender As Object, ByVal e As GridEventArgs)

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Div)
    End Sub

    Public Property DataSource As Object

    <PersistenceMode(PersistenceMode.InnerProperty)>
    Public ReadOnly Property Columns As New List(Of Column)

    <PersistenceMode(PersistenceMode.InnerProperty)>
    Public ReadOnly Property EditSettings As New EditSettings

    <PersistenceMode(PersistenceMode.InnerProperty)>
    Public ReadOnly Property ClientSideEvents As New ClientSideEvents

    ''' <summary>
    ''' Takes the rows of DataSource, each value as the text the grid shows and the dialog edits.
    ''' </summary>
    Public Overrides Sub DataBind()
        registros = New List(Of Dictionary(Of String, Object))
        ' Only a DataTable is read here, so any other DataSource makes this cast throw, whereas
        ' the library's grid also binds lists of objects.
        For Each fila As DataRow In CType(DataSource, DataTable).Rows
            Dim registro As New Dictionary(Of String, Object)
            For Each columna As DataColumn In fila.Table.Columns
                registro(columna.ColumnName) = If(TypeOf fila(columna) Is Date, CDate(fila(columna)).ToString("yyyy-MM-dd"), Convert.ToString(fila(columna)))
            Next
            registros.Add(registro)
        Next
    End Sub

    Public Sub RaisePostBackEvent(ByVal eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
        Dim argumentos = New JavaScriptSerializer().Deserialize(Of Dictionary(Of String, Object))(eventArgument)
        Dim e As New GridEventArgs With {.EventType = CStr(argumentos("eventType")), .Arguments = argumentos}
        Select Case e.EventType
            Case "endAdd" : RaiseEvent ServerAddRow(Me, e)
            Case "endEdit" : RaiseEvent ServerEditRow(Me, e)
            Case "endDelete" : RaiseEvent ServerDeleteRow(Me, e)
        End Select
    End Sub

    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        MyBase.OnPreRender(e)
        Page.ClientScript.GetPostBackEventReference(Me, "")
        Page.ClientScript.RegisterClientScriptBlock(GetType(Grid), "Grid", Script, True)
    End Sub

    Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
        MyBase.AddAttributesToRender(writer)
        writer.AddAttribute("class", "e-grid")
        writer.AddAttribute("data-uid", UniqueID)
        writer.AddAttribute("data-template", EditSettings.DialogEditorTemplateID)
        writer.AddAttribute("data-rowselected", ClientSideEvents.RowSelected)
        writer.AddAttribute("data-actioncomplete", ClientSideEvents.ActionComplete)
        writer.AddAttribute("data-model", New JavaScriptSerializer().Serialize(New With {.dataSource = registros, .columns = Columns}))
    End Sub

    Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
        If EditSettings.AllowAdding Then writer.Write("<button type=""button"" data-action=""add"">Add</button>")
        If EditSettings.AllowEditing Then writer.Write("<button type=""button"" data-action=""edit"">Edit</button>")
        If EditSettings.AllowDeleting Then writer.Write("<button type=""button"" data-action=""delete"">Delete</button>")
        writer.Write("<table><thead><tr>")
        For Each columna As Column In Columns
            writer.Write("<th>{0}</th>", HttpUtility.HtmlEncode(columna.HeaderText))
        Next
        writer.Write("</tr></thead><tbody>")
        For Each registro In registros
            writer.Write("<tr>")
            For Each columna As Column In Columns
                writer.Write("<td>{0}</td>", HttpUtility.HtmlEncode(columna.Mostrar(CStr(registro(columna.Field)))))
            Next
            writer.Write("</tr>")
        Next
        writer.Write("</tbody></table>")
    End Sub

    ' The browser's side: a click on a row selects it; the dialog's {{:Field}} take the record's
    ' values, and Save posts its named inputs as the record.
    Private Const Script As String = "(function () {
  document.head.insertAdjacentHTML('beforeend', '<style>.e-grid tr.e-active { background: #cde; } .e-dialog { position: fixed; top: 15%; left: 30%; background: #fff; border: 1px solid #888; padding: 1em; }</style>');
  function model(grid) { return JSON.parse(grid.getAttribute('data-model')); }
  function handler(grid, name, args) { var f = window[grid.getAttribute('data-' + name)]; if (f) f(args); }
  function post(grid, type, data) { __doPostBack(grid.getAttribute('data-uid'), JSON.stringify({ eventType: type, data: data })); }
  function dialog(grid, type, record) {
    var d = document.createElement('div');
    d.className = 'e-dialog';
    d.innerHTML = document.querySelector(grid.getAttribute('data-template')).innerHTML.replace(/{{:(\w+)}}/g, function (m, field) {
      return String(record[field] || '').replace(/&/g, '&amp;').replace(/""/g, '&quot;').replace(/</g, '&lt;');
    }) + '<button type=""button"" class=""e-save"">Save</button><button type=""button"" class=""e-cancel"">Cancel</button>';
    document.body.appendChild(d);
    d.querySelector('.e-cancel').onclick = function () { d.remove(); };
    d.querySelector('.e-save').onclick = function () {
      var data = {};
      d.querySelectorAll('[name]').forEach(function (input) { data[input.name] = input.value; });
      d.remove();
      post(grid, type, data);
    };
    handler(grid, 'actioncomplete', { requestType: type == 'endAdd' ? 'add' : 'beginedit', data: record, model: model(grid) });
  }
  document.addEventListener('click', function (ev) {
    var grid = ev.target.closest('.e-grid');
    if (!grid) return;
    var rows = [].slice.call(grid.querySelectorAll('tbody tr')), tr = ev.target.closest('tbody tr'), selected = grid.querySelector('tr.e-active');
    var records = model(grid).dataSource, record = selected && records[rows.indexOf(selected)], action = ev.target.getAttribute('data-action');
    if (tr) {
      if (selected) selected.classList.remove('e-active');
      tr.classList.add('e-active');
      handler(grid, 'rowselected', { data: records[rows.indexOf(tr)] });
    }
    else if (action == 'add') dialog(grid, 'endAdd', {});
    else if (action == 'edit' && record) dialog(grid, 'endEdit', record);
    else if (action == 'delete' && record) post(grid, 'endDelete', record);
  });
})();"
End Class

Public Class EditSettings
    Public Property AllowAdding As Boolean
    Public Property AllowEditing As Boolean
    Public Property AllowDeleting As Boolean
    ''' <summary>Only "DialogTemplate" is done here.</summary>
    Public Property EditMode As String
    ''' <summary>A selector of the element that holds the dialog's template.</summary>
    Public Property DialogEditorTemplateID As String
End Class

''' <summary>Names of the page's script functions that the grid calls.</summary>
Public Class ClientSideEvents
    Public Property RowSelected As String
    Public Property ActionComplete As String
End Class
