Namespace samm_datos

    ''' <summary>
    ''' A row of gen_firma. Its columns come from the property names after their second underscore:
    ''' idobjeto, tabla, id_contacto, firma and fecha.
    ''' </summary>
    Public Class gen_firma
        Inherits Registro

        Public Property a_int_idobjeto As Integer
        Public Property a_str_tabla As String
        Public Property a_int_id_contacto As Integer
        ''' <summary>
        ''' Byte() properties skip Convert.ChangeType when they are loaded and are sent as
        ''' DbType.Binary parameters.
        ''' </summary>
        Public Property a_by_firma As Byte()
        Public Property a_dat_fecha As Date

        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_usuario As Integer)
            MyBase.New("gen_firma", p_int_id, p_int_usuario)
        End Sub

        ''' <summary>
        ''' The filter, order and fields go into the SQL exactly as given. A leading "top N" in the
        ''' fields becomes LIMIT N, so "top 1 firma" reads the firma column of one row.
        ''' </summary>
        Public Shared Function f_dttgen_firmas(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            Return BaseDatos.f_dtt_consultar("gen_firma", p_str_filtro, p_str_orden, p_str_campos, p_str_empresa)
        End Function
    End Class

    ''' <summary>
    ''' Only three columns are mapped, so an update rewrites only those and id_usuario.
    ''' </summary>
    Public Class doc_documento
        Inherits Registro

        Public Property a_int_id_subtipoDocumento As Integer
        Public Property a_int_id_estadoTipoDocumento As Integer
        Public Property a_int_id_tercero As Integer

        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_usuario As Integer)
            MyBase.New("doc_documento", p_int_id, p_int_usuario)
        End Sub

        ''' <summary>
        ''' For example, filter "id=5" with fields "empresa" builds SELECT empresa FROM
        ''' doc_documento WHERE id=5.
        ''' </summary>
        Public Shared Function f_dttdoc_documentos(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            Return BaseDatos.f_dtt_consultar("doc_documento", p_str_filtro, p_str_orden, p_str_campos, p_str_empresa)
        End Function
    End Class

    ''' <summary>
    ''' Las cotizaciones, requisiciones y órdenes de compra son filas de doc_documento.
    ''' </summary>
    Public Class doc_documento_cotizacion
        Inherits doc_documento

        ''' <summary>
        ''' Adds no columns and forwards to doc_documento, so it reads and writes the same table and
        ''' fields.
        ''' </summary>
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_usuario As Integer)
            MyBase.New(p_int_id, p_int_usuario)
        End Sub
    End Class

    ''' <summary>
    ''' The constructor always passes id 0 to Registro, so no row is loaded and the object is only
    ''' useful for an insert.
    ''' </summary>
    Public Class gen_archivo
        Inherits Registro

        Public Property a_int_idObjeto As Integer
        Public Property a_str_archivo As String
        ''' <summary>
        ''' It is named a_str_ but typed Byte(). The type, not the name prefix, makes it load
        ''' unconverted and save as binary, to the column archivoBinario.
        ''' </summary>
        Public Property a_str_archivoBinario As Byte()
        Public Property a_str_descripcion As String
        ''' <summary>
        ''' The column is archivo_codigo, because only the first two underscores are stripped from
        ''' the name.
        ''' </summary>
        Public Property a_str_archivo_codigo As String
        Public Property a_str_tabla As String

        Public Sub New(ByVal p_int_usuario As Integer)
            MyBase.New("gen_archivo", 0, p_int_usuario)
        End Sub
    End Class

    ''' <summary>
    ''' A row of doc_documento_evaluacion that links a document to an evaluation, with the date, the
    ''' person surveyed and observations.
    ''' </summary>
    Public Class doc_documento_evaluacion
        Inherits Registro

        Public Property a_int_id_documento As Integer
        Public Property a_int_id_evaluacion As Integer
        ''' <summary>
        ''' It maps to the column fechaEncuesta_ff.
        ''' </summary>
        Public Property a_dat_fechaEncuesta_ff As Date
        Public Property a_str_personaEncuestada As String
        Public Property a_str_observaciones As String

        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_usuario As Integer)
            MyBase.New("doc_documento_evaluacion", p_int_id, p_int_usuario)
        End Sub

        Public Shared Function f_dttdoc_documento_evaluaciones(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            Return BaseDatos.f_dtt_consultar("doc_documento_evaluacion", p_str_filtro, p_str_orden, p_str_campos, p_str_empresa)
        End Function
    End Class

    ''' <summary>
    ''' A row of doc_documento_opcionRespuesta that holds the document, question and option ids.
    ''' </summary>
    Public Class doc_documento_opcionRespuesta
        Inherits Registro

        Public Property a_int_id_documento As Integer
        Public Property a_int_id_pregunta As Integer
        Public Property a_int_id_opcionRespuesta As Integer

        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_usuario As Integer)
            MyBase.New("doc_documento_opcionRespuesta", p_int_id, p_int_usuario)
        End Sub

        Public Shared Function f_dttdoc_documento_opcionRespuestas(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            Return BaseDatos.f_dtt_consultar("doc_documento_opcionRespuesta", p_str_filtro, p_str_orden, p_str_campos, p_str_empresa)
        End Function
    End Class

    ''' <summary>
    ''' Only id_perfil is mapped, so a loaded row exposes just that and its id.
    ''' </summary>
    Public Class seg_usuario
        Inherits Registro

        Public Property a_int_id_perfil As Integer

        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_usuario As Integer)
            MyBase.New("seg_usuario", p_int_id, p_int_usuario)
        End Sub
    End Class

    ''' <summary>
    ''' A row of ter_contacto with the tercero id, a name and an access code.
    ''' </summary>
    Public Class ter_contacto
        Inherits Registro

        Public Property a_int_id_tercero As Integer
        Public Property a_str_nombre As String
        Public Property a_str_codigoAcceso As String

        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_usuario As Integer)
            MyBase.New("ter_contacto", p_int_id, p_int_usuario)
        End Sub
    End Class

    ''' <summary>
    ''' Se consulta por la vista que añade el número y el prefijo del documento de la OT.
    ''' </summary>
    Public NotInheritable Class ort_programacion
        ''' <summary>
        ''' A query wrapper only, with no row object. It reads from v_ort_programacion, not from a
        ''' table of its own name.
        ''' </summary>
        Public Shared Function f_dttort_programaciones(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            Return BaseDatos.f_dtt_consultar("v_ort_programacion", p_str_filtro, p_str_orden, p_str_campos, p_str_empresa)
        End Function
    End Class

    ''' <summary>
    ''' A query wrapper only: like the classes below it, it has no Registro subclass, so these
    ''' tables are read here but not written.
    ''' </summary>
    Public NotInheritable Class gen_envioCorreo
        Public Shared Function f_dttgen_envioCorreos(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            Return BaseDatos.f_dtt_consultar("gen_envioCorreo", p_str_filtro, p_str_orden, p_str_campos, p_str_empresa)
        End Function
    End Class

    Public NotInheritable Class doc_evaluacion
        Public Shared Function f_dttdoc_evaluaciones(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            ' It reads doc_evaluacion with the caller's filter, order and fields.
            Return BaseDatos.f_dtt_consultar("doc_evaluacion", p_str_filtro, p_str_orden, p_str_campos, p_str_empresa)
        End Function
    End Class

    Public NotInheritable Class doc_pregunta
        Public Shared Function f_dttdoc_preguntas(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            ' It reads doc_pregunta with the caller's filter, order and fields.
            Return BaseDatos.f_dtt_consultar("doc_pregunta", p_str_filtro, p_str_orden, p_str_campos, p_str_empresa)
        End Function
    End Class

    Public NotInheritable Class doc_opcionRespuesta
        Public Shared Function f_dttdoc_opcionRespuestas(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            ' It reads doc_opcionRespuesta with the caller's filter, order and fields.
            Return BaseDatos.f_dtt_consultar("doc_opcionRespuesta", p_str_filtro, p_str_orden, p_str_campos, p_str_empresa)
        End Function
    End Class

End Namespace
