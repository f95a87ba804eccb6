<%@ Control AutoEventWireup="false" Inherits="samm_controles.controles_general_popup" %>
<asp:Panel ID="pnl_popup" runat="server" CssClass="popup" style="position:fixed;top:10%;left:20%;right:20%;background:#fff;border:1px solid #666;padding:1em">
  <asp:Image ID="img_logo" runat="server" ImageUrl="~/images/logo.png" />
  <h3><asp:Label ID="lbl_titulo" runat="server" /></h3>
  <asp:PlaceHolder ID="plh_control" runat="server" />
</asp:Panel>
