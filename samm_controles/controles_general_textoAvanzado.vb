''' <summary>
''' Wraps one text box: Texto reads and writes its text directly, and a_bol_deshabilitar is the
''' inverse of its Enabled flag, so true stops editing.
''' </summary>
Public Class controles_general_textoAvanzado
    Inherits UserControl

    Protected WithEvents txt_texto As TextBox

    Public Property Texto() As String
        Get
            Return txt_texto.Text
        End Get
        Set(ByVal value As String)
            txt_texto.Text = value
        End Set
    End Property

    Public Property a_bol_deshabilitar() As Boolean
        Get
            Return Not txt_texto.Enabled
        End Get
        Set(ByVal value As Boolean)
            txt_texto.Enabled = Not value
        End Set
    End Property

End Class
