<%@ Page AutoEventWireup="false" Inherits="forms_ort_rep_indicador" %>
<%@ Register Src="~/servicios/reporte/Firma.ascx" TagPrefix="uc" TagName="Firma" %>
<%@ Register Src="~/controles/doc/inc_evaluaciones.ascx" TagPrefix="uc" TagName="evaluaciones" %>
<%@ Register Src="~/controles/ort/ort_firmarReporte.ascx" TagPrefix="uc" TagName="firmarReporte" %>
<%@ Register Src="~/controles/general/popup.ascx" TagPrefix="uc" TagName="popup" %>
<!DOCTYPE html>
<html>
<head runat="server"><title></title></head>
<body>
<form id="form1" runat="server">
  <asp:ScriptManager ID="ScriptManager1" runat="server" />
  <asp:HyperLink ID="hyp_logoSamm" runat="server"><asp:Image ID="img_logoSamm" runat="server" ImageUrl="~/images/logo.png" /></asp:HyperLink>
  <asp:Image ID="img_sammWeb" runat="server" ImageUrl="~/images/logo.png" />
  <p><asp:Label ID="lbl_reportePublico" runat="server" /><a id="link_reportePublico" runat="server"></a></p>
  <p><asp:Label ID="lbl_ot" runat="server" /><asp:HyperLink ID="hyp_ot" runat="server" /><asp:Label ID="lbl_cmmOT" runat="server" /></p>
  <uc:firmarReporte ID="ort_firmarReporte1" runat="server" />
  <asp:UpdatePanel ID="upd_firma" runat="server"><ContentTemplate>
  <uc:evaluaciones ID="evaluacionOT" runat="server" />
  <uc:Firma ID="Firma1" runat="server" />
  <uc:popup ID="popup1" runat="server" />
  </ContentTemplate></asp:UpdatePanel>
</form>
</body>
</html>
