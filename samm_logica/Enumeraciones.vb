''' <summary>
''' Nombres de los parámetros generales (gen_parametro.nombre).
''' </summary>
Public Enum enu_config
    general_documentoGeneradoSena
    evaluacion_personaEncuestadaRequerida
End Enum

''' <summary>
''' Primer campo de las respuestas "código|texto". Quien llama lee accesoDenegado como operación hecha
''' y cualquier otro código como fallo.
''' </summary>
Public Enum respuesta
    accesoDenegado
    fallo
End Enum

''' <summary>
''' Tipos de envío de correo; el número encabeza los códigos de gen_envioCorreo (p. ej. "7_cotizacion").
''' </summary>
Public Enum EnvioCorreo_Tipo
    reportesTecnicos = 7
End Enum
