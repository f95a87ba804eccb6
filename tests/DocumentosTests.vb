Imports System.IO
Imports Xunit

''' <summary>
''' The shared "sitio" collection makes xUnit run these classes one after another against the same
''' Sitio given to the constructor, so rows from other tests stay in the database and ids must not
''' clash.
''' </summary>
<Collection("sitio")>
Public Class DocumentosTests

    Private ReadOnly sitio As Sitio

    Public Sub New(ByVal p_sitio As Sitio)
        sitio = p_sitio
    End Sub

    ''' <summary>
    ''' Quotation p_int_doc in status &lt;doc&gt;1 whose e-mail configuration moves it to &lt;doc&gt;2; role 2 may do it
    ''' when p_bol_permitido.
    ''' </summary>
    Private Function Cotizacion(ByVal p_int_doc As Integer, ByVal p_bol_permitido As Boolean) As Navegador
        ' Status ids are built from the document id: document 530 starts in 5301, and the
        ' '7_cotizacion' mail setting for subtype 530 names 5302 as the status after sending.
        sitio.Sql($"INSERT INTO doc_documento (id, id_subtipoDocumento, id_estadoTipoDocumento, empresa) VALUES ({p_int_doc}, {p_int_doc}, {p_int_doc}1, '1');
            INSERT INTO gen_envioCorreo (envioCorreo_codigo, tabla, id_subtipodocumento, id_estadoTipoDocumento) VALUES ('7_cotizacion', 'doc_documento', {p_int_doc}, {p_int_doc}2);")
        ' Without this rule role 2 has no path from <doc>1 to <doc>2, which is what
        ' UnCambioDeEstadoNoPermitidoDeshabilitaLaFirma relies on.
        If p_bol_permitido Then sitio.Sql($"INSERT INTO doc_reglaEstado (id_rol, id_estadoOrigen, id_estadoDestino) VALUES (2, {p_int_doc}1, {p_int_doc}2);")
        Dim l_nav = AbrirComo(sitio, 30, Reporte(p_int_doc, "doc_documento_cotizacion"))
        Return l_nav
    End Function

    <Fact>
    Public Sub FirmarUnaCotizacionCambiaSuEstado()
        Dim l_nav = Cotizacion(530, True)
        Assert.Contains("Enviar el reporte por correo", l_nav.Pagina)

        l_nav.Enviar("Firma1$hdd_image", Dibujo, "Firma1$bti_guardar")

        ' Signing alone moves the quotation to the mail setting's status, 5301 to 5302, because
        ' the rule allows it.
        Assert.Equal("5302", sitio.Sql("SELECT id_estadoTipoDocumento FROM doc_documento WHERE id=530"))
    End Sub

    <Fact>
    Public Sub FirmarConCorreoEnviaElPdfYCambiaElEstado()
        Dim l_nav = Cotizacion(531, True)

        Dim l_str = l_nav.Enviar("Firma1$hdd_image", Dibujo, "Firma1$chk_envioCorreo", "on", "Firma1$bti_guardar")
        Assert.Contains("<h3><span id=""popup1_lbl_titulo"">Enviar reporte por correo</span></h3>", l_str)
        ' With the mail box ticked the status stays 5311 while the send popup is open; it moves
        ' only once a mail goes out.
        Assert.Equal("5311", sitio.Sql("SELECT id_estadoTipoDocumento FROM doc_documento WHERE id=531"))

        Dim l_str_carpeta = Path.Combine(Sitio.Carpeta, "App_Data/correo")
        ' An empty address list is rejected: no mail file is written and the status is unchanged.
        Assert.Contains("Faltan campos obligatorios por diligenciar.", l_nav.Enviar("popup1$ctl_popup$txt_correos", "", "popup1$ctl_popup$btn_enviar"))
        Assert.False(Directory.Exists(l_str_carpeta) AndAlso Directory.GetFiles(l_str_carpeta).Length > 0)
        Assert.Equal("5311", sitio.Sql("SELECT id_estadoTipoDocumento FROM doc_documento WHERE id=531"))

        l_nav.Enviar("popup1$ctl_popup$txt_correos", "ana@ejemplo.co; luis@ejemplo.co", "popup1$ctl_popup$btn_enviar")

        Assert.DoesNotContain("popup1_lbl_titulo", l_nav.Pagina)
        Dim l_str_correo = File.ReadAllText(Assert.Single(Directory.GetFiles(l_str_carpeta)))
        Assert.Contains("ana@ejemplo.co", l_str_correo)
        Assert.Contains("luis@ejemplo.co", l_str_correo)
        Assert.Contains("application/pdf; name=rep_reporteTecnico.pdf", l_str_correo)
        ' The 8 bytes of "%PDF-1.4" give 12 base64 characters, the last group padded; only the
        ' first 8 characters, which encode "%PDF-1", stay the same when more bytes follow inside
        ' the attachment.
        Assert.Contains(Convert.ToBase64String(Text.Encoding.Latin1.GetBytes("%PDF-1.4")).Substring(0, 8), l_str_correo)
        Assert.Equal("5312", sitio.Sql("SELECT id_estadoTipoDocumento FROM doc_documento WHERE id=531"))
    End Sub

    <Fact>
    Public Sub UnCambioDeEstadoNoPermitidoDeshabilitaLaFirma()
        Dim l_nav = Cotizacion(532, False)

        Assert.Contains("El estado actual del documento no permite firmarlo.", l_nav.Pagina)
        ' The pattern stays inside the button's own tag, so a disabled attribute on another
        ' control does not count.
        Assert.Matches("name=""Firma1\$bti_guardar""[^>]*disabled=""disabled""", l_nav.Pagina)
    End Sub

End Class
