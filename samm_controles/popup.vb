''' <summary>
''' Ventana emergente que muestra un control de la carpeta controles/ del sitio con un título.
''' Su estado se conserva entre postbacks.
''' </summary>
Public MustInherit Class popup
    Inherits UserControl

    Public Property a_bol_mostrarSAMM() As Boolean
        Get
            Return CBool(ViewState("a_bol_mostrarSAMM"))
        End Get
        Set(ByVal value As Boolean)
            ViewState("a_bol_mostrarSAMM") = value
        End Set
    End Property

    Public Property a_str_parametro() As String
        Get
            Return CStr(ViewState("a_str_parametro"))
        End Get
        Set(ByVal value As String)
            ViewState("a_str_parametro") = value
        End Set
    End Property

    Public Property a_str_titulo() As String
        Get
            Return CStr(ViewState("a_str_titulo"))
        End Get
        Set(ByVal value As String)
            ViewState("a_str_titulo") = value
        End Set
    End Property

    ''' <summary>
    ''' Ruta del control bajo controles/, p. ej. "ort/pop_correoReporte.ascx".
    ''' </summary>
    Public Property a_str_control() As String
        Get
            Return CStr(ViewState("a_str_control"))
        End Get
        Set(ByVal value As String)
            ViewState("a_str_control") = value
        End Set
    End Property

    Public Property a_bol_visible() As Boolean
        Get
            Return CBool(ViewState("a_bol_visible"))
        End Get
        Set(ByVal value As Boolean)
            ViewState("a_bol_visible") = value
        End Set
    End Property

End Class
