Imports capadatos.samm_datos

''' <summary>
''' Lista de selección de filas de una tabla (a_str_tabla, mostrando a_str_campoTexto) con un filtro.
''' Elegir una fila lanza seleccionar.
''' </summary>
Public Class controles_busquedaAvanzada
    Inherits UserControl

    Protected WithEvents ddl_valores As DropDownList

    Public Event seleccionar As EventHandler

    Public Property a_str_tabla As String
    Public Property a_str_campoTexto As String
    Public Property a_str_filtros As String

    ''' <summary>
    ''' El id de la fila elegida; -1 ninguna.
    ''' </summary>
    Public Property ValorSeleccionado() As Integer
        Get
            ' It is -1 until a value is stored, which matches the blank item's value.
            Return If(ViewState("ValorSeleccionado") Is Nothing, -1, CInt(ViewState("ValorSeleccionado")))
        End Get
        Set(ByVal value As Integer)
            ViewState("ValorSeleccionado") = value
            ' The list is only selected when the value is among the bound items. Otherwise
            ' ViewState still holds it, and s_enlazar applies it after binding.
            If ddl_valores.Items.FindByValue(CStr(value)) IsNot Nothing Then ddl_valores.SelectedValue = CStr(value)
        End Set
    End Property

    Public Property a_bol_deshabilitar() As Boolean
        Get
            Return Not ddl_valores.Enabled
        End Get
        Set(ByVal value As Boolean)
            ddl_valores.Enabled = Not value
        End Set
    End Property

    Public Sub s_enlazar()
        ' It selects "id," plus the text column and orders by the text column. For example, nombre
        ' gives SELECT id,nombre FROM tabla WHERE filtros ORDER BY nombre.
        ddl_valores.DataSource = BaseDatos.f_dtt_consultar(a_str_tabla, a_str_filtros, a_str_campoTexto, "id," & a_str_campoTexto, "")
        ddl_valores.DataTextField = a_str_campoTexto
        ddl_valores.DataValueField = "id"
        ddl_valores.DataBind()
        ' The blank item is inserted after DataBind so it stays first, and its value is -1.
        ddl_valores.Items.Insert(0, New ListItem("", "-1"))
        ' Reassigning the stored value pushes it into the list that was just bound.
        ValorSeleccionado = ValorSeleccionado
    End Sub

    Private Sub ddl_valores_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddl_valores.SelectedIndexChanged
        ' Choosing the blank item stores -1, which clears the selection before seleccionar is
        ' raised.
        ViewState("ValorSeleccionado") = CInt(ddl_valores.SelectedValue)
        RaiseEvent seleccionar(Me, EventArgs.Empty)
    End Sub

End Class
