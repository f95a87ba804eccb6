Option Strict On
Option Explicit On


Partial Public Class servicios_reporte_Firma

    '''<summary>
    '''lbl_contraseña control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_contraseña As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txt_contraseña control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txt_contraseña As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvContrasena control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvContrasena As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''lbl_confirmarContraseña control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_confirmarContraseña As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txt_confirmarContraseña control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txt_confirmarContraseña As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvContrasenaConfirmar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvContrasenaConfirmar As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''imb_guardarCodigo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents imb_guardarCodigo As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btn_limpiarfirma control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_limpiarfirma As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''vls_login control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents vls_login As Global.System.Web.UI.WebControls.ValidationSummary

    '''<summary>
    '''lblMensaje control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblMensaje As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''bti_guardar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents bti_guardar As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''bti_limpiar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents bti_limpiar As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''lbl_mensajeConfiguracion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_mensajeConfiguracion As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chk_envioCorreo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chk_envioCorreo As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''hdd_image control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdd_image As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''txt_nombre control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txt_nombre As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''firmaEscrita control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents firmaEscrita As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lbl_codigoUsuario control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_codigoUsuario As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txt_codigoUsuario control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txt_codigoUsuario As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''probarCodigo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents probarCodigo As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''chk_envioCorreo2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chk_envioCorreo2 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''firmaCodigo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents firmaCodigo As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lbl_errorCodigo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_errorCodigo As Global.System.Web.UI.WebControls.Label
End Class
