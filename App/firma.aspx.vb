Imports samm_web

''' <summary>
''' forms/general/firma.aspx?con=N[&amp;er=clave]: registro de la firma del contacto N.
''' </summary>
Partial Public Class forms_general_firma
   Inherits FormularioASPX

   Protected WithEvents Firma1 As Global.samm_componentes.servicios_reporte_Firma

   ''' <summary>
   ''' Runs during Init, before the page's Load, so Firma1 already holds the con and er query keys
   ''' and the current user, company and role when the rest of its page life cycle starts.
   ''' </summary>
   Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
      Firma1.a_dic_keyParametros = f_dic_parametros("con", "er")
      Firma1.a_int_idUsuarioActual = web.f_int_usuarioActual()
      Firma1.a_str_empresaActual = web.f_str_empresaActual()
      Firma1.a_str_rolActual = web.f_str_rolActual()
   End Sub

End Class
