''' <summary>
''' Control base de los componentes que se enlazan a un registro principal.
''' </summary>
Public Class Componente
    Inherits UserControl

    Public Property a_int_idRegistro() As Integer
        Get
            Return CInt(ViewState("a_int_idRegistro"))
        End Get
        Set(ByVal value As Integer)
            ViewState("a_int_idRegistro") = value
        End Set
    End Property

    Public Overridable Sub s_enlazar(ByVal p_id As Integer)
        a_int_idRegistro = p_id
    End Sub

End Class
