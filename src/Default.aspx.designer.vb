Partial Public Class _Default

    '''<summary>
    '''UpdatePanel2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UpdatePanel2 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''RegistroIngresoGrid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents RegistroIngresoGrid As Global.Syncfusion.JavaScript.Web.Grid

    '''<summary>
    '''UpdatePanel3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UpdatePanel3 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''RegistroIngresoNotaGrid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents RegistroIngresoNotaGrid As Global.Syncfusion.JavaScript.Web.Grid

    '''<summary>
    '''RegistroIngresoNotaArchivos control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents RegistroIngresoNotaArchivos As Global.Syncfusion.JavaScript.Web.Dialog

    '''<summary>
    '''RegistroIngresoNotaObservaciones control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents RegistroIngresoNotaObservaciones As Global.Syncfusion.JavaScript.Web.Dialog

    '''<summary>
    '''IdRegistro control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents IdRegistro As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''IdSolicitud control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents IdSolicitud As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''TieneAlta control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TieneAlta As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''FechaAlta control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents FechaAlta As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''FechaRegistro control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents FechaRegistro As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FechaProcedimiento control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents FechaProcedimiento As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Diagnostico control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Diagnostico As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''IdDiagnostico control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents IdDiagnostico As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''Procedimiento control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Procedimiento As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CodigoCPT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CodigoCPT As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''Medico control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Medico As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CodPres control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CodPres As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''IdNota control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents IdNota As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''IdRegistro2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents IdRegistro2 As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''IdUsuario control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents IdUsuario As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''Usuario control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Usuario As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''TipoNota control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TipoNota As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''IdTipo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents IdTipo As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''FechaNota control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents FechaNota As Global.System.Web.UI.WebControls.TextBox
End Class
