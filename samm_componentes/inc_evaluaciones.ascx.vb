Imports System.Data
Imports System.Web.UI.WebControls
Imports capadatos.samm_datos
Imports samm_logica
Imports samm_controles
Imports samm_web

Partial Class controles_doc_inc_evaluaciones
    Inherits Componente

    ''' <summary>
    ''' All state lives in ViewState. Unset Boolean keys read as False, Integer keys as 0 and String
    ''' keys as Nothing.
    ''' </summary>
    Public Property a_bol_verResultados() As Boolean
        Get
            Return CBool(ViewState("a_bol_verResultados"))
        End Get
        Set(ByVal value As Boolean)
            ViewState("a_bol_verResultados") = value
        End Set
    End Property

    Public Property a_bol_creaEvaluacion() As Boolean
        Get
            Return CBool(ViewState("a_bol_creaEvaluacion"))
        End Get
        Set(ByVal value As Boolean)
            ViewState("a_bol_creaEvaluacion") = value
        End Set
    End Property

    Public Property a_bol_editarEvaluacion() As Boolean
        Get
            Return CBool(ViewState("a_bol_editarEvaluacion"))
        End Get
        Set(ByVal value As Boolean)
            ViewState("a_bol_editarEvaluacion") = value
        End Set
    End Property

    Public Property a_int_ValorSeleccionado() As Integer
        Get
            Return CInt(ViewState("a_int_ValorSeleccionado"))
        End Get
        Set(ByVal value As Integer)
            ViewState("a_int_ValorSeleccionado") = value
        End Set
    End Property

    Public Property a_int_encuestaUnica() As Integer
        Get
            Return CInt(ViewState("a_int_encuestaUnica"))
        End Get
        Set(ByVal value As Integer)
            ViewState("a_int_encuestaUnica") = value
        End Set
    End Property

    Public Property a_int_usuarioContexto() As Integer
        Get
            Return CInt(ViewState("a_int_usuarioContexto"))
        End Get
        Set(ByVal value As Integer)
            ViewState("a_int_usuarioContexto") = value
        End Set
    End Property

    Public Property a_int_rolContexto() As Integer
        Get
            Return CInt(ViewState("a_int_rolContexto"))
        End Get
        Set(ByVal value As Integer)
            ViewState("a_int_rolContexto") = value
        End Set
    End Property

    Public Property a_str_empresaContexto() As String
        Get
            Return CStr(ViewState("a_str_empresaContexto"))
        End Get
        Set(ByVal value As String)
            ViewState("a_str_empresaContexto") = value
        End Set
    End Property

    Public Property a_str_licenciaContexto() As String
        Get
            Return CStr(ViewState("a_str_licenciaContexto"))
        End Get
        Set(ByVal value As String)
            ViewState("a_str_licenciaContexto") = value
        End Set
    End Property

    ' Determina si el control se usa en modo público (pantalla pública) o autenticado.
    ' En modo público no consulta permisos de seguridad.
    Public Property a_bol_modoPublico() As Boolean
        Get
            Return CBool(ViewState("a_bol_modoPublico"))
        End Get
        Set(ByVal value As Boolean)
            ViewState("a_bol_modoPublico") = value
        End Set
    End Property

    ' En modo de solo lectura no se permite editar.
    Public Property a_bol_soloLectura() As Boolean
        Get
            Return CBool(ViewState("a_bol_soloLectura"))
        End Get
        Set(ByVal value As Boolean)
            ViewState("a_bol_soloLectura") = value
        End Set
    End Property

    Public Property a_bol_exigirNuevaEvaluacion() As Boolean
        Get
            Return CBool(ViewState("a_bol_exigirNuevaEvaluacion"))
        End Get
        Set(ByVal value As Boolean)
            ViewState("a_bol_exigirNuevaEvaluacion") = value
        End Set
    End Property

    ' Indica si el control acaba de guardar una evaluación.
    ' Se activa en btiAceptar_Click, se reinicia en s_iniciarNuevaCarga y se consulta en bus_evaluacion_seleccionar.
    Public Property a_bol_evaluacionGuardadaEnCarga() As Boolean
        Get
            Return CBool(ViewState("a_bol_evaluacionGuardadaEnCarga"))
        End Get
        Set(ByVal value As Boolean)
            ViewState("a_bol_evaluacionGuardadaEnCarga") = value
        End Set
    End Property

    Public Property a_bol_hayEvaluacionesActivas() As Boolean
        Get
            Return CBool(ViewState("a_bol_hayEvaluacionesActivas"))
        End Get
        Set(ByVal value As Boolean)
            ViewState("a_bol_hayEvaluacionesActivas") = value
        End Set
    End Property

    ''' <summary>
    ''' Raised only after f_bol_guardarDatos succeeds.
    ''' </summary>
    Public Event guardado As EventHandler

    '' <summary>
    '' Restablece el indicador de guardado y la evaluación seleccionada para iniciar una nueva carga.
    '' </summary>
    Public Sub s_iniciarNuevaCarga()
        ' Resets both values before loading another document. Otherwise s_enlazar would look up
        ' the previous evaluation, and bus_evaluacion_seleccionar would treat it as just saved.
        a_bol_evaluacionGuardadaEnCarga = False
        a_int_ValorSeleccionado = 0
    End Sub


    '' <summary>
    '' Enlaza el control por el identificador del registro principal.
    '' </summary>
    '' <param name="p_id">Identificador del registro principal asociado a las evaluaciones.</param>
    Public Overrides Sub s_enlazar(ByVal p_id As Integer)
        'Si no es modo público cargamos el comportamiento base (permisos/contexto autenticado).
        'Si es modo público (pantalla pública) mantenemos solo a_int_idRegistro.
        If Not a_bol_modoPublico AndAlso f_int_rolActual() > 0 Then
            MyBase.s_enlazar(p_id)
        Else
            a_int_idRegistro = p_id
        End If

        ' Must run before btiAceptar.Enabled is computed at the end of this method, which reads
        ' the permission flags.
        s_obtenerPermisos()

        'La persona encuestada es requerida sólo si la evaluación de la licencia lo exige.
        rfv_personaEncuestada.Enabled = samcore.FabricaEvaluacion.f_obtenerEvaluacion(f_int_usuarioActual(), f_str_licenciaActual(), f_str_empresaActual("doc_documento_opcionRespuesta")).f_bol_esRequeridoPersonaEncuestada()
        td_personaEncuestada.Visible = rfv_personaEncuestada.Enabled

        ' "top 1 id" only checks whether any active evaluation exists for the document's subtype.
        a_bol_hayEvaluacionesActivas = doc_evaluacion.f_dttdoc_evaluaciones("activa=1 and id_subtipoDocumento=" & _
                                                                (New doc_documento(a_int_idRegistro, -1)).a_int_id_subtipoDocumento, _
                                                                "", "top 1 id", f_str_empresaActual("doc_evaluacion")).Rows.Count > 0

        ' Uses the evaluation id kept in ViewState from an earlier selection. After
        ' s_iniciarNuevaCarga it is 0.
        Dim _dtt_resultados As DataTable = doc_documento_evaluacion.f_dttdoc_documento_evaluaciones("id_documento=" & _
                                                                                                     p_id & " and id_evaluacion=" & a_int_ValorSeleccionado, "", "", f_str_empresaActual("doc_documento"))

        'Si se encuentra una sola encuesta y no sea exigida una nueva evaluacion o sea de solo lectura.
        If a_int_encuestaUnica = 1 And _dtt_resultados.Rows.Count > 0 Then
            ' Equivalent to "not required to create a new one, or read-only". In either case the
            ' saved answer is shown locked and binding stops at fin.
            If Not (a_bol_exigirNuevaEvaluacion AndAlso Not a_bol_soloLectura) Then
                bus_evaluacion.ValorSeleccionado = a_int_ValorSeleccionado
                s_esconderCampos(_dtt_resultados)
                lbl_mensaje.Text = web.f_str_textoDesdeArchivoRecurso("res_mensajes", "registroNoModificable")
                If lbl_mensaje.Text <> "" Then
                    btiAceptar.Visible = False
                    tbox_observaciones.Visible = False
                End If
                GoTo fin
            End If

        End If

        If a_int_ValorSeleccionado <> 0 And a_int_encuestaUnica = 1 Then
            bus_evaluacion.ValorSeleccionado = a_int_ValorSeleccionado
            bus_evaluacion.Visible = False
            lbl_check.Visible = False
        Else
            ' -1 means no evaluation is selected; the check after fin then hides the save
            ' controls.
            bus_evaluacion.ValorSeleccionado = -1
            bus_evaluacion.Visible = True
            lbl_check.Visible = True
        End If

        ' Filtramos la busqueda avanzada
        bus_evaluacion.a_str_filtros = "activa=1 and id_subtipoDocumento=" & (New doc_documento(a_int_idRegistro, -1)).a_int_id_subtipoDocumento

        bus_evaluacion.s_enlazar()
        s_enlazarGrilla()
        txtPersonaEncuestada.Text = ""
        fecFecha.FechaSeleccionada = Now
        lbl_mensaje.Text = ""
fin:
        ' btiAceptar.Enabled here still holds the value from before it is recomputed below. The
        ' confirm prompt runs only after Page_ClientValidate passes, and only for single-answer
        ' surveys, because saving one of those locks it (see btiAceptar_Click).
        If a_int_encuestaUnica = 1 And btiAceptar.Enabled = True Then btiAceptar.Attributes("onclick") = "javascript:if (Page_ClientValidate()){return confirm('" & web.f_str_textoDesdeArchivoRecurso("res_mensajes", "confirmarAceptar") & "')};"
        If bus_evaluacion.ValorSeleccionado <= 0 Then
            lbl_observaciones.Visible = False
            tbox_observaciones.Visible = False
            btiAceptar.Visible = False
        End If
        lbl_RealizarEncuestaLink.Visible = False
        lbl_observaciones.Visible = False
        ' Recomputed after the fin label, so it overrides the disable done by s_esconderCampos in
        ' the locked single-answer branch. In that branch the button is already hidden when the
        ' message text is not empty.
        btiAceptar.Enabled = a_bol_creaEvaluacion And Not a_bol_soloLectura
        vlsFormulario.HeaderText = web.f_str_textoDesdeArchivoRecurso("res_mensajes", "camposObligatorios")
    End Sub

    '' <summary>
    '' Procesa el evento de selección de evaluación y actualiza la vista para responderla, verla o mostrar resultados.
    '' </summary>
    Protected Sub bus_evaluacion_seleccionar(ByVal sender As Object, ByVal e As EventArgs) Handles bus_evaluacion.seleccionar

        s_obtenerPermisos()

        Dim _dtt_resultados As DataTable
        Dim _seguridad As New Seguridad
        lbl_observaciones.Visible = True
        tbox_observaciones.Texto = ""
        txtPersonaEncuestada.Text = ""

        ' Kept in ViewState so that s_enlazar finds the same evaluation on later binds.
        a_int_ValorSeleccionado = bus_evaluacion.ValorSeleccionado  ' Se asigna el valor seleccionado a la propiedad a_int_ValorSeleccionado
        ' Carga el url de la evaluacion publica

        lbl_RealizarEncuestaLink.Text = "<a href='" & web.f_str_sitioWeb() & "/servicios/srv/evaluacion.aspx?d=" & _
                                        _seguridad.f_str_encriptar(a_int_idRegistro, "") & _
                                        "&e=" & _seguridad.f_str_encriptar(bus_evaluacion.ValorSeleccionado, "") & "'>  Realizar evaluación OT </a>"
        lbl_RealizarEncuestaLink.Visible = True

        _dtt_resultados = doc_documento_evaluacion.f_dttdoc_documento_evaluaciones("id_documento=" & a_int_idRegistro & _
                                                                                   " and id_evaluacion=" & bus_evaluacion.ValorSeleccionado, "", "", f_str_empresaActual("doc_documento"))
        ' Without the view-results permission the questions are not bound and the save controls
        ' stay hidden.
        If a_bol_verResultados Then '' Si tiene permiso para ver resultados, entonces mostrar la grilla de preguntas
            If _dtt_resultados.Rows.Count > 0 And a_int_encuestaUnica = 1 Then
                If Not (a_bol_exigirNuevaEvaluacion AndAlso Not a_bol_soloLectura) Then
                    'En este caso solo se pueden ver las preguntas ya guardadas en modo de solo lectura.
                    s_esconderCampos(_dtt_resultados)
                    lbl_mensaje.Text = web.f_str_textoDesdeArchivoRecurso("res_mensajes", "registroNoModificable")
                    GoTo fin
                End If
            End If

            s_enlazarGrilla()
            If dtlDatos.Items.Count > 0 And bus_evaluacion.ValorSeleccionado <> -1 Then
                If lbl_mensaje.Text <> "" Then
                    lbl_mensaje.Text = String.Empty
                End If
            Else
                lbl_mensaje.Text = String.Empty
            End If

            '' Si se exige una nueva evaluación,
            '' se limpian los datos de la encuesta para que se puedan crear nuevos datos y evaluaciones,
            '' salvo que se acabe de guardar una evaluación (a_bol_evaluacionGuardadaEnCarga) o sea de solo lectura,
            '' en cuyo caso se marca la grilla con los datos guardados.
            If a_bol_exigirNuevaEvaluacion AndAlso Not a_bol_evaluacionGuardadaEnCarga AndAlso Not a_bol_soloLectura Then
                s_limpiarDatosEvaluacion()
            Else
                s_marcarGrilla()
            End If
fin:
            lbl_observaciones.Visible = True
            tbox_observaciones.Visible = True
            btiAceptar.Visible = True
            ' ANDed with the current value so a disable set by s_marcarGrilla or
            ' s_limpiarDatosEvaluacion is kept.
            btiAceptar.Enabled = btiAceptar.Enabled And Not a_bol_soloLectura ' Si es de solo lectura no se puede editar
        Else
            lbl_observaciones.Visible = False
            tbox_observaciones.Visible = False
            btiAceptar.Visible = False
        End If
    End Sub

    '' <summary>
    '' Marca en la grilla la información de la evaluación cargada para un documento.
    '' </summary>
    Public Sub s_marcarGrilla()

        Dim _dtt_resultados As DataTable = doc_documento_evaluacion.f_dttdoc_documento_evaluaciones("id_documento=" & a_int_idRegistro & _
                                                                                   " and id_evaluacion=" & bus_evaluacion.ValorSeleccionado, "", "", f_str_empresaActual("doc_documento"))
        ' Variable para revisar si al validar la grilla existe algun elemento que no este validado.
        Dim _int_cantValida As Integer = 0
        ' Without the view-results permission nothing is marked.
        If a_bol_verResultados Then
            ' Si la tabla de resultados trajo informacion, muestra las respuestas.
            If _dtt_resultados.Rows.Count > 0 Then
                ' CStr and CDate throw on DBNull, so the stored header must have
                ' personaEncuestada, fechaEncuesta_ff and observaciones filled.
                txtPersonaEncuestada.Text = CStr(_dtt_resultados.Rows(0).Item("personaEncuestada"))
                fecFecha.FechaSeleccionada = CDate(_dtt_resultados.Rows(0).Item("fechaEncuesta_ff"))
                tbox_observaciones.Texto = CStr(_dtt_resultados.Rows(0).Item("observaciones"))

                '' Carga las respuestas dadas por el usuario para ver los resultados.
                _dtt_resultados = doc_documento_opcionRespuesta.f_dttdoc_documento_opcionRespuestas("id_documento=" & a_int_idRegistro & _
                                                                                                                  " and id_pregunta in(select id from doc_pregunta where id_evaluacion=" & bus_evaluacion.ValorSeleccionado & ")", "", "", f_str_empresaActual("doc_documento"))

                Dim _itm As DataListItem
                Dim _rbl_opciones As RadioButtonList
                Dim _dtv_auxOpcion As New DataView(_dtt_resultados, "", "", DataViewRowState.CurrentRows)
                ' Recorre los items de la lista para marcar las respuestas registradas anteriormente.
                For Each _itm In dtlDatos.Items
                    _rbl_opciones = CType(_itm.FindControl("rblOpciones"), RadioButtonList)

                    _dtv_auxOpcion.RowFilter = "id_pregunta=" & CType(_itm.FindControl("lbl_id"), Label).Text

                    ' Options are bound only when activa = 1. A stored answer whose option is no
                    ' longer listed is skipped instead of being assigned to SelectedValue, which
                    ' would throw for a value not in the list.
                    If _dtv_auxOpcion.Count > 0 _
                            AndAlso _rbl_opciones.Items.FindByValue(CStr(_dtv_auxOpcion(0).Item("id_opcionrespuesta"))) IsNot Nothing Then

                        _rbl_opciones.SelectedValue = CStr(_dtv_auxOpcion(0).Item("id_opcionrespuesta"))

                        If _rbl_opciones.SelectedValue <> Nothing Then 'Si la encuentra, la marca y habilita según los permisos.
                            ' Already answered questions follow the edit permission, not the
                            ' create permission.
                            _rbl_opciones.Enabled = a_bol_editarEvaluacion And Not a_bol_soloLectura
                            btiAceptar.Enabled = a_bol_editarEvaluacion And Not a_bol_soloLectura ' Si es de solo lectura no se puede editar
                            lbl_mensaje.Text = ""

                        Else
                            _int_cantValida += 1
                        End If
                    End If

                Next
            End If
            ' When no answers are stored, the table has 0 rows and the counter is 0. So 0 = 0, and
            ' every list plus the button follow the create permission instead of the edit
            ' permission.
            If _int_cantValida = _dtt_resultados.Rows.Count Then
                btiAceptar.Enabled = a_bol_creaEvaluacion And Not a_bol_soloLectura
                For Each _itm As DataListItem In dtlDatos.Items
                    Dim _rbl_opciones As RadioButtonList = CType(_itm.FindControl("rblOpciones"), RadioButtonList)
                    _rbl_opciones.Enabled = a_bol_creaEvaluacion And Not a_bol_soloLectura
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enlaza la grilla principal de preguntas activas en la evaluación.
    ''' </summary>
    Public Sub s_enlazarGrilla()

        ' Questions are ordered by "orden" and numbered in display text only, e.g. the third row
        ' becomes "3. " plus its text. The stored text is not changed.
        Dim _dtt_preguntas As DataTable = doc_pregunta.f_dttdoc_preguntas("activa=1 and id_evaluacion=" & bus_evaluacion.ValorSeleccionado, "orden", "id,pregunta", f_str_empresaActual("doc_pregunta"))
        Dim _dtr_pregunta As DataRow
        Dim _int_cont As Integer = 1

        '' Antepone el número de orden a cada pregunta.
        For Each _dtr_pregunta In _dtt_preguntas.Rows
            _dtr_pregunta.Item("pregunta") = _int_cont & ". " & _dtr_pregunta.Item("pregunta")
            _int_cont += 1
        Next

        With dtlDatos
            .DataSource = _dtt_preguntas
            ' DataBind raises dtlDatos_ItemDataBound per item, so the options exist before
            ' s_marcarGrilla or s_limpiarDatosEvaluacion run over the items.
            .DataBind()
        End With

    End Sub

    '' <summary>
    '' Enlaza las opciones de respuesta (radiobutton) de cada pregunta en la grilla principal.
    '' </summary>
    '' <param Name="sender">Control que lanza el evento que se intercepta.</param>
    '' <param Name="e">Estructura con los datos del evento que se intercepta.</param>
    Protected Sub dtlDatos_ItemDataBound(ByVal sender As Object, ByVal e As DataListItemEventArgs) Handles dtlDatos.ItemDataBound
        ' The item template must expose the question id in lbl_id. Only active options are listed,
        ' ordered by "orden", with the option id as value.
        Dim _dtt_opcionRespuestas As DataTable = doc_opcionRespuesta.f_dttdoc_opcionRespuestas("activa = 1 and id_pregunta=" & CType(e.Item.FindControl("lbl_id"), Label).Text, "orden", "id,opcionRespuesta", f_str_empresaActual("doc_opcionRespuesta"))
        Dim _rblOpciones As RadioButtonList = CType(e.Item.FindControl("rblOpciones"), RadioButtonList)

        With _rblOpciones
            .DataSource = _dtt_opcionRespuestas
            .DataTextField = "opcionRespuesta"
            .DataValueField = "id"
            .DataBind()
        End With

    End Sub

    '' <summary>
    '' Procesa el click de aceptar para guardar y actualizar la evaluación seleccionada sobre un documento.
    '' </summary>
    '' <param name="sender">Objeto que origina el evento.</param>
    '' <param name="e">Estructura con los argumentos del evento.</param>
    Protected Sub btiAceptar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btiAceptar.Click
        'Solo guarda si la página es válida, no es de solo lectura y todas las preguntas tienen respuesta.
        If Page.IsValid = True And Not a_bol_soloLectura AndAlso f_bol_preguntasDiligenciadas() Then
            If f_bol_guardarDatos() Then

                ' Marca que se acaba de guardar una evaluación para que
                ' bus_evaluacion_seleccionar pueda detectar este estado.
                a_bol_evaluacionGuardadaEnCarga = True
                ' Marked before the single-answer lock below, which must keep the answered lists
                ' and the save button disabled.
                s_marcarGrilla()
                ' Read again after saving: in a single-answer survey the first save locks the
                ' form, including the observations and the answered lists.
                Dim _dtt_resultados As DataTable = doc_documento_evaluacion.f_dttdoc_documento_evaluaciones("id_documento=" & a_int_idRegistro & _
                                                                                                                      " and id_evaluacion=" & bus_evaluacion.ValorSeleccionado, "", "", f_str_empresaActual("doc_documento"))
                If a_int_encuestaUnica = 1 And _dtt_resultados.Rows.Count > 0 Then
                    s_esconderCampos(_dtt_resultados)
                    tbox_observaciones.a_bol_deshabilitar = True
                    s_deshabilitaRblOpciones()

                Else
                    ' The record now exists, so further saves depend on the edit permission.
                    btiAceptar.Enabled = a_bol_editarEvaluacion
                End If
                lbl_mensaje.Text = web.f_str_textoDesdeArchivoRecurso("res_mensajes", "actualizacionSatisfactoria")

                ' Raised only after a successful save.
                RaiseEvent guardado(Me, New EventArgs)  '' Notifica que se guardó la evaluación
            End If
        ElseIf Not f_bol_preguntasDiligenciadas() Then
            lbl_mensaje.Text = web.f_str_textoDesdeArchivoRecurso("res_mensajes", "camposObligatorios")
        End If
    End Sub

    '' <summary>
    '' Guarda la respuesta seleccionada junto con los datos de la persona encuestada.
    '' </summary>
    '' <returns>True cuando la información se guarda sin errores; de lo contrario, False.</returns>
    Private Function f_bol_guardarDatos() As Boolean
        Dim _str_resultado As String = ""
        Dim _dtt_respuestas As DataTable
        Dim _dtv_respuestas As DataView
        Dim _int_usuario As Integer
        Dim _obj_resultado As doc_documento_opcionRespuesta
        Dim _obj_doc_doc_eval As doc_documento_evaluacion

        ' Valida si la tabla de respuestas de la evaluación para el documento dado contiene algún valor.
        _dtt_respuestas = doc_documento_evaluacion.f_dttdoc_documento_evaluaciones("id_documento=" & a_int_idRegistro & _
                                                                                   " and id_evaluacion=" & bus_evaluacion.ValorSeleccionado, "", "", f_str_empresaActual("doc_documento"))

        ' When no user id above 0 is resolved, the fixed id 2 is recorded as the author of every
        ' write.
        _int_usuario = CInt(IIf(f_int_usuarioActual() > 0, f_int_usuarioActual(), 2))

        'Graba la persona encuestada y las observaciones si las hay.
        If _dtt_respuestas.Rows.Count > 0 Then

            _obj_doc_doc_eval = New doc_documento_evaluacion(CInt(_dtt_respuestas.Rows(0).Item("id")), _int_usuario)
            _obj_doc_doc_eval.a_dat_fechaEncuesta_ff = fecFecha.FechaSeleccionada
            _obj_doc_doc_eval.a_str_personaEncuestada = txtPersonaEncuestada.Text
            _obj_doc_doc_eval.a_str_observaciones = tbox_observaciones.Texto
            _str_resultado = _obj_doc_doc_eval.f_strActualizar(Nothing)

        Else

            _obj_doc_doc_eval = New doc_documento_evaluacion(0, _int_usuario)
            _obj_doc_doc_eval.a_int_id_documento = a_int_idRegistro
            _obj_doc_doc_eval.a_int_id_evaluacion = bus_evaluacion.ValorSeleccionado
            _obj_doc_doc_eval.a_dat_fechaEncuesta_ff = fecFecha.FechaSeleccionada
            _obj_doc_doc_eval.a_str_personaEncuestada = txtPersonaEncuestada.Text
            _obj_doc_doc_eval.a_str_observaciones = tbox_observaciones.Texto
            _str_resultado = _obj_doc_doc_eval.f_strInsertar(f_str_licenciaActual(), f_str_empresaActual("doc_documento_evaluacion"), Nothing)

        End If

        ''Graba las respuestas escogidas por el usuario.
        Dim _int_idPregunta As Integer
        ' Answers are read after the header is saved. The subquery limits them to questions of the
        ' selected evaluation.
        _dtt_respuestas = doc_documento_opcionRespuesta.f_dttdoc_documento_opcionRespuestas("id_documento=" & a_int_idRegistro & _
                                                                                                          " and id_pregunta in(select id from doc_pregunta where id_evaluacion=" & bus_evaluacion.ValorSeleccionado & ")", "", "", f_str_empresaActual("doc_documento"))
        _dtv_respuestas = New DataView(_dtt_respuestas, "", "", DataViewRowState.CurrentRows)

        Dim _itm As DataListItem
        Dim _rblOpciones As RadioButtonList

        ''Recorre el DataList para ver que preguntas estan diligenciadas y guardarles la informacion.
        For Each _itm In dtlDatos.Items

            _rblOpciones = CType(_itm.FindControl("rblOpciones"), RadioButtonList)

            ' Unanswered questions are skipped. Stored answers are never deleted here.
            If _rblOpciones IsNot Nothing _
                    AndAlso _rblOpciones.SelectedItem IsNot Nothing Then

                _int_idPregunta = CInt(CType(_itm.FindControl("lbl_id"), Label).Text)
                ' Si ya existe la respuesta la modifica
                _dtv_respuestas.RowFilter = "id_pregunta=" & _int_idPregunta

                ' One answer per question and document. Only the first matching row is updated.
                If _dtv_respuestas.Count > 0 Then
                    _obj_resultado = New doc_documento_opcionRespuesta(CInt(_dtv_respuestas(0).Item("id")), _int_usuario)
                    With _obj_resultado
                        .a_int_id_documento = a_int_idRegistro
                        .a_int_id_opcionRespuesta = CInt(_rblOpciones.SelectedItem.Value)
                        .a_int_id_pregunta = _int_idPregunta
                        _str_resultado &= .f_strActualizar(Nothing)
                    End With
                Else
                    ' Si no existe la inserta
                    _obj_resultado = New doc_documento_opcionRespuesta(0, _int_usuario)
                    With _obj_resultado
                        .a_int_id_documento = a_int_idRegistro
                        .a_int_id_opcionRespuesta = CInt(_rblOpciones.SelectedItem.Value)
                        .a_int_id_pregunta = _int_idPregunta
                        _str_resultado &= .f_strInsertar(f_str_licenciaActual(), f_str_empresaActual("doc_documento_opcionRespuesta"), Nothing)
                    End With
                End If

            End If

        Next

        ' Holds the concatenated result texts of every write. Empty text means all writes returned
        ' no message.
        lbl_mensaje.Text = _str_resultado
        If lbl_mensaje.Text = "" Then
            lbl_mensaje.Text = Global.Resources.res_mensajes.actualizacionSatisfactoria
            f_bol_guardarDatos = True
        Else
            f_bol_guardarDatos = False
        End If

    End Function

    '' <summary>
    '' Valida que todas las preguntas renderizadas en la grilla tengan al menos una respuesta seleccionada.
    '' </summary>
    '' <returns>True cuando todas las preguntas cuentan con respuesta; de lo contrario, False.</returns>
    Private Function f_bol_preguntasDiligenciadas() As Boolean
        Dim _rbl_opciones As RadioButtonList

        For Each _itm As DataListItem In dtlDatos.Items

            _rbl_opciones = CType(_itm.FindControl("rblOpciones"), RadioButtonList)
            If _rbl_opciones Is Nothing Then
                Return False
            End If

            ' A question with no active options counts as answered.
            If _rbl_opciones.Items.Count > 0 _
                    AndAlso _rbl_opciones.SelectedItem Is Nothing Then
                Return False
            End If

        Next

        'Solo es válido si hay una evaluación seleccionada.
        Return bus_evaluacion.ValorSeleccionado > 0
    End Function

    '' <summary>
    '' Limpia los datos visibles de la evaluación para permitir una nueva captura.
    '' </summary>
    Private Sub s_limpiarDatosEvaluacion()
        txtPersonaEncuestada.Text = ""
        tbox_observaciones.Texto = ""
        fecFecha.FechaSeleccionada = Now

        Dim _rbl_opciones As RadioButtonList
        Dim _itm As DataListItem
        For Each _itm In dtlDatos.Items
            _rbl_opciones = CType(_itm.FindControl("rblOpciones"), RadioButtonList)
            If _rbl_opciones IsNot Nothing Then
                _rbl_opciones.ClearSelection()
                _rbl_opciones.Enabled = a_bol_creaEvaluacion And Not a_bol_soloLectura
            End If
        Next

        btiAceptar.Enabled = a_bol_creaEvaluacion And Not a_bol_soloLectura
    End Sub

    '''' <summary>
    '''' Este metodo muestra en modo de solo lectura la encuesta ya guardada.
    '''' </summary>
    Public Sub s_esconderCampos(ByVal p_dtt As DataTable)
        'carga los datos en los controles

        txtPersonaEncuestada.Text = CStr(p_dtt.Rows(0).Item("personaEncuestada"))
        fecFecha.FechaSeleccionada = CDate(p_dtt.Rows(0).Item("fechaEncuesta_ff"))

        bus_evaluacion.a_bol_deshabilitar = True
        fecFecha.a_bol_deshabilitar = True
        txtPersonaEncuestada.Enabled = False
        btiAceptar.Enabled = False
    End Sub
    Public Sub s_deshabilitaRblOpciones()
        Dim _rbl_opciones As RadioButtonList
        Dim _itm As DataListItem
        For Each _itm In dtlDatos.Items
            _rbl_opciones = CType(_itm.FindControl("rblOpciones"), RadioButtonList)
            ' Only answered lists are disabled; unanswered ones stay editable.
            If _rbl_opciones IsNot Nothing AndAlso _rbl_opciones.SelectedItem IsNot Nothing Then
                _rbl_opciones.Enabled = False
            End If
        Next
    End Sub

#Region "Contexto de seguridad"

    ''' <summary>
    ''' The context properties, when set, replace the session values, so the control can run without
    ''' a signed-in user.
    ''' </summary>
    Private Function f_int_usuarioActual() As Integer
        If a_int_usuarioContexto > 0 Then
            Return a_int_usuarioContexto
        End If
        Return web.f_int_usuarioActual()
    End Function

    Private Function f_int_rolActual() As Integer
        If a_int_rolContexto > 0 Then
            Return a_int_rolContexto
        End If
        Return CInt(web.f_str_rolActual())
    End Function

    Private Function f_str_empresaActual(p_str_tabla As String) As String
        ' In VB, Nothing <> "" is False, so an unset context falls through to the session value.
        If a_str_empresaContexto <> "" Then
            Return a_str_empresaContexto
        End If
        Return web.f_str_empresaActual(p_str_tabla)
    End Function

    '' <summary>
    '' Obtiene la licencia actual.
    '' </summary>
    Private Function f_str_licenciaActual() As String
        If a_str_licenciaContexto <> "" Then
            Return a_str_licenciaContexto
        End If
        Return web.f_str_licencia(True)
    End Function
#End Region
    '' <summary>
    '' Obtiene los permisos necesarios para realizar diferentes acciones en evaluaciones
    '' </summary>
    Private Sub s_obtenerPermisos()
        'Si es modo público (encuesta sin inicio de sesión) se otorgan los permisos, salvo en solo lectura.
        If a_bol_modoPublico Then
            a_bol_creaEvaluacion = Not a_bol_soloLectura
            a_bol_editarEvaluacion = Not a_bol_soloLectura
            a_bol_verResultados = True
        ElseIf Not Me.Page.AppRelativeVirtualPath.Contains("servicios/srv/evaluacion.aspx") Then
            Dim _int_perfil As Integer = New capadatos.samm_datos.seg_usuario(f_int_usuarioActual(), -1).a_int_id_perfil
            Dim _seguridad As New Seguridad
            _seguridad.s_setPermisos(_int_perfil)

            a_bol_creaEvaluacion = _seguridad.f_bln_tienePermiso("inc_evaluaciones", "crearEvaluacion")
            a_bol_editarEvaluacion = _seguridad.f_bln_tienePermiso("inc_evaluaciones", "editarEvaluacion")
            a_bol_verResultados = _seguridad.f_bln_tienePermiso("inc_evaluaciones", "versolucionevaluacion")

            ' Read-only removes create and edit, but keeps view results.
            If a_bol_soloLectura Then
                a_bol_creaEvaluacion = False
                a_bol_editarEvaluacion = False
            End If

        Else
            ' The evaluation service page may answer and edit, but never sees results.
            a_bol_creaEvaluacion = True
            a_bol_editarEvaluacion = True
            a_bol_verResultados = False

        End If
    End Sub

End Class
