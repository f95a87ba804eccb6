<%@ Control AutoEventWireup="false" Inherits="samm_componentes.controles_ort_ort_firmarReporte" %>
<h2>Firma del reporte</h2>
