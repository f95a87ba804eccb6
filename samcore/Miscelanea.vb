''' <summary>
''' Holds two shared helpers: a numeric-text check that defers to IsNumeric, and a join of one
''' DataTable column into comma-separated text, so ids 3 and 7 give "3,7" and no rows give "".
''' </summary>
Public NotInheritable Class Miscelanea

    Public Shared Function f_bol_esnumero(ByVal p_str_texto As String) As Boolean
        Return IsNumeric(p_str_texto)
    End Function

    ''' <summary>
    ''' Los valores de la columna, separados por comas.
    ''' </summary>
    Public Shared Function f_str_campoToComas(ByVal p_dtt As DataTable, ByVal p_str_campo As String) As String
        Dim l_lst As New List(Of String)
        For Each l_fila As DataRow In p_dtt.Rows
            l_lst.Add(l_fila(p_str_campo).ToString())
        Next
        Return String.Join(",", l_lst)
    End Function

End Class
