Imports System.IO
Imports Xunit

<Collection("sitio")>
Public Class FirmaDibujadaTests

    Private ReadOnly sitio As Sitio

    Public Sub New(ByVal p_sitio As Sitio)
        sitio = p_sitio
    End Sub

    Private Function Firmar(ByVal p_nav As Navegador, ByVal p_str_dibujo As String) As String
        Return p_nav.Enviar("Firma1$hdd_image", p_str_dibujo, "Firma1$bti_guardar")
    End Function

    <Fact>
    Public Sub LaFirmaDibujadaSeGuardaYElPdfFirmadoQuedaEnDisco()
        ' Without an evaluation the page has no evaluation block, so the drawing can be saved at
        ' once.
        SembrarReporte(sitio, 1010, 510, False)
        Dim l_nav = AbrirComo(sitio, 10, Reporte(1010))

        Dim l_str = Firmar(l_nav, Dibujo)

        Assert.DoesNotContain("Firma1_firmaEscrita", l_str)
        Assert.DoesNotContain("evaluacionOT", l_str)
        ' The stored bytes must equal the decoded base64 after the comma of the data URL, compared
        ' as hex.
        Assert.Equal("ort_reporteTecnico|" & Convert.ToHexString(Convert.FromBase64String(Dibujo.Split(","c)(1))),
                     sitio.Sql("SELECT tabla||'|'||hex(firma) FROM gen_firma WHERE idobjeto=1010"))
        Dim l_arr = Directory.GetFiles(Path.Combine(Sitio.Carpeta, "archivos/ort_reporteTecnico/1010"))
        ' The signed PDF goes to archivos/<tabla>/<id> as firma_ followed by 12 digits.
        Assert.Matches("/firma_\d{12}\.pdf$", Assert.Single(l_arr))
        Dim l_str_pdf = File.ReadAllText(l_arr(0))
        Assert.StartsWith("%PDF", l_str_pdf)
        ' The text is the report name from the r parameter and the record id, inside a PDF string
        ' literal.
        Assert.Contains("(Reporte rep_reporteTecnico - registro 1010)", l_str_pdf)
    End Sub

    <Fact>
    Public Sub ConDocumentoGeneradoSenaElPdfVaALaBaseDeDatos()
        SembrarReporte(sitio, 1012, 512, False)
        ' With general_documentoGeneradoSena set for company 8, the PDF is stored in gen_archivo
        ' under code archivofirma and no folder is made on disk.
        sitio.Sql("INSERT INTO gen_parametro (nombre, grupo, empresa, valor) VALUES ('general_documentoGeneradoSena', 'general', '8', '1');")
        Dim l_nav = AbrirComo(sitio, 12, Reporte(1012), "8")

        Firmar(l_nav, Dibujo)

        Assert.Matches("^ort_reporteTecnico\|archivofirma\|firma_\d{12}\.pdf\|%PDF", sitio.Sql("SELECT tabla||'|'||archivo_codigo||'|'||archivo||'|'||CAST(archivoBinario AS TEXT) FROM gen_archivo WHERE idObjeto=1012"))
        Assert.False(Directory.Exists(Path.Combine(Sitio.Carpeta, "archivos/ort_reporteTecnico/1012")))
    End Sub

    <Fact>
    Public Sub LaFirmaEsperaLaEvaluacionDeLaOT()
        SembrarReporte(sitio, 1011, 511)
        SembrarUsuario(sitio, 11, TodosLosPermisos)
        Dim l_nav As New Navegador(sitio)
        l_nav.Ingresar(11)

        Dim l_str = l_nav.Abrir(Reporte(1011))
        Assert.Contains("Debe diligenciar la evaluación de la OT antes de firmar.", l_str)
        ' The button is disabled while the evaluation is pending, and posting save anyway stores
        ' nothing.
        Assert.Matches("name=""Firma1\$bti_guardar""[^>]*disabled=""disabled""", l_str)
        Firmar(l_nav, Dibujo)
        Assert.Equal("0", sitio.Sql("SELECT count(*) FROM gen_firma WHERE idobjeto=1011"))

        l_nav.Abrir(Reporte(1011))
        l_str = ResponderEvaluacion(l_nav, 511)
        Assert.DoesNotContain("Debe diligenciar la evaluación", l_str)
        ' After answering, the message goes and the button is no longer disabled.
        Assert.DoesNotMatch("name=""Firma1\$bti_guardar""[^>]*disabled", l_str)
    End Sub

    <Fact>
    Public Sub UnDibujoVacioOUnaTablaFueraDeArchivosNoGuardanNada()
        SembrarReporte(sitio, 1013, 513, False)
        Dim l_nav = AbrirComo(sitio, 13, Reporte(1013))
        ' An empty drawing keeps the drawing pad on the page and stores no row.
        Assert.Contains("Firma1_firmaEscrita", Firmar(l_nav, ""))
        Assert.Equal("0", sitio.Sql("SELECT count(*) FROM gen_firma WHERE idobjeto=1013"))

        ' Table "../fuera" would put the folder at Carpeta/fuera instead of under archivos; the
        ' request ends in status 500 and that folder is not created.
        l_nav.Abrir(Reporte(1013, "../fuera"))
        Firmar(l_nav, Dibujo)
        Assert.Equal(500, CInt(l_nav.Respuesta.StatusCode))
        Assert.False(Directory.Exists(Path.Combine(Sitio.Carpeta, "fuera")))
    End Sub

End Class
