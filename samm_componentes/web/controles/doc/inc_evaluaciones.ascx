<%@ Control AutoEventWireup="false" Inherits="samm_componentes.controles_doc_inc_evaluaciones" %>
<%@ Register Src="~/controles/general/busquedaAvanzada.ascx" TagPrefix="uc" TagName="busqueda" %>
<%@ Register Src="~/controles/general/fechaAvanzada.ascx" TagPrefix="uc" TagName="fecha" %>
<%@ Register Src="~/controles/general/textoAvanzado.ascx" TagPrefix="uc" TagName="texto" %>
<%@ Register TagPrefix="samm" Namespace="controles" Assembly="samm_controles" %>
<div class="evaluacion">
  <asp:Label ID="lbl_check" runat="server" Text="Evaluación" />
  <uc:busqueda ID="bus_evaluacion" runat="server" a_str_tabla="doc_evaluacion" a_str_campoTexto="evaluacion" />
  <table>
    <tr><td><asp:Label ID="Label2" runat="server" Text="Fecha" /></td><td><uc:fecha ID="fecFecha" runat="server" /></td></tr>
    <tr><td id="td_personaEncuestada" runat="server"><asp:Label ID="Label3" runat="server" Text="Persona encuestada" />
        <asp:TextBox ID="txtPersonaEncuestada" runat="server" />
        <asp:RequiredFieldValidator ID="rfv_personaEncuestada" runat="server" ControlToValidate="txtPersonaEncuestada" ErrorMessage="Persona encuestada" Text="*" /></td></tr>
  </table>
  <asp:DataList ID="dtlDatos" runat="server">
    <ItemTemplate>
      <asp:Label ID="lbl_id" runat="server" Text='<%# Eval("id") %>' style="display:none" />
      <asp:Label ID="lbl_pregunta" runat="server" Text='<%# Eval("pregunta") %>' />
      <asp:RadioButtonList ID="rblOpciones" runat="server" />
    </ItemTemplate>
  </asp:DataList>
  <asp:Label ID="lbl_observaciones" runat="server" Text="Observaciones" />
  <uc:texto ID="tbox_observaciones" runat="server" />
  <asp:Label ID="lbl_RealizarEncuestaLink" runat="server" />
  <asp:ValidationSummary ID="vlsFormulario" runat="server" />
  <samm:BotonImagen ID="btiAceptar" runat="server" ImageUrl="~/images/aceptar.png" AlternateText="Aceptar" />
  <asp:Label ID="lbl_mensaje" runat="server" CssClass="mensaje" />
</div>
