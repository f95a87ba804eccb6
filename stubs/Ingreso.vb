''' <summary>
''' STAND-IN for the sign-in service that is not here: forms/publica/ingreso.aspx takes the user,
''' company, role and licence as typed and puts them in the session; logout.aspx ends the session.
''' </summary>
Public Class forms_publica_ingreso
    Inherits Page

    Protected WithEvents txt_usuario As TextBox
    Protected WithEvents txt_empresa As TextBox
    Protected WithEvents txt_rol As TextBox
    Protected WithEvents txt_licencia As TextBox
    Protected WithEvents btn_ingresar As Button
    Protected WithEvents lbl_mensaje As Label

    Private Sub btn_ingresar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_ingresar.Click
        Session("usuario") = txt_usuario.Text
        Session("empresa") = txt_empresa.Text
        Session("rol") = txt_rol.Text
        Session("licencia") = txt_licencia.Text
        If Request.QueryString("url") <> "" Then Response.Redirect(Request.QueryString("url"))
        lbl_mensaje.Text = "Sesión iniciada"
    End Sub

End Class

Public Class forms_publica_logout
    Inherits Page

    Private Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Session.Abandon()
        Response.Redirect("ingreso.aspx?url=" & Server.UrlEncode(Request.QueryString("url")))
    End Sub

End Class
