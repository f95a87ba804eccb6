<%@ Page AutoEventWireup="false" Inherits="stubs.forms_publica_ingreso" %>
<%-- STAND-IN for the sign-in service: the session takes the values as typed. --%>
<!DOCTYPE html>
<html><head><title>Ingreso</title></head>
<body><form id="form1" runat="server">
  <p>Usuario <asp:TextBox ID="txt_usuario" runat="server" /></p>
  <p>Empresa <asp:TextBox ID="txt_empresa" runat="server" /></p>
  <p>Rol <asp:TextBox ID="txt_rol" runat="server" /></p>
  <p>Licencia <asp:TextBox ID="txt_licencia" runat="server" /></p>
  <asp:Button ID="btn_ingresar" runat="server" Text="Ingresar" />
  <asp:Label ID="lbl_mensaje" runat="server" />
</form></body></html>
