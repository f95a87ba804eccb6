''' <summary>
''' El contacto con el que trabaja el usuario actual.
''' </summary>
Public Interface IContacto
End Interface

Public NotInheritable Class FabricaContacto

    Public Shared Function f_obj_obtenerContacto(ByVal p_int_usuario As Integer, ByVal p_str_empresa As String) As IContacto
        Return New Contacto()
    End Function

End Class

Friend Class Contacto
    Implements IContacto
End Class
