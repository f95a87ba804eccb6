Imports capadatos.samm_datos

''' <summary>
''' Firmas de objetos (reportes, documentos) y firmas registradas de los contactos.
''' Las respuestas son "código|texto" con el código de la enumeración respuesta.
''' </summary>
Public Interface IFirmas
    Function f_str_firmarObjeto(ByVal p_int_idObjeto As Integer, ByVal p_str_tabla As String, ByVal p_str_codigoAcceso As String, ByVal p_by_firma As Byte()) As String
    Function f_str_crearFirma(ByVal p_int_idContacto As Integer, ByVal p_str_codigoAcceso As String, ByVal p_by_firma As Byte()) As String
    Function f_dtt_consultarFirmas(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String) As DataTable
    Function f_bol_existeContactosConCodigoAcceso(ByVal p_int_idDocumento As Integer) As Boolean
End Interface

Public NotInheritable Class FabricaFirmas

    Public Shared Function f_obj_obtenerFirma(ByVal p_str_empresa As String, ByVal p_int_usuario As Integer) As IFirmas
        Return New Firmas(p_str_empresa, p_int_usuario)
    End Function

End Class

Friend Class Firmas
    Implements IFirmas

    ''' <summary>
    ''' La firma registrada de un contacto es la fila de gen_firma con tabla ter_contacto e idobjeto el contacto.
    ''' </summary>
    Private Const c_str_tablaContacto As String = "ter_contacto"

    Private ReadOnly t_str_empresa As String
    Private ReadOnly t_int_usuario As Integer

    Public Sub New(ByVal p_str_empresa As String, ByVal p_int_usuario As Integer)
        t_str_empresa = p_str_empresa
        t_int_usuario = p_int_usuario
    End Sub

    ''' <summary>
    ''' Con imagen, la guarda como firma del objeto; sin imagen, firma con la firma registrada del
    ''' contacto cuyo código de acceso es p_str_codigoAcceso.
    ''' </summary>
    Public Function f_str_firmarObjeto(ByVal p_int_idObjeto As Integer, ByVal p_str_tabla As String, ByVal p_str_codigoAcceso As String, ByVal p_by_firma As Byte()) As String Implements IFirmas.f_str_firmarObjeto
        Dim l_int_contacto As Integer = 0
        If p_by_firma Is Nothing Then
            Dim l_dtt As DataTable = BaseDatos.f_dtt_sql("SELECT c.id, f.firma FROM ter_contacto c JOIN gen_firma f ON f.tabla=@p1 AND f.idobjeto=c.id WHERE c.codigoAcceso=@p0 AND c.codigoAcceso<>''", p_str_codigoAcceso, c_str_tablaContacto)
            If l_dtt.Rows.Count = 0 Then Return respuesta.fallo.ToString() & "|Código de acceso no válido"
            l_int_contacto = CInt(l_dtt.Rows(0)("id"))
            p_by_firma = CType(l_dtt.Rows(0)("firma"), Byte())
        End If
        Return f_str_guardarFirma(p_int_idObjeto, p_str_tabla, l_int_contacto, p_by_firma)
    End Function

    ''' <summary>
    ''' Registra (o reemplaza) la firma dibujada del contacto y le asigna el código de acceso. Los
    ''' fallos traen una clave de res_mensajes como texto.
    ''' </summary>
    Public Function f_str_crearFirma(ByVal p_int_idContacto As Integer, ByVal p_str_codigoAcceso As String, ByVal p_by_firma As Byte()) As String Implements IFirmas.f_str_crearFirma
        Dim l_obj_contacto As New ter_contacto(p_int_idContacto, t_int_usuario)
        If l_obj_contacto.a_int_id = 0 Then Return respuesta.fallo.ToString() & "|contactoNoExiste"
        If p_str_codigoAcceso = "" Then Return respuesta.fallo.ToString() & "|contraseñaVacia"

        l_obj_contacto.a_str_codigoAcceso = p_str_codigoAcceso
        If l_obj_contacto.f_strActualizar(Nothing) <> "" Then Return respuesta.fallo.ToString() & "|errorGuardarFirma"
        BaseDatos.f_obj_ejecutar(Nothing, "DELETE FROM gen_firma WHERE tabla=@p0 AND idobjeto=@p1", c_str_tablaContacto, p_int_idContacto)
        Return f_str_guardarFirma(p_int_idContacto, c_str_tablaContacto, p_int_idContacto, p_by_firma)
    End Function

    Private Function f_str_guardarFirma(ByVal p_int_idObjeto As Integer, ByVal p_str_tabla As String, ByVal p_int_contacto As Integer, ByVal p_by_firma As Byte()) As String
        Dim l_obj_firma As New gen_firma(0, t_int_usuario)
        l_obj_firma.a_int_idobjeto = p_int_idObjeto
        l_obj_firma.a_str_tabla = p_str_tabla
        l_obj_firma.a_int_id_contacto = p_int_contacto
        l_obj_firma.a_by_firma = p_by_firma
        l_obj_firma.a_dat_fecha = Now
        If l_obj_firma.f_strInsertar("", t_str_empresa, Nothing) <> "" Then Return respuesta.fallo.ToString() & "|errorGuardarFirma"
        Return respuesta.accesoDenegado.ToString() & "|" & l_obj_firma.a_int_id
    End Function

    Public Function f_dtt_consultarFirmas(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String) As DataTable Implements IFirmas.f_dtt_consultarFirmas
        Return gen_firma.f_dttgen_firmas(p_str_filtro, p_str_orden, p_str_campos, t_str_empresa)
    End Function

    ''' <summary>
    ''' Si algún contacto del cliente (tercero) del documento tiene código de acceso.
    ''' </summary>
    Public Function f_bol_existeContactosConCodigoAcceso(ByVal p_int_idDocumento As Integer) As Boolean Implements IFirmas.f_bol_existeContactosConCodigoAcceso
        Return BaseDatos.f_dtt_sql("SELECT c.id FROM ter_contacto c JOIN doc_documento d ON d.id_tercero=c.id_tercero WHERE d.id=@p0 AND ifnull(c.codigoAcceso,'')<>''", p_int_idDocumento).Rows.Count > 0
    End Function

End Class
