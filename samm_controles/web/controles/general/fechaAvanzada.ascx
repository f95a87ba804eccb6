<%@ Control AutoEventWireup="false" Inherits="samm_controles.controles_general_fechaAvanzada" %>
<asp:TextBox ID="txt_fecha" runat="server" placeholder="aaaa-mm-dd" />
