''' <summary>
''' Encabezado de la firma del reporte técnico en la página de firma.
''' </summary>
Public Class controles_ort_ort_firmarReporte
    Inherits System.Web.UI.UserControl
End Class
