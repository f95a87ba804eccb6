Imports System.Globalization

Public Class controles_general_fechaAvanzada
    Inherits UserControl

    Protected WithEvents txt_fecha As TextBox

    ''' <summary>
    ''' La fecha del campo (aaaa-mm-dd).
    ''' </summary>
    Public Property FechaSeleccionada() As Date
        Get
            Dim l_dat As Date
            ' Text that does not match yyyy-MM-dd exactly, including empty text, leaves l_dat at
            ' Date.MinValue.
            Date.TryParseExact(txt_fecha.Text, "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, l_dat)
            Return l_dat
        End Get
        Set(ByVal value As Date)
            ' Invariant culture writes the same digits under any thread culture, so the getter's
            ' exact parse can read the text back.
            txt_fecha.Text = value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        End Set
    End Property

    Public Property a_bol_deshabilitar() As Boolean
        Get
            Return Not txt_fecha.Enabled
        End Get
        Set(ByVal value As Boolean)
            txt_fecha.Enabled = Not value
        End Set
    End Property

End Class
