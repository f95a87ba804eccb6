Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

<Collection("sitio")>
Public Class PublicaYMovilTests

    Private ReadOnly sitio As Sitio

    Public Sub New(ByVal p_sitio As Sitio)
        sitio = p_sitio
    End Sub

    <Fact>
    Public Sub ElEnlacePublicoDeLaEvaluacionSeRespondeUnaSolaVezSinIngreso()
        SembrarReporte(sitio, 1040, 540)
        SembrarUsuario(sitio, 40, TodosLosPermisos)
        Dim l_nav = AbrirComo(sitio, 40, Reporte(1040))
        Dim l_str = ElegirEvaluacion(l_nav, 540)
        ' Takes the href from the single-quoted evaluation anchor. If there is no match, the value
        ' is empty and Abrir then requests the site base.
        Dim l_str_enlace = Regex.Match(l_str, "<a href='([^']*/servicios/srv/evaluacion\.aspx\?d=[^']*)'>").Groups(1).Value

        ' A new Navegador has its own empty cookie container, so the link is opened with no
        ' signed-in session.
        Dim l_publico As New Navegador(sitio)
        l_str = l_publico.Abrir(l_str_enlace)
        Assert.Contains("1. Calidad", l_str)
        Assert.DoesNotContain("ddl_valores", l_str)
        ' The two radio lists are set to the given option values. The last, unpaired name is the
        ' button that is pressed.
        l_str = l_publico.Enviar("evaluacion$dtlDatos$ctl00$rblOpciones", "54021", "evaluacion$dtlDatos$ctl01$rblOpciones", "54012", "evaluacion$btiAceptar")
        Assert.Contains("La información se guardó correctamente.", l_str)
        Assert.Equal("540|2", sitio.Sql("SELECT id_evaluacion||'|'||(SELECT count(*) FROM doc_documento_opcionRespuesta WHERE id_documento=540) FROM doc_documento_evaluacion WHERE id_documento=540"))

        ' A fresh session has no cookies, so the refusal can only come from what the first answer
        ' saved on the site.
        l_str = New Navegador(sitio).Abrir(l_str_enlace)
        Assert.Contains("La evaluación ya fue diligenciada y no se puede modificar.", l_str)
        Assert.DoesNotContain("btiAceptar", l_str)
    End Sub

    <Fact>
    Public Sub UnaSesionVencidaVaDeLaPaginaMovilALaSalida()
        ' Redirects are not followed here, so Respuesta keeps the 302 itself and its Location
        ' header can be checked.
        Dim l_sin As New Navegador(sitio, False)
        l_sin.Abrir("/mob/")
        Assert.Equal(HttpStatusCode.Found, l_sin.Respuesta.StatusCode)
        Assert.Equal(sitio.Base & "/forms/publica/logout.aspx?url=../../mob", l_sin.Respuesta.Headers.Location.ToString())

        Dim l_nav As New Navegador(sitio)
        Assert.Contains("btn_ingresar", l_nav.Abrir("/mob/"))
        l_nav.Enviar("txt_usuario", "41", "txt_empresa", "1", "txt_rol", "2", "txt_licencia", "L1", "btn_ingresar")
        ' Pagina holds the page reached after the sign-in post, once redirects have been followed.
        Assert.Contains("<p>Inicio móvil</p>", l_nav.Pagina)
        Assert.Contains("<p>Inicio móvil</p>", l_nav.Abrir("/mob/"))
    End Sub

End Class
