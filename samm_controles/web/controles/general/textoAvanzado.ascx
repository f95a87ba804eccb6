<%@ Control AutoEventWireup="false" Inherits="samm_controles.controles_general_textoAvanzado" %>
<asp:TextBox ID="txt_texto" runat="server" TextMode="MultiLine" Rows="3" />
