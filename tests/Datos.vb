''' <summary>
''' The rows the tests put in the fresh database. Each test uses its own ids.
''' </summary>
Public Module Datos

    ''' <summary>
    ''' Technical report p_int_reporte with work order p_int_ot (document "OT-&lt;ot&gt;" of client p_int_ot,
    ''' subtype p_int_ot); with p_bol_evaluacion, an active evaluation p_int_ot of two questions.
    ''' </summary>
    Public Sub SembrarReporte(ByVal p_sitio As Sitio, ByVal p_int_reporte As Integer, ByVal p_int_ot As Integer, Optional ByVal p_bol_evaluacion As Boolean = True)
        Dim o = p_int_ot
        p_sitio.Sql($"INSERT INTO doc_documento (id, active, documento, documento_numero, prefijo, id_subtipoDocumento, id_tercero, empresa) VALUES ({o}, 1, 'Mantenimiento {o}', '{o}', 'OT', {o}, {o}, '1');
            INSERT INTO ort_programacion (id_reporteTecnico, [id_documento.ot]) VALUES ({p_int_reporte}, {o});")
        If p_bol_evaluacion Then
            p_sitio.Sql($"INSERT INTO doc_evaluacion (id, evaluacion, id_subtipoDocumento, activa, orden) VALUES ({o}, 'Satisfaccion {o}', {o}, 1, 1);
                INSERT INTO doc_pregunta (id, id_evaluacion, pregunta, activa, orden) VALUES ({o}1, {o}, 'Atencion', 1, 2), ({o}2, {o}, 'Calidad', 1, 1), ({o}3, {o}, 'Retirada', 0, 3);
                INSERT INTO doc_opcionRespuesta (id, id_pregunta, opcionRespuesta, activa, orden) VALUES
                  ({o}11, {o}1, 'Buena', 1, 1), ({o}12, {o}1, 'Mala', 1, 2), ({o}21, {o}2, 'Alta', 1, 1), ({o}22, {o}2, 'Baja', 1, 2), ({o}23, {o}2, 'Vieja', 0, 3);")
        End If
    End Sub

    ''' <summary>
    ''' User p_int_usuario with profile p_int_usuario holding the given permissions on inc_evaluaciones.
    ''' </summary>
    Public Sub SembrarUsuario(ByVal p_sitio As Sitio, ByVal p_int_usuario As Integer, ByVal ParamArray p_arr_permisos() As String)
        p_sitio.Sql($"INSERT INTO seg_usuario (id, usuario, id_perfil) VALUES ({p_int_usuario}, 'u{p_int_usuario}', {p_int_usuario});")
        For Each l_str_permiso In p_arr_permisos
            p_sitio.Sql($"INSERT INTO seg_permiso (id_perfil, pantalla, permiso) VALUES ({p_int_usuario}, 'inc_evaluaciones', '{l_str_permiso}');")
        Next
    End Sub

    Public ReadOnly TodosLosPermisos As String() = {"crearEvaluacion", "editarEvaluacion", "versolucionevaluacion"}

    ''' <summary>
    ''' A browser signed in as p_int_usuario (role 2) of company p_str_empresa, on page p_str_ruta.
    ''' </summary>
    Public Function AbrirComo(ByVal p_sitio As Sitio, ByVal p_int_usuario As Integer, ByVal p_str_ruta As String, Optional ByVal p_str_empresa As String = "1") As Navegador
        Dim l_nav As New Navegador(p_sitio)
        l_nav.Ingresar(p_int_usuario, p_str_empresa:=p_str_empresa)
        l_nav.Abrir(p_str_ruta)
        Return l_nav
    End Function

    Public Function Reporte(ByVal p_int_reporte As Integer, Optional ByVal p_str_tabla As String = "ort_reporteTecnico") As String
        Return $"/forms/ort/ort_rep_indicador.aspx?id={p_int_reporte}&t={p_str_tabla}&r=rep_reporteTecnico"
    End Function

    ''' <summary>
    ''' Picks evaluation p_int_evaluacion in the report page's selector, as its auto-postback does.
    ''' </summary>
    Public Function ElegirEvaluacion(ByVal p_nav As Navegador, ByVal p_int_evaluacion As Integer) As String
        Const c_str_lista As String = "evaluacionOT$bus_evaluacion$ddl_valores"
        Return p_nav.Enviar(c_str_lista, CStr(p_int_evaluacion), "__EVENTTARGET", c_str_lista)
    End Function

    ''' <summary>
    ''' Picks the evaluation of work order p_int_ot (see SembrarReporte), answers both questions and
    ''' presses Aceptar.
    ''' </summary>
    Public Function ResponderEvaluacion(ByVal p_nav As Navegador, ByVal p_int_ot As Integer) As String
        ElegirEvaluacion(p_nav, p_int_ot)
        Return p_nav.Enviar("evaluacionOT$dtlDatos$ctl00$rblOpciones", p_int_ot & "21", "evaluacionOT$dtlDatos$ctl01$rblOpciones", p_int_ot & "11", "evaluacionOT$btiAceptar")
    End Function

    ''' <summary>
    ''' A drawing as firma.js puts it in the hidden field.
    ''' </summary>
    Public ReadOnly Dibujo As String = "data:image/png;base64," & Convert.ToBase64String({137, 80, 78, 71, 13, 10, 26, 10, 1, 2, 3})

End Module
