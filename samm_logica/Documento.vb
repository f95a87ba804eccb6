Imports capadatos.samm_datos

''' <summary>
''' Reglas de estado de los documentos (doc_reglaEstado: qué rol pasa de qué estado a cuál).
''' </summary>
Public Class Documento

    ''' <summary>
    ''' Los estados (columna id) a los que el rol puede pasar el documento desde su estado actual.
    ''' </summary>
    Public Shared Function f_dtt_estadosDocumentoActual(ByVal p_int_idDocumento As Integer, ByVal p_int_usuario As Integer, ByVal p_str_empresa As String, ByVal p_int_rol As Integer) As DataTable
        Return BaseDatos.f_dtt_sql("SELECT r.id_estadoDestino AS id FROM doc_reglaEstado r JOIN doc_documento d ON d.id_estadoTipoDocumento=r.id_estadoOrigen WHERE d.id=@p0 AND r.id_rol=@p1", p_int_idDocumento, p_int_rol)
    End Function

    ''' <summary>
    ''' Pasa el documento al estado p_int_idEstado si alguna regla permite ese paso desde su estado
    ''' actual. Responde "" si lo hizo, si no el motivo. Las opciones restantes no cambian el paso.
    ''' </summary>
    Public Function f_str_cambiarEstadoDocumento(ByVal p_obj_documento As doc_documento, ByVal p_int_idEstado As Integer, ByVal p_str_empresa As String, ByVal p_str_licencia As String, ByVal p_int_usuario As Integer, ByVal ParamArray p_arr_opciones() As Object) As String
        If BaseDatos.f_dtt_sql("SELECT id FROM doc_reglaEstado WHERE id_estadoOrigen=@p0 AND id_estadoDestino=@p1", p_obj_documento.a_int_id_estadoTipoDocumento, p_int_idEstado).Rows.Count = 0 Then
            Return "Cambio de estado no permitido"
        End If
        p_obj_documento.a_int_id_estadoTipoDocumento = p_int_idEstado
        Return p_obj_documento.f_strActualizar(Nothing)
    End Function

End Class
