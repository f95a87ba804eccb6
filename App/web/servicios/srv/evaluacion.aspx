<%@ Page AutoEventWireup="false" Inherits="servicios_srv_evaluacion" %>
<%@ Register Src="~/controles/doc/inc_evaluaciones.ascx" TagPrefix="uc" TagName="evaluaciones" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Evaluación</title></head>
<body>
<form id="form1" runat="server">
  <uc:evaluaciones ID="evaluacion" runat="server" />
</form>
</body>
</html>
