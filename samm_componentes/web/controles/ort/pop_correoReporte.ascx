<%@ Control AutoEventWireup="false" Inherits="samm_componentes.controles_ort_pop_correoReporte" %>
<p>Correos (separados por ;) <asp:TextBox ID="txt_correos" runat="server" Columns="50" /></p>
<asp:Button ID="btn_enviar" runat="server" Text="Enviar" CausesValidation="false" />
<asp:Label ID="lbl_mensaje" runat="server" CssClass="mensaje" />
