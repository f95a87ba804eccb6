Imports capadatos.samm_datos

''' <summary>
''' Permisos del perfil (seg_permiso: pantalla y permiso por perfil) y cifrado de textos.
''' </summary>
Public Class Seguridad

    ''' <summary>
    ''' Keys of the form "pantalla|permiso" in lower case; only s_setPermisos fills it, so until it
    ''' runs every check answers False.
    ''' </summary>
    Private ReadOnly t_lst_permisos As New List(Of String)

    Public Sub s_setPermisos(ByVal p_int_perfil As Integer)
        ' Clearing first means a change of profile drops the previous profile's permissions
        ' instead of adding to them.
        t_lst_permisos.Clear()
        For Each l_fila As DataRow In BaseDatos.f_dtt_sql("SELECT pantalla, permiso FROM seg_permiso WHERE id_perfil=@p0", p_int_perfil).Rows
            t_lst_permisos.Add((l_fila("pantalla") & "|" & l_fila("permiso")).ToLower())
        Next
    End Sub

    Public Function f_bln_tienePermiso(ByVal p_str_pantalla As String, ByVal p_str_permiso As String) As Boolean
        ' Lower-casing both sides makes the match ignore case: ("INC_Evaluaciones",
        ' "verSolucionEvaluacion") finds the stored "inc_evaluaciones|versolucionevaluacion".
        Return t_lst_permisos.Contains((p_str_pantalla & "|" & p_str_permiso).ToLower())
    End Function

    Public Function f_str_encriptar(ByVal p_str_texto As String, ByVal p_str_clave As String) As String
        Return FabricaCriptografia.f_obj_obtenerCriptografia().f_str_encriptar(p_str_texto, p_str_clave)
    End Function

    Public Function f_str_desencriptar(ByVal p_str_texto As String, ByVal p_str_clave As String) As String
        Return New Criptografia().f_str_desencriptar(p_str_texto, p_str_clave)
    End Function

End Class
