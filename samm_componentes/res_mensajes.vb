Namespace Global.Resources

    ''' <summary>
    ''' Acceso con nombre a los textos del recurso global res_mensajes del sitio. Es Friend para no chocar
    ''' con la clase que el sitio compila de App_GlobalResources.
    ''' </summary>
    Friend NotInheritable Class res_mensajes

        Public Shared ReadOnly Property actualizacionSatisfactoria() As String
            Get
                Return samm_web.web.f_str_textoDesdeArchivoRecurso("res_mensajes", "actualizacionSatisfactoria")
            End Get
        End Property

    End Class

End Namespace
