<%@ Control AutoEventWireup="false" Inherits="samm_componentes.servicios_reporte_Firma" %>
<div class="firma">
  <asp:Label ID="lblMensaje" runat="server" CssClass="mensaje" />
  <asp:Label ID="lbl_mensajeConfiguracion" runat="server" CssClass="mensaje" />
  <div id="firmaEscrita" runat="server">
    <canvas class="firma" width="400" height="150" style="border:1px solid #999;touch-action:none"></canvas>
    <input type="hidden" id="hdd_image" runat="server" />
    <p>Nombre <asp:TextBox ID="txt_nombre" runat="server" /></p>
    <p><asp:Label ID="lbl_contraseña" runat="server" AssociatedControlID="txt_contraseña" />
      <asp:TextBox ID="txt_contraseña" runat="server" TextMode="Password" />
      <asp:RequiredFieldValidator ID="rfvContrasena" runat="server" ControlToValidate="txt_contraseña" ValidationGroup="registro" Text="*" /></p>
    <p><asp:Label ID="lbl_confirmarContraseña" runat="server" AssociatedControlID="txt_confirmarContraseña" />
      <asp:TextBox ID="txt_confirmarContraseña" runat="server" TextMode="Password" />
      <asp:RequiredFieldValidator ID="rfvContrasenaConfirmar" runat="server" ControlToValidate="txt_confirmarContraseña" ValidationGroup="registro" Text="*" /></p>
    <asp:ValidationSummary ID="vls_login" runat="server" ValidationGroup="registro" />
    <asp:Button ID="imb_guardarCodigo" runat="server" Text="Guardar firma" ValidationGroup="registro" />
    <asp:Button ID="btn_limpiarfirma" runat="server" Text="Limpiar" CausesValidation="false" OnClientClick="limpiarFirma(); return false;" />
    <asp:CheckBox ID="chk_envioCorreo" runat="server" />
    <asp:Button ID="bti_guardar" runat="server" Text="Firmar" CausesValidation="false" />
    <asp:Button ID="bti_limpiar" runat="server" Text="Limpiar" CausesValidation="false" OnClientClick="limpiarFirma(); return false;" />
  </div>
  <div id="firmaCodigo" runat="server">
    <asp:Label ID="lbl_codigoUsuario" runat="server" AssociatedControlID="txt_codigoUsuario" />
    <asp:TextBox ID="txt_codigoUsuario" runat="server" />
    <asp:Button ID="probarCodigo" runat="server" Text="Firmar" CausesValidation="false" />
    <asp:CheckBox ID="chk_envioCorreo2" runat="server" />
    <asp:Label ID="lbl_errorCodigo" runat="server" CssClass="mensaje" />
  </div>
</div>
