Imports Xunit

<Collection("sitio")>
Public Class EvaluacionTests

    Private ReadOnly sitio As Sitio

    Public Sub New(ByVal p_sitio As Sitio)
        sitio = p_sitio
    End Sub

    <Fact>
    Public Sub ElegirResponderYGuardarLaEvaluacionDeLaOT()
        SembrarReporte(sitio, 1002, 502)
        SembrarUsuario(sitio, 2, TodosLosPermisos)
        Dim l_nav = AbrirComo(sitio, 2, Reporte(1002))

        ' Choosing evaluation 502 posts the selector back; questions and options come back ordered
        ' by their orden column, not by id.
        Dim l_str = ElegirEvaluacion(l_nav, 502)
        ' Calidad (orden 1) is shown as question 1 and Atencion (orden 2) as question 2; line
        ' feeds are replaced because '.' in the pattern does not cross them.
        Assert.Matches("1\. Calidad.*Alta.*Baja.*2\. Atencion.*Buena.*Mala", l_str.Replace(vbLf, " "))
        ' The inactive question 5023 and the inactive option 50223 must not be rendered.
        Assert.DoesNotContain("Retirada", l_str)
        Assert.DoesNotContain("Vieja", l_str)
        Assert.Contains("/servicios/srv/evaluacion.aspx?d=", l_str)

        ' ctl00 is the first row shown, Calidad (5022), answered with Alta 50221; ctl01 is
        ' Atencion (5021), answered with Buena 50211.
        l_str = l_nav.Enviar("evaluacionOT$dtlDatos$ctl00$rblOpciones", "50221", "evaluacionOT$dtlDatos$ctl01$rblOpciones", "50211",
                             "evaluacionOT$tbox_observaciones$txt_texto", "Bien", "evaluacionOT$btiAceptar")
        Assert.Contains("La información se guardó correctamente.", l_str)
        Assert.Equal("Bien", sitio.Sql("SELECT observaciones FROM doc_documento_evaluacion WHERE id_documento=502 AND id_evaluacion=502"))
        ' Rows come back joined by line feeds and ordered by question id, so Atencion 5021 comes
        ' first even though it was shown second.
        Assert.Equal("5021|50211" & vbLf & "5022|50221", sitio.Sql("SELECT id_pregunta||'|'||id_opcionRespuesta FROM doc_documento_opcionRespuesta WHERE id_documento=502 ORDER BY id_pregunta"))

        ' Saving again with Calidad changed to Baja 50222 must update the existing answers: still
        ' one evaluation row and two answers.
        l_nav.Enviar("evaluacionOT$dtlDatos$ctl00$rblOpciones", "50222", "evaluacionOT$btiAceptar")
        Assert.Equal("1", sitio.Sql("SELECT count(*) FROM doc_documento_evaluacion WHERE id_documento=502"))
        Assert.Equal("5021|50211" & vbLf & "5022|50222", sitio.Sql("SELECT id_pregunta||'|'||id_opcionRespuesta FROM doc_documento_opcionRespuesta WHERE id_documento=502 ORDER BY id_pregunta"))
    End Sub

    <Fact>
    Public Sub UnaPreguntaSinResponderNoGuardaNada()
        SembrarReporte(sitio, 1003, 503)
        SembrarUsuario(sitio, 3, TodosLosPermisos)
        Dim l_nav = AbrirComo(sitio, 3, Reporte(1003))
        ElegirEvaluacion(l_nav, 503)

        Dim l_str = l_nav.Enviar("evaluacionOT$dtlDatos$ctl00$rblOpciones", "50321", "evaluacionOT$btiAceptar")

        Assert.Contains("Faltan campos obligatorios por diligenciar.", l_str)
        ' Adding both counts checks in one query that neither the evaluation nor the single given
        ' answer was saved.
        Assert.Equal("0", sitio.Sql("SELECT (SELECT count(*) FROM doc_documento_evaluacion WHERE id_documento=503) + (SELECT count(*) FROM doc_documento_opcionRespuesta WHERE id_documento=503)"))
    End Sub

    <Fact>
    Public Sub LosPermisosDelPerfilOcultanPreguntasODeshabilitanAceptar()
        SembrarReporte(sitio, 1004, 504)
        ' Profile 4 lacks versolucionevaluacion and profile 5 lacks crearEvaluacion; the first
        ' hides the questions and the button, the second keeps the questions but disables Aceptar.
        SembrarUsuario(sitio, 4, "crearEvaluacion", "editarEvaluacion")
        SembrarUsuario(sitio, 5, "editarEvaluacion", "versolucionevaluacion")
        Dim l_nav = AbrirComo(sitio, 4, Reporte(1004))
        Dim l_str = ElegirEvaluacion(l_nav, 504)
        Assert.DoesNotContain("1. Calidad", l_str)
        Assert.DoesNotContain("btiAceptar", l_str)

        ' The same browser signs in again as user 5 and reloads the report before choosing the
        ' evaluation anew.
        l_nav.Ingresar(5)
        l_nav.Abrir(Reporte(1004))
        l_str = ElegirEvaluacion(l_nav, 504)
        Assert.Contains("1. Calidad", l_str)
        Assert.Contains("name=""evaluacionOT$btiAceptar"" id=""evaluacionOT_btiAceptar"" class=""aspNetDisabled""", l_str)
    End Sub

    <Fact>
    Public Sub LaPersonaEncuestadaSeExigeSoloSiLaEmpresaLoConfigura()
        SembrarReporte(sitio, 1005, 505)
        SembrarUsuario(sitio, 6, TodosLosPermisos)
        ' The parameter is stored only for company 9, and the user signs in to company 9 to pick
        ' it up.
        sitio.Sql("INSERT INTO gen_parametro (nombre, grupo, empresa, valor) VALUES ('evaluacion_personaEncuestadaRequerida', 'evaluacion', '9', '1');")
        Dim l_nav = AbrirComo(sitio, 6, Reporte(1005), "9")

        ' Both answers without a surveyed person save nothing while the parameter is on.
        ResponderEvaluacion(l_nav, 505)
        Assert.Equal("0", sitio.Sql("SELECT count(*) FROM doc_documento_evaluacion WHERE id_documento=505"))
        l_nav.Enviar("evaluacionOT$txtPersonaEncuestada", "Luisa", "evaluacionOT$btiAceptar")
        Assert.Equal("Luisa", sitio.Sql("SELECT personaEncuestada FROM doc_documento_evaluacion WHERE id_documento=505"))

        ' Signing in again without naming company 9 removes the field, so the requirement comes
        ' from that company's parameter row.
        l_nav.Ingresar(6)
        Assert.DoesNotContain("txtPersonaEncuestada", l_nav.Abrir(Reporte(1005)))
    End Sub

End Class
