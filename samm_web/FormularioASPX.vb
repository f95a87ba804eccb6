''' <summary>
''' Página base de los formularios del sitio.
''' </summary>
Public Class FormularioASPX
    Inherits Page

    Public popup As samm_controles.popup

    ''' <summary>
    ''' Las claves dadas que trae el query string, con sus valores.
    ''' </summary>
    Public Function f_dic_parametros(ByVal ParamArray p_arr_claves() As String) As Dictionary(Of String, String)
        Dim l_dic As New Dictionary(Of String, String)
        For Each l_str_clave As String In p_arr_claves
            If Request.QueryString(l_str_clave) IsNot Nothing Then l_dic(l_str_clave) = Request.QueryString(l_str_clave)
        Next
        Return l_dic
    End Function

End Class
