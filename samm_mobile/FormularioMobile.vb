Imports System.Web

''' <summary>
''' Mobile pages inherit this to get the expired-session check on every load.
''' </summary>
Public Class FormularioMobile
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The url is relative to logout.aspx: /forms/publica/ plus ../../mob gives /mob.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        'Se verifica que la sesión no haya expirado
        If samm_web.web.f_bln_sesionVencida(HttpContext.Current.Session.SessionID()) Then

            'Si ha expirado se redirecciona a la página principal
            Response.Redirect(samm_web.web.f_str_sitioWeb() & "/forms/publica/logout.aspx?url=../../mob")
        End If
    End Sub

End Class
