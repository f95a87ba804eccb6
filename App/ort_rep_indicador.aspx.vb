' Serves the signing page for a report named by the query string ("id", "t", "r"), where users
' sign, optionally fill in a work-order evaluation first, and get a public link to the report.
' Page_Init hands the signature control its context, and Page_Load builds the links, binds the
' evaluation on first load and recomputes whether signing needs that evaluation. When the
' signature control raises its save event, the report is rendered to PDF and stored either in the
' database or under the "archivos" folder. Evaluation and OT lookups apply only when "t" is
' "ort_reporteTecnico" and "id" is numeric.
Imports samm_logica
Imports samcore
Imports capadatos
Imports samm_web
Imports System.IO

Imports System.Data.SqlClient
Imports capadatos.samm_datos
Imports samm_componentes
Imports System.Web.UI


Partial Class forms_ort_rep_indicador
   Inherits FormularioASPX
#Region "Firmar"

   Private Sub s_guardarFirma(ByVal p_int_idReporte As Integer, ByVal p_int_usuarioActual As Integer, ByVal p_str_eid As String, ByVal p_str_uid As String)

   End Sub
   ''' <summary>
   ''' Renders the report to PDF and stores it as the signature document. It returns the insert
   ''' result only in the database branch and "" in the file branch. The file name is the "firma"
   ''' resource label, an underscore and a timestamp in day-month-year-hour-minute form, so two
   ''' saves for the same report in the same minute get the same name.
   ''' </summary>
   Private Function f_str_guardarregistrofirma(ByVal p_int_id As Integer) As String
      Dim l_str_resultado As String
      Dim l_str_documentoGeneradoSena As String = samm_logica.Aplicacion.f_str_parametroGeneral(enu_config.general_documentoGeneradoSena.ToString(), "general", web.f_str_empresaActual())
      Dim l_str_archivo As String
      Dim l_by_pdf As Byte()
      l_str_resultado = ""
      l_str_archivo = samcore.Aplicacion.f_str_textoRecurso("res_etiquetas_gen", "firma") & "_" & Now.ToString("ddMMyyyyHHmm") & ".pdf"


      'Salvar firma en la base de datos 

      l_by_pdf = web.f_by_reporte(p_int_id, Request.QueryString("r"))

      ' The general parameter "1" stores the PDF as a gen_archivo row tied to the query-string
      ' object and table. Any other value writes it to disk under archivos/<t>/<id>/.
      If l_str_documentoGeneradoSena = "1" Then

         Dim l_archivo As New gen_archivo(web.f_int_usuarioActual)
         l_archivo.a_int_idObjeto = Request.QueryString("id")
         l_archivo.a_str_archivo = l_str_archivo
         l_archivo.a_str_archivoBinario = l_by_pdf
         l_archivo.a_str_descripcion = l_str_archivo
         l_archivo.a_str_archivo_codigo = "archivofirma"
         l_archivo.a_str_tabla = Request.QueryString("t")

         l_str_resultado = l_archivo.f_strInsertar(web.f_str_licencia(True), web.f_str_empresaActual(), Nothing)
      Else

         Dim l_str_carpetaArchivos As String = System.Web.HttpContext.Current.Server.MapPath("../../archivos/")
         Dim l_str_carpetaDestino As String = System.Web.HttpContext.Current.Server.MapPath("../../archivos/" & Request.QueryString("t") & "/" & Request.QueryString("id"))

         ' The destination is built from query-string values, so it is checked against the
         ' archivos root before any folder is created.
         If Not f_bol_rutaDentroDeCarpeta(l_str_carpetaDestino, l_str_carpetaArchivos) Then
            Throw New ArgumentException("Ruta de archivo no válida.")
         End If

         If Not Directory.Exists(l_str_carpetaDestino) Then
            Directory.CreateDirectory(l_str_carpetaDestino)
         End If


         Dim l_str_fullPath As String = System.Web.HttpContext.Current.Server.MapPath("../../archivos/" & Request.QueryString("t") & "/" & Request.QueryString("id") & "/" & l_str_archivo)

         ' Checked a second time after the file name is appended, against the destination folder
         ' itself.
         If Not f_bol_rutaDentroDeCarpeta(l_str_fullPath, l_str_carpetaDestino) Then
            Throw New ArgumentException("Ruta de archivo no válida.")
         End If


         Dim l_fileStream As FileStream
         ' FileMode.Create replaces an existing file with the same name.
         l_fileStream = New FileStream(l_str_fullPath, FileMode.Create)

         l_fileStream.Write(l_by_pdf, 0, l_by_pdf.Length)

         l_fileStream.Close()

      End If


      Return l_str_resultado
   End Function

   ''' <summary>
   ''' Both paths go through GetFullPath, so ".." segments are resolved before comparing, and
   ''' trailing separators are trimmed so a folder matches itself. For example, with folder
   ''' C:\app\archivos, the path C:\app\archivos\t\5 passes and C:\app\archivos2\x fails, because
   ''' the prefix must end in a separator. The path C:\app\archivos\..\web also fails.
   ''' </summary>
   Private Function f_bol_rutaDentroDeCarpeta(ByVal p_str_ruta As String, ByVal p_str_carpeta As String) As Boolean
      Dim l_str_carpeta As String = Path.GetFullPath(p_str_carpeta).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
      Dim l_str_ruta As String = Path.GetFullPath(p_str_ruta).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
      Return String.Equals(l_str_ruta, l_str_carpeta, StringComparison.OrdinalIgnoreCase) OrElse
         l_str_ruta.StartsWith(l_str_carpeta & Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase)
   End Function

   ''' <summary>
   ''' The stored signature is what f_bol_reporteFirmado finds afterwards, so the evaluation is
   ''' hidden and the requirement recomputed in that order.
   ''' </summary>
   Protected Sub Firma1_guardar(ByVal sender As Object, ByVal e As System.EventArgs) Handles Firma1.guardar
      f_str_guardarregistrofirma(Request.QueryString("id"))

      If f_bol_reporteFirmado() Then
         evaluacionOT.Visible = False
      End If

      s_configurarRequisitoEvaluacionFirma()

   End Sub

   ''' <summary>
   ''' Saving an evaluation changes a_bol_evaluacionGuardadaEnCarga, so the signature control's
   ''' requirement state must be refreshed.
   ''' </summary>
   Protected Sub evaluacionOT_guardado(ByVal sender As Object, ByVal e As EventArgs) Handles evaluacionOT.guardado
      s_configurarRequisitoEvaluacionFirma()
   End Sub

#End Region

   Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
      ' Keys "id", "t", "con" and "er" are taken from the page's parameters for the signature
      ' control.
      popup = popup1
      ' Firma1 reads these in its Load with no null check.
      Firma1.a_dic_keyParametros = f_dic_parametros("id", "t", "con", "er")
      Firma1.a_int_idUsuarioActual = web.f_int_usuarioActual()
      Firma1.a_str_empresaActual = web.f_str_empresaActual()
      Firma1.a_str_rolActual = web.f_str_rolActual()
   End Sub

   Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
      Page.Title = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "firmaReporte")

      s_inicializar()
      s_inicializarOT()

      ' Binding only on first load keeps the evaluation control's in-progress state across
      ' postbacks.
      If Not IsPostBack Then
         s_enlazarEvaluacion()
      End If

      ' Runs on every load, after the evaluation's visibility is settled, so the signature control
      ' matches the current state.
      s_configurarRequisitoEvaluacionFirma()

      If link_reportePublico.InnerHtml = "" Then
         s_generarLinkSinSesion()
      End If


   End Sub

   ''' <summary>
   ''' The evaluation is hidden when the report already has a signature or no OT document is linked.
   ''' Otherwise it opens editable and requires a new evaluation for that document.
   ''' </summary>
   Private Sub s_enlazarEvaluacion()
      If f_bol_reporteFirmado() Then
         evaluacionOT.Visible = False
         Return
      End If

      Dim l_int_documento As Integer = f_int_obtenerDocumentoOT()

      If l_int_documento <= 0 Then
         evaluacionOT.Visible = False
         Return
      End If

      evaluacionOT.a_bol_soloLectura = False
      evaluacionOT.a_bol_exigirNuevaEvaluacion = True
      evaluacionOT.s_iniciarNuevaCarga()
      evaluacionOT.s_enlazar(l_int_documento)
   End Sub

   ''' <summary>
   ''' Evaluation is required only when the control is visible, has active evaluations and the
   ''' report is unsigned. It counts as filled in when it is not required or was saved during this
   ''' load.
   ''' </summary>
   Private Sub s_configurarRequisitoEvaluacionFirma()
      Dim l_bol_exigirEvaluacion As Boolean = evaluacionOT.Visible AndAlso evaluacionOT.a_bol_hayEvaluacionesActivas AndAlso Not f_bol_reporteFirmado()
      Firma1.a_bol_exigirEvaluacion = l_bol_exigirEvaluacion
      Firma1.a_bol_evaluacionDiligenciada = Not l_bol_exigirEvaluacion OrElse evaluacionOT.a_bol_evaluacionGuardadaEnCarga
      Firma1.s_actualizarEstadoRequisitoEvaluacion()
   End Sub

   ''' <summary>
   ''' Returns the OT document id of the first programming linked to the report with an id above 0,
   ''' or 0 when there is none or the query string does not qualify.
   ''' </summary>
   Private Function f_int_obtenerDocumentoOT() As Integer
      If Request.QueryString("t") <> "ort_reporteTecnico" OrElse Not IsNumeric(Request.QueryString("id")) Then
         Return 0
      End If

      Dim dtt_programaciones As DataTable
      dtt_programaciones = ort_programacion.f_dttort_programaciones("id_reporteTecnico=" & CInt(Request.QueryString("id")) & " and [id_documento.ot]>0", "[id_documento.ot]", "top 1 [id_documento.ot]", web.f_str_empresaActual("ort_programacion"))

      If dtt_programaciones.Rows.Count = 0 Then
         Return 0
      End If

      Return CInt(dtt_programaciones.Rows(0)("id_documento.ot"))
   End Function

   ''' <summary>
   ''' True when any gen_firma row exists for this id and table.
   ''' </summary>
   Private Function f_bol_reporteFirmado() As Boolean
      If Request.QueryString("t") <> "ort_reporteTecnico" OrElse Not IsNumeric(Request.QueryString("id")) Then
         Return False
      End If

      Dim dtt_firmas As DataTable
      dtt_firmas = gen_firma.f_dttgen_firmas("idobjeto=" & CInt(Request.QueryString("id")) & " and tabla='" & Request.QueryString("t") & "'", "", "id", web.f_str_empresaActual())

      Return dtt_firmas.Rows.Count > 0
   End Function


   Sub s_inicializar()
      lbl_reportePublico.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas", "linkreportepublico") & " "
      hyp_logoSamm.NavigateUrl = f_str_sitioSammNew()
      s_generarLinkSinSesion()
   End Sub

   Private Function f_str_sitioSammNew() As String
      Dim l_url_referrer As Uri = Request.UrlReferrer
      Dim l_str_sitioActual As String = Request.Url.GetLeftPart(UriPartial.Authority) & Request.ApplicationPath.TrimEnd("/"c)
      Dim l_str_sitioSammNew As String

      If l_url_referrer IsNot Nothing AndAlso (l_url_referrer.Scheme = Uri.UriSchemeHttp OrElse l_url_referrer.Scheme = Uri.UriSchemeHttps) AndAlso
         String.Equals(l_url_referrer.Host, Request.Url.Host, StringComparison.OrdinalIgnoreCase) Then
         Dim l_int_indiceForms As Integer = l_url_referrer.AbsolutePath.IndexOf("/forms/", StringComparison.OrdinalIgnoreCase)

         If l_int_indiceForms >= 0 Then
            Dim l_str_sitioReferrerBase As String = l_url_referrer.GetLeftPart(UriPartial.Authority)
            Dim l_str_rutaReferrer As String = l_url_referrer.AbsolutePath.Substring(0, l_int_indiceForms)
            Dim l_str_sitioReferrer As String = l_str_sitioReferrerBase & l_str_rutaReferrer.TrimEnd("/"c)

            If Not String.Equals(l_str_sitioReferrer, l_str_sitioActual, StringComparison.OrdinalIgnoreCase) Then
               Session("urlSammNewReporteTecnico") = l_str_sitioReferrer
            End If
         End If
      End If

      l_str_sitioSammNew = TryCast(Session("urlSammNewReporteTecnico"), String)

      Dim l_uri_sitioSammNew As Uri = Nothing
      ' The stored value is returned only if it is an absolute URI on the current host and differs
      ' from the current site. Otherwise "" is returned, and callers treat that as "no link".
      If Uri.TryCreate(l_str_sitioSammNew, UriKind.Absolute, l_uri_sitioSammNew) AndAlso
         String.Equals(l_uri_sitioSammNew.Host, Request.Url.Host, StringComparison.OrdinalIgnoreCase) Then
         If Not String.Equals(l_str_sitioSammNew.TrimEnd("/"c), l_str_sitioActual, StringComparison.OrdinalIgnoreCase) Then
            Return l_str_sitioSammNew.TrimEnd("/"c)
         End If
      End If

      Return ""
   End Function

   ''' <summary>
   ''' The OT label, link and comment stay hidden unless a linked OT programming exists and
   ''' f_str_sitioSammNew gives a base URL.
   ''' </summary>
   Private Sub s_inicializarOT()
      lbl_ot.Visible = False
      hyp_ot.Visible = False
      lbl_cmmOT.Visible = False

      If Request.QueryString("t") <> "ort_reporteTecnico" OrElse Not IsNumeric(Request.QueryString("id")) Then
         Return
      End If

      Dim dtt_programaciones As DataTable
      dtt_programaciones = ort_programacion.f_dttort_programaciones("id_reporteTecnico=" & CInt(Request.QueryString("id")) & " and [id_documento.ot]>0", "[id_documento.ot]", "top 1 [id_documento.ot],[doc_documento_ot_documento_numero],[doc_documento_ot_prefijo]", web.f_str_empresaActual("ort_programacion"))

      Dim l_str_sitioSammNew As String = f_str_sitioSammNew()

      If dtt_programaciones.Rows.Count > 0 AndAlso l_str_sitioSammNew <> "" Then
         Dim dtt_documento As DataTable = doc_documento.f_dttdoc_documentos("active = 1 and id=" & CInt(dtt_programaciones.Rows(0)("id_documento.ot")), "", "", web.f_str_empresaActual())

         lbl_ot.Text = web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_ot_documento_ot") & ": "
         lbl_ot.Visible = True
         ' The link text is prefix and number joined by a dash, for example "OT" and 15 give
         ' "OT-15".
         hyp_ot.Text = dtt_programaciones.Rows(0)("doc_documento_ot_prefijo") & "-" & dtt_programaciones.Rows(0)("doc_documento_ot_documento_numero")
         hyp_ot.NavigateUrl = l_str_sitioSammNew & "/forms/doc/doc_documento_ot.aspx?id=" & dtt_programaciones.Rows(0)("id_documento.ot")
         hyp_ot.Visible = True

         ' The comment is shown only for an active document whose "documento" value is non-null
         ' and non-blank.
         If dtt_documento.Rows.Count > 0 AndAlso Not IsDBNull(dtt_documento.Rows(0)("documento")) AndAlso dtt_documento.Rows(0)("documento").ToString().Trim() <> "" Then
            lbl_cmmOT.Text = " " & dtt_documento.Rows(0)("documento").ToString()
            lbl_cmmOT.Visible = True
         End If

      End If

   End Sub

   ''' <summary>
   ''' Builds the public link by taking everything after "?" in the current URL, encrypting it and
   ''' URL-encoding it into a single "qry" parameter. The page path has "forms/ort" swapped for
   ''' "servicios/reporte", so ...forms/ort/page.aspx?id=5&amp;t=x becomes
   ''' ...servicios/reporte/page.aspx?qry=&lt;encrypted&gt;. The URL must carry a query string,
   ''' because Split("?"c)(1) has no element without one.
   ''' </summary>
   Sub s_generarLinkSinSesion()
      Dim l_criptografia As ICriptografia = FabricaCriptografia.f_obj_obtenerCriptografia()
      Dim l_idReporte As String
      ' Spaces are turned back into "+" before encrypting.
      Dim l_str_idReporte As String = System.Web.HttpContext.Current.Request.Url.AbsoluteUri.Split("?"c)(1).Replace(" ", "+")
      Dim l_reporte As String = System.Web.HttpContext.Current.Request.Url.AbsoluteUri.Split("?"c)(0).Replace("forms/ort", "servicios/reporte")
      l_idReporte = Server.UrlEncode(l_criptografia.f_str_encriptar(l_str_idReporte, ""))


      l_reporte = l_reporte & "?qry=" & l_idReporte
      link_reportePublico.HRef = l_reporte
      link_reportePublico.InnerText = web.f_str_textoDesdeArchivoRecurso("res_etiquetas", "abrirreportepublico")

   End Sub

End Class
