<%@ Page Language="C#" AutoEventWireup="false" Inherits="GridMasterDetailsCRUD._Default" %>
<%@ Register TagPrefix="ej" Namespace="Syncfusion.JavaScript.Web" Assembly="Syncfusion.EJ.Web" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>Registros de ingreso</title>
    <script>
        var registroActual = null;

        function siguienteId(model, campo) {
            return Math.max.apply(null, model.dataSource.map(function (r) { return +r[campo] || 0; }).concat(0)) + 1;
        }

        function registroSeleccionado(args) {
            registroActual = args.data;
        }

        function registroAccion(args) {
            if (args.requestType == 'add') document.getElementById('IdRegistro').value = siguienteId(args.model, 'IdRegistro');
        }

        function notaAccion(args) {
            var tipo = document.getElementById('IdTipo'), lista = document.getElementById('ListaTipo');
            if (args.requestType == 'add') {
                document.getElementById('IdNota').value = siguienteId(args.model, 'IdNota');
                document.getElementById('IdRegistro2').value = registroActual ? registroActual.IdRegistro : '';
            }
            args.model.columns[0].DataSource.forEach(function (t) { lista.add(new Option(t.Descripcion, t.Id, false, t.Id == tipo.value)); });
            lista.onchange = function () {
                tipo.value = lista.value;
                document.getElementById('TipoNota').value = lista.options[lista.selectedIndex].text;
            };
            lista.onchange();
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />

        <h3>Registros de ingreso</h3>
        <asp:UpdatePanel ID="UpdatePanel2" runat="server">
            <ContentTemplate>
                <ej:Grid ID="RegistroIngresoGrid" runat="server">
                    <Columns>
                        <ej:Column Field="IdRegistro" HeaderText="Id" />
                        <ej:Column Field="FechaRegistro" HeaderText="Fecha registro" />
                        <ej:Column Field="Diagnostico" HeaderText="Diagnóstico" />
                        <ej:Column Field="Procedimiento" HeaderText="Procedimiento" />
                        <ej:Column Field="Medico" HeaderText="Médico" />
                        <ej:Column Field="FechaProcedimiento" HeaderText="Fecha procedimiento" />
                    </Columns>
                    <EditSettings AllowAdding="true" AllowEditing="true" AllowDeleting="true" EditMode="DialogTemplate" DialogEditorTemplateID="#RegistroIngresoTemplate" />
                    <ClientSideEvents RowSelected="registroSeleccionado" ActionComplete="registroAccion" />
                </ej:Grid>
            </ContentTemplate>
        </asp:UpdatePanel>

        <h3>Notas</h3>
        <asp:UpdatePanel ID="UpdatePanel3" runat="server">
            <ContentTemplate>
                <ej:Grid ID="RegistroIngresoNotaGrid" runat="server">
                    <Columns>
                        <ej:Column Field="IdTipo" HeaderText="Tipo" ForeignKeyField="Id" ForeignKeyValue="Descripcion" />
                        <ej:Column Field="IdRegistro" HeaderText="Registro" />
                        <ej:Column Field="FechaNota" HeaderText="Fecha" />
                        <ej:Column Field="Usuario" HeaderText="Usuario" />
                    </Columns>
                    <EditSettings AllowAdding="true" AllowEditing="true" AllowDeleting="true" EditMode="DialogTemplate" DialogEditorTemplateID="#RegistroIngresoNotaTemplate" />
                    <ClientSideEvents ActionComplete="notaAccion" />
                </ej:Grid>
            </ContentTemplate>
        </asp:UpdatePanel>

        <ej:Dialog ID="RegistroIngresoNotaArchivos" runat="server" style="display: none" />
        <ej:Dialog ID="RegistroIngresoNotaObservaciones" runat="server" style="display: none" />

        <template id="RegistroIngresoTemplate">
            <asp:HiddenField ID="IdRegistro" runat="server" Value="{{:IdRegistro}}" />
            <asp:HiddenField ID="IdSolicitud" runat="server" Value="{{:IdSolicitud}}" />
            <asp:HiddenField ID="TieneAlta" runat="server" Value="{{:TieneAlta}}" />
            <asp:HiddenField ID="FechaAlta" runat="server" Value="{{:FechaAlta}}" />
            <asp:HiddenField ID="IdDiagnostico" runat="server" Value="{{:IdDiagnostico}}" />
            <asp:HiddenField ID="CodigoCPT" runat="server" Value="{{:CodigoCPT}}" />
            <asp:HiddenField ID="CodPres" runat="server" Value="{{:CodPres}}" />
            <table>
                <tr><td>Fecha registro</td><td><asp:TextBox ID="FechaRegistro" runat="server" Text="{{:FechaRegistro}}" /></td></tr>
                <tr><td>Diagnóstico</td><td><asp:TextBox ID="Diagnostico" runat="server" Text="{{:Diagnostico}}" /></td></tr>
                <tr><td>Procedimiento</td><td><asp:TextBox ID="Procedimiento" runat="server" Text="{{:Procedimiento}}" /></td></tr>
                <tr><td>Médico</td><td><asp:TextBox ID="Medico" runat="server" Text="{{:Medico}}" /></td></tr>
                <tr><td>Fecha procedimiento</td><td><asp:TextBox ID="FechaProcedimiento" runat="server" Text="{{:FechaProcedimiento}}" /></td></tr>
            </table>
        </template>

        <template id="RegistroIngresoNotaTemplate">
            <asp:HiddenField ID="IdNota" runat="server" Value="{{:IdNota}}" />
            <asp:HiddenField ID="IdRegistro2" runat="server" Value="{{:IdRegistro}}" />
            <asp:HiddenField ID="IdUsuario" runat="server" Value="{{:IdUsuario}}" />
            <asp:HiddenField ID="Usuario" runat="server" Value="{{:Usuario}}" />
            <asp:HiddenField ID="IdTipo" runat="server" Value="{{:IdTipo}}" />
            <table>
                <tr><td>Tipo</td><td><select id="ListaTipo"></select> <asp:TextBox ID="TipoNota" runat="server" ReadOnly="true" Text="{{:TipoNota}}" /></td></tr>
                <tr><td>Fecha</td><td><asp:TextBox ID="FechaNota" runat="server" Text="{{:FechaNota}}" /></td></tr>
            </table>
        </template>
    </form>
</body>
</html>
