Namespace Global.controles

    ''' <summary>
    ''' Botón de imagen de los formularios; su Click trae ImageClickEventArgs.
    ''' </summary>
    Public Class BotonImagen
        Inherits ImageButton
    End Class

End Namespace
