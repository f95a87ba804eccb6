Imports System.Reflection

Namespace samm_datos

    ''' <summary>
    ''' Una fila de una tabla. Cada propiedad a_&lt;tipo&gt;_&lt;columna&gt; de la clase hija es una columna;
    ''' las filas guardan además el usuario que escribe (id_usuario) y la empresa (empresa).
    ''' </summary>
    Public MustInherit Class Registro

        ''' <summary>
        ''' The table name is set by the subclass constructor and is put into every SELECT, INSERT
        ''' and UPDATE text this row builds.
        ''' </summary>
        Private ReadOnly t_str_tabla As String
        ''' <summary>
        ''' The user id that is written to id_usuario on every insert and update.
        ''' </summary>
        Private ReadOnly t_int_usuario As Integer

        Public Property a_int_id As Integer

        ''' <summary>
        ''' Carga la fila p_int_id; 0 es una fila nueva.
        ''' </summary>
        Protected Sub New(ByVal p_str_tabla As String, ByVal p_int_id As Integer, ByVal p_int_usuario As Integer)
            t_str_tabla = p_str_tabla
            t_int_usuario = p_int_usuario
            ' Id 0 stops here, so every property keeps its type default and a_int_id stays 0.
            If p_int_id = 0 Then Return
            Dim l_dtt As DataTable = BaseDatos.f_dtt_sql("SELECT * FROM " & t_str_tabla & " WHERE id=@p0", p_int_id)
            ' A missing row is not an error: the object stays like a new row, with a_int_id 0
            ' rather than the id that was asked for.
            If l_dtt.Rows.Count = 0 Then Return
            ' The id is included, so a_int_id is filled from the "id" column like any other
            ' property.
            For Each l_prop As PropertyInfo In f_lst_propiedades(True)
                Dim l_obj_valor As Object = l_dtt.Rows(0)(f_str_columna(l_prop))
                If Not IsDBNull(l_obj_valor) Then
                    ' DBNull leaves the property at its default. Byte() values are assigned
                    ' unchanged, and the rest pass through Convert.ChangeType to the property
                    ' type, for example a 64-bit integer column value becomes Integer for an
                    ' a_int_ property.
                    l_prop.SetValue(Me, If(TypeOf l_obj_valor Is Byte(), l_obj_valor, Convert.ChangeType(l_obj_valor, l_prop.PropertyType)), Nothing)
                End If
            Next
        End Sub

        Private Function f_lst_propiedades(ByVal p_bol_conId As Boolean) As List(Of PropertyInfo)
            Dim l_lst As New List(Of PropertyInfo)
            For Each l_prop As PropertyInfo In Me.GetType().GetProperties()
                ' A column property is public, starts with "a_", and has a second underscore after
                ' the type prefix. a_int_id is included only when p_bol_conId is true.
                If l_prop.Name.StartsWith("a_") AndAlso l_prop.Name.IndexOf("_"c, 2) > 0 AndAlso (p_bol_conId OrElse l_prop.Name <> "a_int_id") Then
                    l_lst.Add(l_prop)
                End If
            Next
            Return l_lst
        End Function

        Private Shared Function f_str_columna(ByVal p_prop As PropertyInfo) As String
            ' The column is the text after the second underscore: a_int_id_contacto gives
            ' id_contacto, a_by_firma gives firma, and a_dat_fechaEncuesta_ff gives
            ' fechaEncuesta_ff.
            Return p_prop.Name.Substring(p_prop.Name.IndexOf("_"c, 2) + 1)
        End Function

        ''' <summary>
        ''' Inserta la fila; responde "" si se guardó, si no el texto del error.
        ''' </summary>
        Public Function f_strInsertar(ByVal p_str_licencia As String, ByVal p_str_empresa As String, ByVal p_trn As DbTransaction) As String
            ' id_usuario and empresa come first, so they take @p0 and @p1 and the property values
            ' start at @p2.
            Dim l_lst_columnas As New List(Of String)({"id_usuario", "empresa"})
            Dim l_lst_valores As New List(Of Object)({t_int_usuario, p_str_empresa})
            For Each l_prop As PropertyInfo In f_lst_propiedades(False)
                l_lst_columnas.Add("[" & f_str_columna(l_prop) & "]")
                l_lst_valores.Add(l_prop.GetValue(Me, Nothing))
            Next
            Dim l_lst_marcas As New List(Of String)
            ' One marker per value, in the same order, so five values give @p0 to @p4.
            For l_int_i As Integer = 0 To l_lst_valores.Count - 1
                l_lst_marcas.Add("@p" & l_int_i)
            Next
            Try
                ' The INSERT and the SELECT of last_insert_rowid go in one command text, so
                ' ExecuteScalar returns the new id. When p_trn is given, the statement runs in
                ' that transaction and its connection.
                a_int_id = CInt(BaseDatos.f_obj_ejecutar(p_trn, "INSERT INTO " & t_str_tabla & " (" & String.Join(",", l_lst_columnas) & ") VALUES (" & String.Join(",", l_lst_marcas) & "); SELECT last_insert_rowid();", l_lst_valores.ToArray()))
                Return ""
            Catch ex As Exception
                ' Failures come back as their message and are not thrown, and a_int_id keeps its
                ' previous value.
                Return ex.Message
            End Try
        End Function

        ''' <summary>
        ''' Actualiza la fila; responde "" si se guardó, si no el texto del error.
        ''' </summary>
        Public Function f_strActualizar(ByVal p_trn As DbTransaction) As String
            ' id_usuario is always @p0. Each property then takes the current value count as its
            ' marker, which keeps the markers and values aligned.
            Dim l_lst_asignaciones As New List(Of String)({"id_usuario=@p0"})
            Dim l_lst_valores As New List(Of Object)({t_int_usuario})
            For Each l_prop As PropertyInfo In f_lst_propiedades(False)
                l_lst_asignaciones.Add("[" & f_str_columna(l_prop) & "]=@p" & l_lst_valores.Count)
                l_lst_valores.Add(l_prop.GetValue(Me, Nothing))
            Next
            ' The id goes last, so the WHERE uses the final index. With three properties the
            ' values are user, three properties and id, and the WHERE uses @p4.
            l_lst_valores.Add(a_int_id)
            Try
                ' empresa is not in the SET, so an update keeps the company the row already has.
                BaseDatos.f_obj_ejecutar(p_trn, "UPDATE " & t_str_tabla & " SET " & String.Join(",", l_lst_asignaciones) & " WHERE id=@p" & (l_lst_valores.Count - 1), l_lst_valores.ToArray())
                Return ""
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function

    End Class

End Namespace
