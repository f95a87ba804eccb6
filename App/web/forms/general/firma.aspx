<%@ Page AutoEventWireup="false" Inherits="forms_general_firma" %>
<%@ Register Src="~/servicios/reporte/Firma.ascx" TagPrefix="uc" TagName="Firma" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Firma</title></head>
<body>
<form id="form1" runat="server">
  <asp:ScriptManager ID="ScriptManager1" runat="server" />
  <uc:Firma ID="Firma1" runat="server" />
</form>
</body>
</html>
