Public NotInheritable Class Aplicacion

    ''' <summary>
    ''' Un texto del archivo de recursos global del sitio (App_GlobalResources); "" cuando falta.
    ''' </summary>
    Public Shared Function f_str_textoRecurso(ByVal p_str_archivo As String, ByVal p_str_clave As String) As String
        Try
            Return CStr(HttpContext.GetGlobalResourceObject(p_str_archivo, p_str_clave)) & ""
        Catch ex As System.Resources.MissingManifestResourceException
            Return ""
        End Try
    End Function

End Class
