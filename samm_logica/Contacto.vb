''' <summary>
''' El contacto con el que trabaja el usuario actual.
''' </summary>
Public Interface IContacto
End Interface

Public NotInheritable Class FabricaContacto

    Public Shared Function f_obj_obtenerContacto(ByVal p_int_usuario As Integer, ByVal p_str_empresa As String) As IContacto
        Return New Contacto(p_int_usuario, p_str_empresa)
    End Function

End Class

Friend Class Contacto
    Implements IContacto

    Private ReadOnly t_int_usuario As Integer
    Private ReadOnly t_str_empresa As String

    Public Sub New(ByVal p_int_usuario As Integer, ByVal p_str_empresa As String)
        t_int_usuario = p_int_usuario
        t_str_empresa = p_str_empresa
    End Sub

End Class
