Imports Xunit

<Collection("sitio")>
Public Class PaginaFirmaTests

    Private ReadOnly sitio As Sitio

    Public Sub New(ByVal p_sitio As Sitio)
        sitio = p_sitio
    End Sub

    <Fact>
    Public Sub LaPaginaDeFirmaMuestraReporteOTEvaluacionYFirma()
        SembrarReporte(sitio, 1001, 501)
        SembrarUsuario(sitio, 1, TodosLosPermisos)
        Dim l_nav As New Navegador(sitio)
        l_nav.Ingresar(1)

        ' The second argument is sent as the Referer header, joined to the site base, so the page
        ' receives the request as if it had come from the document list.
        Dim l_str = l_nav.Abrir(Reporte(1001), "/otra/forms/doc/lista.aspx")

        Assert.Matches("<title>\s*Firma del reporte técnico\s*</title>", l_str)
        ' The query string of the public report link changes from run to run, so it is matched
        ' with [^"]+. The dots and the question mark in the path are escaped.
        Assert.Matches("id=""link_reportePublico"" href=""" & sitio.Base & "/servicios/reporte/ort_rep_indicador\.aspx\?qry=[^""]+""", l_str)
        Assert.Contains("href=""" & sitio.Base & "/otra/forms/doc/doc_documento_ot.aspx?id=501"">OT-501</a><span id=""lbl_cmmOT""> Mantenimiento 501</span>", l_str)
        Assert.Contains("<option value=""501"">Satisfaccion 501</option>", l_str)
        Assert.Contains("<canvas class=""firma""", l_str)
        Assert.Contains("js/Interfaz/firma.js", l_str)
    End Sub

End Class
