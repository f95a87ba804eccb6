Imports samm_logica
Imports capadatos.samm_datos
Imports samm_web

''' <summary>
''' servicios/srv/evaluacion.aspx?d=..&amp;e=..: la evaluación e del documento d (ids cifrados), para
''' una sola respuesta y sin ingreso.
''' </summary>
Partial Public Class servicios_srv_evaluacion
   Inherits FormularioASPX

   Protected WithEvents evaluacion As Global.samm_componentes.controles_doc_inc_evaluaciones

   Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
      If IsPostBack Then Return
      Dim l_seguridad As New Seguridad
      ' The links are not URL-encoded, so a "+" of the Base64 text arrives as a space.
      Dim l_int_documento As Integer = CInt(l_seguridad.f_str_desencriptar(Request.QueryString("d").Replace(" ", "+"), ""))
      evaluacion.a_int_encuestaUnica = 1
      evaluacion.a_int_ValorSeleccionado = CInt(l_seguridad.f_str_desencriptar(Request.QueryString("e").Replace(" ", "+"), ""))
      evaluacion.a_str_empresaContexto = doc_documento.f_dttdoc_documentos("id=" & l_int_documento, "", "empresa", "").Rows(0)("empresa").ToString()
      evaluacion.s_enlazar(l_int_documento)
   End Sub

End Class
