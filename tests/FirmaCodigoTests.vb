Imports Xunit

<Collection("sitio")>
Public Class FirmaCodigoTests

    Private ReadOnly sitio As Sitio

    Public Sub New(ByVal p_sitio As Sitio)
        sitio = p_sitio
    End Sub

    ''' <summary>
    ''' Opens the registration page for the contact and posts a drawing with the same code as
    ''' password and confirmation, the path that ends in Firmas.f_str_crearFirma.
    ''' </summary>
    Private Function Registrar(ByVal p_nav As Navegador, ByVal p_int_contacto As Integer, ByVal p_str_codigo As String) As String
        p_nav.Abrir("/forms/general/firma.aspx?con=" & p_int_contacto)
        Return p_nav.Enviar("Firma1$hdd_image", Dibujo, "Firma1$txt_contraseña", p_str_codigo, "Firma1$txt_confirmarContraseña", p_str_codigo, "Firma1$imb_guardarCodigo")
    End Function

    <Fact>
    Public Sub ElContactoRegistraSuFirmaYFirmaElReporteConSuCodigo()
        SembrarReporte(sitio, 1020, 520)
        SembrarUsuario(sitio, 20, TodosLosPermisos)
        sitio.Sql("INSERT INTO ter_contacto (id, id_tercero, nombre) VALUES (520, 520, 'Rosa');")
        Dim l_nav As New Navegador(sitio)
        l_nav.Ingresar(20)

        Assert.Contains("window.close();", Registrar(l_nav, 520, "clave520"))
        ' The code is stored on the contact and exactly one gen_firma row with tabla ter_contacto
        ' points at it.
        Assert.Equal("clave520|1", sitio.Sql("SELECT codigoAcceso||'|'||(SELECT count(*) FROM gen_firma WHERE tabla='ter_contacto' AND idobjeto=520) FROM ter_contacto WHERE id=520"))
        Assert.Contains("El contacto ya tiene una firma registrada", l_nav.Abrir("/forms/general/firma.aspx?con=520"))

        ' Contact 520 belongs to client 520 of work order 520, so the report shows code signing
        ' instead of the drawing pad.
        Dim l_str = l_nav.Abrir(Reporte(1020))
        Assert.Contains("Firma1_firmaCodigo", l_str)
        Assert.DoesNotContain("Firma1_firmaEscrita", l_str)
        Assert.Matches("name=""Firma1\$probarCodigo""[^>]*disabled=""disabled""", l_str)
        ' Posting the code while the evaluation is pending is refused and no signature is stored.
        Assert.Contains("Debe diligenciar la evaluación de la OT antes de firmar.", l_nav.Enviar("Firma1$txt_codigoUsuario", "clave520", "Firma1$probarCodigo"))
        Assert.Equal("0", sitio.Sql("SELECT count(*) FROM gen_firma WHERE idobjeto=1020"))

        ResponderEvaluacion(l_nav, 520)
        l_str = l_nav.Enviar("Firma1$txt_codigoUsuario", "clave520", "Firma1$probarCodigo")
        Assert.DoesNotContain("Firma1_firmaCodigo", l_str)
        ' The report's signature records contact 520 and the same bytes as the contact's
        ' registered signature; the comparison yields 1 when they are equal.
        Assert.Equal("520|1", sitio.Sql("SELECT id_contacto||'|'||(firma=(SELECT firma FROM gen_firma WHERE tabla='ter_contacto' AND idobjeto=520)) FROM gen_firma WHERE tabla='ort_reporteTecnico' AND idobjeto=1020"))
    End Sub

    <Fact>
    Public Sub UnCodigoErradoYUnContactoInexistenteFallanSinGuardar()
        ' No evaluation is seeded, so nothing blocks signing and a failure can only come from the
        ' code.
        SembrarReporte(sitio, 1021, 521, False)
        sitio.Sql("INSERT INTO ter_contacto (id, id_tercero, nombre, codigoAcceso) VALUES (521, 521, 'Tomas', 'clave521');")
        Dim l_nav = AbrirComo(sitio, 21, Reporte(1021))

        ' 'otra' matches no contact code, so no registered signature is found and this error text
        ' comes back.
        Assert.Contains("<span id=""Firma1_lbl_errorCodigo"" class=""mensaje"">Código de acceso no válido</span>", l_nav.Enviar("Firma1$txt_codigoUsuario", "otra", "Firma1$probarCodigo"))
        Assert.Equal("0", sitio.Sql("SELECT count(*) FROM gen_firma WHERE idobjeto=1021"))

        ' Contact 9521 does not exist; the failure key contactoNoExiste comes back in the er
        ' parameter and the page shows it as text.
        Dim l_str_destino = sitio.Base & "/forms/general/firma.aspx?con=9521&er=contactoNoExiste"
        Assert.Contains("document.location.href='" & l_str_destino & "';", Registrar(l_nav, 9521, "clave"))
        Assert.Contains("El contacto no existe.", l_nav.Abrir(l_str_destino))
        Assert.Equal("0", sitio.Sql("SELECT count(*) FROM gen_firma WHERE idobjeto=9521"))
    End Sub

End Class
