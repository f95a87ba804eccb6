Imports System.Configuration
Imports System.IO
Imports System.Net.Configuration
Imports System.Net.Mail
Imports samm_logica
Imports samm_web

''' <summary>
''' Ventana de correo del reporte firmado: envía el PDF del reporte (id y r del query string) a las
''' direcciones escritas, pasa el documento al estado recibido como parámetro de la ventana cuando es
''' mayor que 0 y recarga la página.
''' </summary>
Public Class controles_ort_pop_correoReporte
    Inherits System.Web.UI.UserControl

    Protected WithEvents txt_correos As TextBox
    Protected WithEvents btn_enviar As Button
    Protected WithEvents lbl_mensaje As Label

    Private Sub btn_enviar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_enviar.Click
        Dim l_int_id As Integer = CInt(Request.QueryString("id"))
        Dim l_str_reporte As String = Request.QueryString("r")
        Try
            Using l_msg As New MailMessage()
                For Each l_str_correo As String In txt_correos.Text.Split({";"c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                    l_msg.To.Add(l_str_correo.Trim())
                Next
                If l_msg.To.Count = 0 Then
                    lbl_mensaje.Text = web.f_str_textoDesdeArchivoRecurso("res_mensajes", "camposObligatorios")
                    Return
                End If
                l_msg.Subject = l_str_reporte
                l_msg.Body = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "pop_correoReporte") & ": " & l_str_reporte
                l_msg.Attachments.Add(New Attachment(New MemoryStream(web.f_by_reporte(l_int_id, l_str_reporte)), l_str_reporte & ".pdf", "application/pdf"))
                Dim l_smtp As New SmtpClient()
                ' Mono's SmtpClient takes only the network settings from mailSettings, so the delivery to a
                ' folder (relative to the site) is applied here.
                Dim l_cfg As SmtpSection = CType(ConfigurationManager.GetSection("system.net/mailSettings/smtp"), SmtpSection)
                If l_cfg.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory Then
                    l_smtp.DeliveryMethod = l_cfg.DeliveryMethod
                    l_smtp.PickupDirectoryLocation = Server.MapPath("~/" & l_cfg.SpecifiedPickupDirectory.PickupDirectoryLocation)
                End If
                l_smtp.Send(l_msg)
            End Using
        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is SmtpException OrElse TypeOf ex Is ArgumentException
            lbl_mensaje.Text = ex.Message
            Return
        End Try

        Dim l_int_estado As Integer = CInt(Val(CType(Page, FormularioASPX).popup.a_str_parametro))
        If l_int_estado > 0 Then
            Call New Documento().f_str_cambiarEstadoDocumento(New capadatos.samm_datos.doc_documento(l_int_id, web.f_int_usuarioActual()), l_int_estado, web.f_str_empresaActual(), web.f_str_licencia(), web.f_int_usuarioActual())
        End If
        Response.Redirect(Request.RawUrl)
    End Sub

End Class
