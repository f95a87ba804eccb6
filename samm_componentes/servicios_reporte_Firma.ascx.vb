' Builds a signing panel that either records a new signature for a contact or signs a record (a
' technical report or a document) with a drawn image or a user access code, driven by keys in
' a_dic_keyParametros ("con", "id", "t", "er"). On each request, Page_Load rebuilds the signing
' service from the user id and company held in ViewState. It then reconfigures every control
' through s_cargarfirma or s_cargarfirmaObjeto before any click handler runs. The drawn image
' travels in hdd_image as a base64 data URL and is decoded by f_by_obtenerFirma, while service
' replies come back as "code|text" strings. Both save paths are also gated by the evaluation flags
' through f_bol_puedeGuardarPorEvaluacion.
Imports samcore
Imports samm_logica
Imports samm_web
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class servicios_reporte_Firma
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' Built in every Page_Load from the user id and company, and not kept between requests.
    ''' </summary>
    Private t_obj_contacto As IContacto
    ''' <summary>
    ''' Signing service rebuilt in every Page_Load, so click handlers, which run after Load, find it
    ''' set.
    ''' </summary>
    Private t_obj_objeto As IFirmas

    ''' <summary>
    ''' Raised by s_Guardar after the signing service accepts a drawn signature, with a
    ''' CommandEventArgs named "firma" whose argument is the reply text after the pipe.
    ''' </summary>
    Public Event guardar As EventHandler


#Region "Propiedades"
    ''' <summary>
    ''' Valor que indica si en este usuario se debe exigir evaluacion para la firma
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property a_bol_exigirEvaluacion() As Boolean
        Get
            ' An unset ViewState entry is Nothing, which CBool turns into False, so no evaluation
            ' is required until the host sets this.
            Return CBool(ViewState("a_bol_exigirEvaluacion"))
        End Get
        Set(ByVal value As Boolean)
            ViewState("a_bol_exigirEvaluacion") = value
        End Set
    End Property
    ''' <summary>
    ''' Valor que indica si el usuario actual cumple con la evaluacion
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property a_bol_evaluacionDiligenciada() As Boolean
        Get
            Return CBool(ViewState("a_bol_evaluacionDiligenciada"))
        End Get
        Set(ByVal value As Boolean)
            ViewState("a_bol_evaluacionDiligenciada") = value
        End Set
    End Property
    ''' <summary>
    ''' Indica si el usuario tiene la posibilidad de firmar el documento deacuerdo a los estados
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Property a_bol_habilitaFirmaDibujada() As Boolean
        Get
            Return CBool(ViewState("a_bol_habilitaFirmaDibujada"))
        End Get
        Set(ByVal value As Boolean)
            ViewState("a_bol_habilitaFirmaDibujada") = value
        End Set
    End Property
    ''' <summary>
    ''' Indica si el usuario tiene la posibilidad de firmar el documento deacuerdo a los estados
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Property a_bol_habilitaFirmaCodigo() As Boolean
        Get
            Return CBool(ViewState("a_bol_habilitaFirmaCodigo"))
        End Get
        Set(ByVal value As Boolean)
            ViewState("a_bol_habilitaFirmaCodigo") = value
        End Set
    End Property
    ''' <summary>
    ''' Identificador del estado a cambiar con la firma
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Property a_int_idEstadoACambiar() As Integer
        Get
            ' Reads as 0 when unset, which s_Guardar treats as no state change.
            Return CInt(ViewState("a_int_idEstadoACambiar"))
        End Get
        Set(ByVal value As Integer)
            ViewState("a_int_idEstadoACambiar") = value
        End Set
    End Property

    ''' <summary>
    ''' Empresa actual
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property a_str_empresaActual() As String
        Get
            Return CStr(ViewState("a_str_empresaActual"))
        End Get
        Set(ByVal value As String)
            ViewState("a_str_empresaActual") = value
        End Set
    End Property

    ''' <summary>
    ''' Rol Actual
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property a_str_rolActual() As String
        Get
            ' Must hold a numeric string, because f_bol_validaReglaDeEstados passes it through
            ' CInt.
            Return CStr(ViewState("a_str_rolActual"))
        End Get
        Set(ByVal value As String)
            ViewState("a_str_rolActual") = value
        End Set
    End Property

    ''' <summary>
    ''' Identificador del usuario actual
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property a_int_idUsuarioActual() As Integer
        Get
            ' Reads as 0 when unset.
            Return CInt(ViewState("a_int_idUsuarioActual"))
        End Get
        Set(ByVal value As Integer)
            ViewState("a_int_idUsuarioActual") = value
        End Set
    End Property
#Region "Comparticion de Datos"
    ''' <summary>
    ''' Compartir datos entre los servicios de la pagina, esta propiedad se utilizara 
    ''' para que todos los servicios conozcan los datos completos de este objeto, 
    ''', los datos principales para encontrar el objeto que por lo general son Tabla, ID Objeto
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property a_dic_keyParametros() As Dictionary(Of String, String)
        Get
            ' Must be assigned before the control's Load, since Page_Load calls ContainsKey on it
            ' without a null check; "id" and "t" identify the record and its table, "con" selects
            ' contact mode and "er" carries a message resource key.
            Return CType(ViewState("a_dic_keyParametros"), Dictionary(Of String, String))
        End Get
        Set(ByVal value As Dictionary(Of String, String))
            ViewState("a_dic_keyParametros") = value
        End Set
    End Property
#End Region
#End Region
#Region "Funciones"

    ''' <summary>
    ''' Shows the pending-evaluation message instead of saving while the user still has to complete
    ''' the evaluation.
    ''' </summary>
    Protected Sub bti_guardar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bti_guardar.Click
        If Not f_bol_puedeGuardarPorEvaluacion() Then
            s_mostrarEvaluacionPendiente()
        Else
            s_Guardar()
        End If
    End Sub
    Protected Sub bti_probarCodigo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles probarCodigo.Click
        Dim t_str_respuesta As String = ""
        ' The evaluation rule gates code signing as it gates the drawn signature.
        If Not f_bol_puedeGuardarPorEvaluacion() Then
            s_mostrarEvaluacionPendiente()
            Return
        End If

        ' Signs with the typed access code and no image; the record id comes from the "id" key and
        ' the table name from "t".
        t_str_respuesta = t_obj_objeto.f_str_firmarObjeto(CInt(a_dic_keyParametros("id")), a_dic_keyParametros("t"), txt_codigoUsuario.Text, Nothing)

        ' The reply is "code|text". When the code equals the name of respuesta.accesoDenegado, the
        ' page reloads its own URL, so the next Load re-queries the record's signatures; any other
        ' code shows the text after the pipe as an error.
        If t_str_respuesta.Contains("|") AndAlso t_str_respuesta.Split("|"c)(0).Equals(respuesta.accesoDenegado.ToString()) Then
            Response.Redirect(Request.RawUrl)
        Else
            lbl_errorCodigo.Text = t_str_respuesta.Split("|"c)(1)
            ' The label is shown only when the reply carried non-empty text after the pipe.
            lbl_errorCodigo.Visible = lbl_errorCodigo.Text <> ""
        End If

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Both services are created before the IsPostBack check because postback click handlers
        ' use t_obj_objeto.
        t_obj_contacto = FabricaContacto.f_obj_obtenerContacto(a_int_idUsuarioActual, a_str_empresaActual)
        t_obj_objeto = FabricaFirmas.f_obj_obtenerFirma(a_str_empresaActual, a_int_idUsuarioActual)

        ' The script include and the "er" message are needed only on the first render.
        If Not IsPostBack Then
            ScriptManager.RegisterClientScriptInclude(Page, GetType(Page), "firma", "../../js/Interfaz/firma.js?" & samm_logica.Aplicacion.f_str_version())
            ' "er" holds a resource key that imb_guardarCodigo_Click puts in the URL when it
            ' redirects back here, looked up in res_mensajes.
            If a_dic_keyParametros.ContainsKey("er") Then
                lblMensaje.Text = web.f_str_textoDesdeArchivoRecurso("res_mensajes", a_dic_keyParametros("er"))
            End If
        End If

        ' Contact mode needs a numeric "con"; a missing or non-numeric one falls back to signing
        ' the record named by "id" and "t". This branch runs on postbacks too, so control states
        ' are reset before each click handler.
        If a_dic_keyParametros.ContainsKey("con") AndAlso samcore.Miscelanea.f_bol_esnumero(a_dic_keyParametros("con")) Then
            s_cargarfirma(CInt(a_dic_keyParametros("con")))
        Else
            s_cargarfirmaObjeto()
        End If

        ' Registered on every request, not only the first, so the client pad is initialized again
        ' after postbacks; the key includes ClientID so each instance gets its own call, and the
        ' guard skips it if s_iniciarFirma is not defined.
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "iniciarFirma_" & Me.ClientID, "if (window.s_iniciarFirma) { window.s_iniciarFirma(); }", True)
    End Sub

    ''' <summary>
    ''' Uses the host page's shared popup, so the page must be a FormularioASPX; the parameter
    ''' string is handed to the loaded control as given.
    ''' </summary>
    Private Sub s_activarPopup(ByVal p_str_control As String, ByVal p_str_titulo As String, ByVal p_str_parametro As String)
        Dim t_obj_popup As samm_controles.popup = CType(Page, FormularioASPX).popup
        t_obj_popup.a_bol_mostrarSAMM = False
        t_obj_popup.a_str_parametro = p_str_parametro
        t_obj_popup.a_str_titulo = p_str_titulo
        t_obj_popup.a_str_control = p_str_control
        t_obj_popup.a_bol_visible = True
    End Sub

    ''' <summary>
    ''' Returns the name typed in txt_nombre.
    ''' </summary>
    Public Function f_str_nombre() As String
        f_str_nombre = Me.txt_nombre.Text
    End Function

    ''' <summary>
    ''' Moves the record to a_int_idEstadoACambiar only for the quotation and requisition tables;
    ''' any other table value leaves the record unchanged.
    ''' </summary>
    Private Sub s_cambiarEstado()
        If a_dic_keyParametros.Item("t") = "doc_documento_cotizacion" Then
            Dim t_int_idDocumento As Integer = CInt(a_dic_keyParametros("id"))
            Dim t_obj_documento As New capadatos.samm_datos.doc_documento(t_int_idDocumento, a_int_idUsuarioActual)
            Dim t_obj_logica As Documento = New Documento()
            t_obj_logica.f_str_cambiarEstadoDocumento(t_obj_documento, a_int_idEstadoACambiar, a_str_empresaActual, web.f_str_licencia(), a_int_idUsuarioActual, a_str_empresaActual, a_str_empresaActual, False, "", Nothing, True, Nothing, Nothing, Nothing, True)
        ElseIf a_dic_keyParametros.Item("t") = "doc_documento_requisicion" Then
            Dim t_int_idDocumento As Integer = CInt(a_dic_keyParametros("id"))
            Dim t_obj_documento As New capadatos.samm_datos.doc_documento(t_int_idDocumento, a_int_idUsuarioActual)
            Dim t_obj_logica As Documento = New Documento()
            t_obj_logica.f_str_cambiarEstadoDocumento(t_obj_documento, a_int_idEstadoACambiar, a_str_empresaActual, web.f_str_licencia(), a_int_idUsuarioActual, a_str_empresaActual, a_str_empresaActual, False, "", Nothing, True, Nothing, Nothing, Nothing, True)
        End If
    End Sub

    ''' <summary>
    ''' Repeats the evaluation guard so saving is blocked whichever way this method is reached.
    ''' </summary>
    Private Sub s_Guardar()
        If Not f_bol_puedeGuardarPorEvaluacion() Then
            s_mostrarEvaluacionPendiente()
            Return
        End If
        ' Nothing means hdd_image held no data URL, and the method returns silently after clearing
        ' the error label.
        Dim t_by_arrayFirma As Byte() = f_by_obtenerFirma()
        Dim t_str_respuesta As String = ""

        lbl_errorCodigo.Text = ""
        If t_by_arrayFirma Is Nothing Then
            Return
        End If
        ' Passes an empty code and the decoded image bytes, the drawn counterpart of the code
        ' signing in bti_probarCodigo_Click.
        t_str_respuesta = t_obj_objeto.f_str_firmarObjeto(CInt(a_dic_keyParametros("id")), a_dic_keyParametros("t"), "", t_by_arrayFirma)

        ' On the accesoDenegado code the host is notified first; after that, either the mail popup
        ' opens or the state changes and the page reloads.
        If t_str_respuesta.Contains("|") AndAlso t_str_respuesta.Split("|"c)(0).Equals(respuesta.accesoDenegado.ToString()) Then
            RaiseEvent guardar(Me, New CommandEventArgs("firma", t_str_respuesta.Split("|"c)(1)))
            ' With mail chosen, the popup gets the target state id as its parameter and this panel
            ' hides; no state change or reload happens here.
            If chk_envioCorreo.Checked Then
                s_activarPopup("ort/pop_correoReporte.ascx", web.f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "pop_correoReporte"), CStr(a_int_idEstadoACambiar))
                Me.Visible = False
            Else
                ' A target of 0 means no mail configuration supplied a state in
                ' s_cargarfirmaObjeto, so nothing is changed.
                If Me.a_int_idEstadoACambiar > 0 Then
                    s_cambiarEstado()
                End If
                ' Response.Redirect ends the response, so nothing after it runs for this request.
                Response.Redirect(Request.RawUrl)
            End If
        Else
            lbl_errorCodigo.Text = t_str_respuesta.Split("|"c)(1)
            lbl_errorCodigo.Visible = lbl_errorCodigo.Text <> ""
        End If

    End Sub

    ''' <summary>
    ''' Returns True when p_int_idEstado is among the states listed for the document for this user,
    ''' company and role. For example, if the listed ids are 3 and 7, a target of 7 gives True,
    ''' while a target of 0 gives False.
    ''' </summary>
    Private Function f_bol_validaReglaDeEstados(ByVal p_obj_documento As capadatos.samm_datos.doc_documento, ByVal p_int_idEstado As Integer) As Boolean
        ' The role string goes through CInt, so it must be numeric.
        Dim t_dtt_estadosActual As DataTable = Documento.f_dtt_estadosDocumentoActual(p_obj_documento.a_int_id, a_int_idUsuarioActual, a_str_empresaActual, CInt(a_str_rolActual))
        For Each t_fila As DataRow In t_dtt_estadosActual.Rows
            If t_fila("id") = p_int_idEstado Then Return True
        Next

        Return False
    End Function

    ''' <summary>
    ''' Contact mode shows the password, confirmation and drawing controls for creating a signature,
    ''' and hides every control used to sign a record.
    ''' </summary>
    Private Sub s_cargarfirma(ByVal p_int_contacto As Integer)

        ' True when the contact has no stored signature; it only selects the warning message
        ' below, and the controls are shown either way.
        Dim t_bol_puedeFirmar As Boolean = t_obj_objeto.f_dtt_consultarFirmas("id_contacto=" & p_int_contacto, "", "").Rows.Count = 0

        ' The client click passes hdd_image's client id to save, so the postback carries the drawn
        ' image in that field, and the onclick attribute adds a confirm prompt whose cancel
        ' returns false.
        imb_guardarCodigo.OnClientClick = "save('" & hdd_image.ClientID & "');"
        imb_guardarCodigo.Attributes("onclick") = "javascript:if(!confirm('¿desea guardar la firma?')){return false;}"

        ' Every visibility below copies this flag: the creation controls follow it and the
        ' record-signing controls take its opposite.
        imb_guardarCodigo.Visible = True
        lbl_confirmarContraseña.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_seg", "confirmarContraseña")
        lbl_contraseña.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_ter", "ter_contacto_contrasena")
        lbl_confirmarContraseña.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_ter", "ter_contacto_confirmarContrasena")
        rfvContrasena.ErrorMessage = web.f_str_textoDesdeArchivoRecurso("res_mensajes", "contraseñaVacia")
        rfvContrasenaConfirmar.ErrorMessage = web.f_str_textoDesdeArchivoRecurso("res_mensajes", "contraseñaVacia")
        imb_guardarCodigo.Enabled = imb_guardarCodigo.Visible
        txt_contraseña.Enabled = imb_guardarCodigo.Visible
        txt_contraseña.Visible = imb_guardarCodigo.Visible
        txt_confirmarContraseña.Visible = imb_guardarCodigo.Visible
        txt_confirmarContraseña.Enabled = imb_guardarCodigo.Visible
        vls_login.Visible = imb_guardarCodigo.Visible
        vls_login.Enabled = imb_guardarCodigo.Visible
        lbl_contraseña.Visible = imb_guardarCodigo.Visible
        lbl_confirmarContraseña.Visible = imb_guardarCodigo.Visible
        btn_limpiarfirma.Visible = imb_guardarCodigo.Visible
        firmaEscrita.Visible = imb_guardarCodigo.Visible
        firmaCodigo.Visible = Not imb_guardarCodigo.Visible
        chk_envioCorreo.Visible = Not imb_guardarCodigo.Visible
        txt_codigoUsuario.Enabled = Not imb_guardarCodigo.Visible
        txt_codigoUsuario.Visible = Not imb_guardarCodigo.Visible
        lbl_codigoUsuario.Visible = Not imb_guardarCodigo.Visible
        bti_guardar.Visible = Not imb_guardarCodigo.Visible
        bti_guardar.Enabled = Not imb_guardarCodigo.Visible
        bti_limpiar.Visible = Not imb_guardarCodigo.Visible
        bti_limpiar.Enabled = Not imb_guardarCodigo.Visible

        ' The message is set, but the creation controls stay active.
        If Not t_bol_puedeFirmar Then
            lblMensaje.Text = web.f_str_textoDesdeArchivoRecurso("res_mensajes", "usuarioConFirma")
        End If


    End Sub

    ''' <summary>
    ''' Record mode hides the contact-creation controls, picks drawn or code signing, and works out
    ''' the state to set and whether mail can be offered.
    ''' </summary>
    Private Sub s_cargarfirmaObjeto()
        Dim t_bol_objetoFirmable As Boolean = False

        imb_guardarCodigo.Visible = False
        imb_guardarCodigo.Enabled = imb_guardarCodigo.Visible
        txt_contraseña.Enabled = imb_guardarCodigo.Visible
        txt_contraseña.Visible = imb_guardarCodigo.Visible
        txt_confirmarContraseña.Visible = imb_guardarCodigo.Visible
        vls_login.Visible = imb_guardarCodigo.Visible
        vls_login.Enabled = imb_guardarCodigo.Visible
        lbl_contraseña.Visible = imb_guardarCodigo.Visible
        lbl_confirmarContraseña.Visible = imb_guardarCodigo.Visible
        btn_limpiarfirma.Visible = imb_guardarCodigo.Visible
        firmaEscrita.Visible = Not imb_guardarCodigo.Visible
        firmaCodigo.Visible = Not imb_guardarCodigo.Visible
        txt_codigoUsuario.Enabled = Not imb_guardarCodigo.Visible
        txt_codigoUsuario.Visible = Not imb_guardarCodigo.Visible
        lbl_codigoUsuario.Visible = Not imb_guardarCodigo.Visible
        bti_guardar.Visible = Not imb_guardarCodigo.Visible
        bti_guardar.Enabled = Not imb_guardarCodigo.Visible
        bti_limpiar.Visible = Not imb_guardarCodigo.Visible
        bti_limpiar.Enabled = Not imb_guardarCodigo.Visible

        ' Same client save and confirm wiring as in contact mode, but on bti_guardar.
        bti_guardar.OnClientClick = "save('" & hdd_image.ClientID & "');"
        bti_guardar.Attributes("onclick") = "javascript:if(!confirm('¿desea guardar la firma?')){return false;}"

        ' Quotes in the table name are doubled before they enter the filter text; the id goes
        ' through CInt, so a non-numeric id throws here.
        Dim t_dtt_firmas As DataTable = capadatos.samm_datos.gen_firma.f_dttgen_firmas("idobjeto=" & CInt(a_dic_keyParametros("id")) & " and tabla='" & Replace(a_dic_keyParametros("t"), "'", "''") & "'", "", "id", a_str_empresaActual)
        ' Reset on every load so a target from an earlier request never carries over; it is set
        ' again below only for document tables.
        a_int_idEstadoACambiar = 0
        bti_guardar.Enabled = True
        ' Starts hidden because save was just enabled; the text is prepared for the document
        ' branch, which may disable save.
        lbl_mensajeConfiguracion.Visible = Not bti_guardar.Enabled
        lbl_mensajeConfiguracion.Text = web.f_str_textoDesdeArchivoRecurso("res_mensajes", "estadoNoPermitidoGuardar")

        'Si ya tienen firma asignada entonces no se debe mostrar el panel
        Me.Visible = t_dtt_firmas.Rows.Count = 0

        ' Access codes are typed masked.
        txt_codigoUsuario.TextMode = TextBoxMode.Password
        lbl_errorCodigo.Visible = False

        If a_dic_keyParametros.Item("t").ToLower = "ort_reportetecnico" Then
            'Si el reporte tiene varias ot se toma solo la primera que tenga algun usuario con codigo de acceso
            Dim t_str_idsOT As String = samcore.Miscelanea.f_str_campoToComas(capadatos.samm_datos.ort_programacion.f_dttort_programaciones("id_reportetecnico=" & CInt(a_dic_keyParametros.Item("id")), "", "[id_documento.ot] as 'ot'", ""), "ot")
            ' Comma list of work order ids from the report's programmings. For example, "12,15"
            ' gives up to two checks, stopping at the first work order that has a contact with an
            ' access code.
            Dim t_arr_ot() As String = t_str_idsOT.Split(","c)

            For Each t_str_ot As String In t_arr_ot
                t_bol_objetoFirmable = t_obj_objeto.f_bol_existeContactosConCodigoAcceso(CInt(t_str_ot))
                If t_bol_objetoFirmable Then
                    Exit For
                End If
            Next
        Else
            t_bol_objetoFirmable = t_obj_objeto.f_bol_existeContactosConCodigoAcceso(CInt(a_dic_keyParametros("id")))
        End If

        ' Code signing is offered when some contact has an access code; otherwise the drawn pad is
        ' shown.
        If t_bol_objetoFirmable Then
            firmaEscrita.Visible = False
            firmaCodigo.Visible = True
        Else
            firmaEscrita.Visible = True
            firmaCodigo.Visible = False
        End If
        bti_guardar.Focus()

        Dim t_dtt_correos As DataTable
        Dim t_obj_documento As capadatos.samm_datos.doc_documento_cotizacion

        chk_envioCorreo.Visible = False
        chk_envioCorreo2.Visible = False
        lbl_codigoUsuario.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "codigoUsuario")
        ' All three document types are loaded with the quotation data class so their subtype can
        ' be read.
        If a_dic_keyParametros.Item("t") = "doc_documento_cotizacion" Or _
            a_dic_keyParametros.Item("t") = "doc_documento_requisicion" Or _
            a_dic_keyParametros.Item("t") = "doc_documento_ordenCompra" Then

            t_obj_documento = New capadatos.samm_datos.doc_documento_cotizacion(CInt(a_dic_keyParametros("id")), 0)
            ' Selects mail configurations whose code starts with the reportesTecnicos value
            ' followed by "_" and that match the document subtype; only the first row's state is
            ' used.
            t_dtt_correos = capadatos.samm_datos.gen_envioCorreo.f_dttgen_envioCorreos("envioCorreo_codigo like '" & EnvioCorreo_Tipo.reportesTecnicos & "_%' AND id_subtipodocumento=" & t_obj_documento.a_int_id_subtipoDocumento, "", "id,id_estadoTipoDocumento", a_str_empresaActual)

            If t_dtt_correos.Rows.Count > 0 Then
                a_int_idEstadoACambiar = CInt(t_dtt_correos.Rows(0)("id_estadoTipoDocumento"))
            End If
            ' Save stays enabled only when the target state is currently allowed; with no
            ' configuration the target stays 0.
            bti_guardar.Enabled = f_bol_validaReglaDeEstados(t_obj_documento, a_int_idEstadoACambiar)
            lbl_mensajeConfiguracion.Visible = Not bti_guardar.Enabled

        Else
            ' Other records look up configurations for table ort_programacion and get no target
            ' state.
            t_dtt_correos = capadatos.samm_datos.gen_envioCorreo.f_dttgen_envioCorreos("envioCorreo_codigo like '" & EnvioCorreo_Tipo.reportesTecnicos & "_%' AND tabla='ort_programacion'", "", "id", a_str_empresaActual)
        End If
        ' Both mail checkboxes appear only when a configuration exists.
        If t_dtt_correos.Rows.Count > 0 Then

            chk_envioCorreo.Text = web.f_str_textoDesdeArchivoRecurso("res_botones", "check_correo_reporte")
            chk_envioCorreo.Visible = True

            chk_envioCorreo2.Text = web.f_str_textoDesdeArchivoRecurso("res_botones", "check_correo_reporte")
            chk_envioCorreo2.Visible = True

        End If

        ' Stored in ViewState so s_actualizarEstadoRequisitoEvaluacion can later combine them with
        ' the evaluation rule, including when the host calls it.
        a_bol_habilitaFirmaDibujada = bti_guardar.Enabled
        a_bol_habilitaFirmaCodigo = probarCodigo.Enabled

        s_actualizarEstadoRequisitoEvaluacion()
    End Sub
    ''' <summary>
    ''' Public so the host can reapply the rule after changing a_bol_exigirEvaluacion or
    ''' a_bol_evaluacionDiligenciada. Drawn save needs both the stored state permission and the
    ''' evaluation, while the code button needs only the evaluation.
    ''' </summary>
    Public Sub s_actualizarEstadoRequisitoEvaluacion()
        Dim t_bol_puedeGuardar As Boolean = f_bol_puedeGuardarPorEvaluacion()
        bti_guardar.Enabled = a_bol_habilitaFirmaDibujada AndAlso t_bol_puedeGuardar
        probarCodigo.Enabled = t_bol_puedeGuardar
        If Not t_bol_puedeGuardar Then
            s_mostrarEvaluacionPendiente()
        Else
            ' Clears the message only when it holds the evaluation text, leaving other
            ' configuration messages in place.
            If lbl_mensajeConfiguracion.Text = web.f_str_textoDesdeArchivoRecurso("res_mensajes", "evaluacionPendientes") Then
                lbl_mensajeConfiguracion.Text = ""
                lbl_mensajeConfiguracion.Visible = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' For example, required True and completed False gives False, while required False gives True
    ''' whatever the completion flag holds.
    ''' </summary>
    Private Function f_bol_puedeGuardarPorEvaluacion() As Boolean
        f_bol_puedeGuardarPorEvaluacion = Not a_bol_exigirEvaluacion OrElse a_bol_evaluacionDiligenciada
    End Function
    ''' <summary>
    ''' Writes the evaluation message into the shared configuration label, replacing whatever text
    ''' it held.
    ''' </summary>
    Private Sub s_mostrarEvaluacionPendiente()
        lbl_mensajeConfiguracion.Text = web.f_str_textoDesdeArchivoRecurso("res_mensajes", "evaluacionPendientes")
        lbl_mensajeConfiguracion.Visible = True
    End Sub

    ''' <summary>
    ''' Contact-mode save, which creates the contact's signature from the password and the drawn
    ''' image.
    ''' </summary>
    Protected Sub imb_guardarCodigo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imb_guardarCodigo.Click
        lblMensaje.Text = ""
        ' Address back to the signing form for the same contact, used to show the outcome.
        Dim t_str_dirigir As String = samm_logica.Aplicacion.f_str_sitioWeb & "/forms/general/firma.aspx?con=" & a_dic_keyParametros("con")
        Dim t_by_arrayFirma As Byte() = f_by_obtenerFirma()
        If t_by_arrayFirma IsNot Nothing Then
            ' The reply goes into the label first so it can be parsed below.
            lblMensaje.Text = t_obj_objeto.f_str_crearFirma(CInt(a_dic_keyParametros("con")), txt_contraseña.Text, t_by_arrayFirma)

            ' On the accesoDenegado code the window closes and the label is emptied. Otherwise the
            ' browser returns to firma.aspx with the text after the pipe as "er", which Page_Load
            ' shows from res_mensajes on that load.
            If lblMensaje.Text.Contains("|") AndAlso lblMensaje.Text.Split("|"c)(0) = respuesta.accesoDenegado.ToString() Then
                ScriptManager.RegisterStartupScript(Page, GetType(Page), "crearFirma", "javascript:window.close();", True)
                lblMensaje.Text = ""
            Else
                ScriptManager.RegisterStartupScript(Page, GetType(Page), "ExisteFirma", "javascript:document.location.href='" & t_str_dirigir & "&er=" & lblMensaje.Text.Split("|"c)(1) & "';", True)
            End If
        End If
        ' Hidden when empty, including when no image was drawn.
        lblMensaje.Visible = lblMensaje.Text <> ""
    End Sub
    ''' <summary>
    ''' Decodes the data URL in hdd_image into image bytes, or returns Nothing when the field is
    ''' empty or has no "base64," marker.
    ''' </summary>
    Private Function f_by_obtenerFirma() As Byte()
        Dim t_str_imagenBase64 As String = hdd_image.Value
        ' The marker is matched case-insensitively. For example, "data:image/png;base64,AAAA"
        ' splits into "data:image/png;" and "AAAA", so decoding continues with the second part.
        If (t_str_imagenBase64 = "") OrElse Split(t_str_imagenBase64, "base64,", , CompareMethod.Text).Length <= 1 Then Return Nothing
        t_str_imagenBase64 = Split(t_str_imagenBase64, "base64,", , CompareMethod.Text)(1)
        ' Makes sure the temp folder under archivos exists before returning; the decoded bytes are
        ' not written there.
        If (System.IO.Directory.Exists(Server.MapPath("../../archivos/temp")) = False) Then
            Directory.CreateDirectory(Server.MapPath("../../archivos/temp"))
        End If

        ' Throws a FormatException if the text after the marker is not valid base64.
        Return System.Convert.FromBase64String(t_str_imagenBase64)
    End Function

#End Region

End Class
