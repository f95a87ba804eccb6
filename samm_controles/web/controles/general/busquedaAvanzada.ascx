<%@ Control AutoEventWireup="false" Inherits="samm_controles.controles_busquedaAvanzada" %>
<asp:DropDownList ID="ddl_valores" runat="server" AutoPostBack="true" />
