Imports capadatos.samm_datos

''' <summary>
''' Datos generales de la aplicación.
''' </summary>
Public NotInheritable Class Aplicacion

    ''' <summary>
    ''' La versión de la aplicación, para que los navegadores pidan de nuevo los scripts tras una actualización.
    ''' </summary>
    Public Shared Function f_str_version() As String
        Return GetType(Aplicacion).Assembly.GetName().Version.ToString()
    End Function

    ''' <summary>
    ''' La dirección base del sitio, sin barra final.
    ''' </summary>
    Public Shared Function f_str_sitioWeb() As String
        Dim l_req As HttpRequest = HttpContext.Current.Request
        Return l_req.Url.GetLeftPart(UriPartial.Authority) & l_req.ApplicationPath.TrimEnd("/"c)
    End Function

    ''' <summary>
    ''' El valor de un parámetro general de la empresa; "" cuando no está definido.
    ''' </summary>
    Public Shared Function f_str_parametroGeneral(ByVal p_str_nombre As String, ByVal p_str_grupo As String, ByVal p_str_empresa As String) As String
        Dim l_dtt As DataTable = BaseDatos.f_dtt_sql("SELECT valor FROM gen_parametro WHERE nombre=@p0 AND grupo=@p1 AND empresa=@p2", p_str_nombre, p_str_grupo, p_str_empresa)
        If l_dtt.Rows.Count = 0 Then Return ""
        Return l_dtt.Rows(0)("valor").ToString()
    End Function

End Class
