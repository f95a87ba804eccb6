''' <summary>
''' Datos de la sesión que llenó el ingreso (usuario, empresa, rol, licencia) y servicios del sitio.
''' </summary>
Public Module web

    Private Function f_str_sesion(ByVal p_str_clave As String) As String
        If HttpContext.Current.Session Is Nothing Then Return ""
        Return CStr(HttpContext.Current.Session(p_str_clave)) & ""
    End Function

    ''' <summary>
    ''' True cuando la sesión dada no tiene un usuario que haya ingresado.
    ''' </summary>
    Public Function f_bln_sesionVencida(ByVal p_str_idSesion As String) As Boolean
        Return HttpContext.Current.Session Is Nothing OrElse HttpContext.Current.Session.SessionID <> p_str_idSesion OrElse f_int_usuarioActual() <= 0
    End Function

    Public Function f_str_sitioWeb() As String
        Return samm_logica.Aplicacion.f_str_sitioWeb()
    End Function

    Public Function f_str_textoDesdeArchivoRecurso(ByVal p_str_archivo As String, ByVal p_str_clave As String) As String
        Return samcore.Aplicacion.f_str_textoRecurso(p_str_archivo, p_str_clave)
    End Function

    ''' <summary>
    ''' La licencia de la sesión; la opción no cambia el valor.
    ''' </summary>
    Public Function f_str_licencia(Optional ByVal p_bol_opcion As Boolean = False) As String
        Return f_str_sesion("licencia")
    End Function

    ''' <summary>
    ''' La empresa de la sesión; todas las tablas están en la misma base, así que la tabla no la cambia.
    ''' </summary>
    Public Function f_str_empresaActual(Optional ByVal p_str_tabla As String = "") As String
        Return f_str_sesion("empresa")
    End Function

    Public Function f_int_usuarioActual() As Integer
        Return CInt(Val(f_str_sesion("usuario")))
    End Function

    ''' <summary>
    ''' El rol de la sesión como texto numérico; "0" sin sesión.
    ''' </summary>
    Public Function f_str_rolActual() As String
        Return CStr(CInt(Val(f_str_sesion("rol"))))
    End Function

    ''' <summary>
    ''' El reporte p_str_reporte del registro p_int_id en PDF.
    ''' </summary>
    Public Function f_by_reporte(ByVal p_int_id As Integer, ByVal p_str_reporte As String) As Byte()
        Return stubs.Renderizador.f_by_pdf(p_str_reporte, p_int_id)
    End Function

End Module
