Public Class controles_general_popup
    Inherits popup

    Protected WithEvents pnl_popup As Panel
    Protected WithEvents img_logo As Image
    Protected WithEvents lbl_titulo As Label
    Protected WithEvents plh_control As PlaceHolder

    ''' <summary>
    ''' Se carga en Load para que el control reciba sus eventos de postback, y en PreRender cuando
    ''' la ventana se abrió durante los eventos.
    ''' </summary>
    Private Sub s_mostrar(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load, Me.PreRender
        pnl_popup.Visible = a_bol_visible
        img_logo.Visible = a_bol_mostrarSAMM
        lbl_titulo.Text = a_str_titulo
        If a_bol_visible AndAlso plh_control.Controls.Count = 0 Then
            Dim l_ctl As Control = LoadControl("~/controles/" & a_str_control)
            l_ctl.ID = "ctl_popup"
            plh_control.Controls.Add(l_ctl)
        End If
    End Sub

End Class
