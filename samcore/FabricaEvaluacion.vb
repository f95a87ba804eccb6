''' <summary>
''' La configuración de las evaluaciones de documentos de la empresa.
''' </summary>
Public NotInheritable Class FabricaEvaluacion

    Public Shared Function f_obtenerEvaluacion(ByVal p_int_usuario As Integer, ByVal p_str_licencia As String, ByVal p_str_empresa As String) As Evaluacion
        Return New Evaluacion(p_str_empresa)
    End Function

End Class

Public Class Evaluacion

    Private ReadOnly t_str_empresa As String

    Friend Sub New(ByVal p_str_empresa As String)
        t_str_empresa = p_str_empresa
    End Sub

    ''' <summary>
    ''' El parámetro general evaluacion_personaEncuestadaRequerida = "1" de la empresa exige el nombre de
    ''' la persona encuestada.
    ''' </summary>
    Public Function f_bol_esRequeridoPersonaEncuestada() As Boolean
        Return samm_logica.Aplicacion.f_str_parametroGeneral(samm_logica.enu_config.evaluacion_personaEncuestadaRequerida.ToString(), "evaluacion", t_str_empresa) = "1"
    End Function

End Class
