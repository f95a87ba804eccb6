Imports System.Configuration
Imports System.Text.RegularExpressions

Namespace samm_datos

    ''' <summary>
    ''' Acceso a la base de datos que nombra la cadena de conexión "samm" del web.config.
    ''' Los valores de las consultas nuevas viajan como parámetros @p0, @p1...
    ''' </summary>
    Public NotInheritable Class BaseDatos

        Private Shared Function f_obj_fabrica() As DbProviderFactory
            Return DbProviderFactories.GetFactory(ConfigurationManager.ConnectionStrings("samm").ProviderName)
        End Function

        Public Shared Function f_obj_conexion() As DbConnection
            Dim l_cnx As DbConnection = f_obj_fabrica().CreateConnection()
            l_cnx.ConnectionString = ConfigurationManager.ConnectionStrings("samm").ConnectionString.Replace("|DataDirectory|", CStr(AppDomain.CurrentDomain.GetData("DataDirectory")) & "/")
            l_cnx.Open()
            Return l_cnx
        End Function

        Private Shared Function f_obj_comando(ByVal p_cnx As DbConnection, ByVal p_str_sql As String, ByVal p_arr_valores() As Object) As DbCommand
            Dim l_cmd As DbCommand = p_cnx.CreateCommand()
            l_cmd.CommandText = p_str_sql
            For l_int_i As Integer = 0 To p_arr_valores.Length - 1
                Dim l_par As DbParameter = l_cmd.CreateParameter()
                l_par.ParameterName = "@p" & l_int_i
                If TypeOf p_arr_valores(l_int_i) Is Byte() Then l_par.DbType = DbType.Binary
                l_par.Value = If(p_arr_valores(l_int_i), DBNull.Value)
                l_cmd.Parameters.Add(l_par)
            Next
            Return l_cmd
        End Function

        Public Shared Function f_dtt_sql(ByVal p_str_sql As String, ByVal ParamArray p_arr_valores() As Object) As DataTable
            Dim l_dtt As New DataTable
            Using l_cnx As DbConnection = f_obj_conexion(), l_cmd As DbCommand = f_obj_comando(l_cnx, p_str_sql, p_arr_valores)
                Dim l_adp As DbDataAdapter = f_obj_fabrica().CreateDataAdapter()
                l_adp.SelectCommand = l_cmd
                l_adp.Fill(l_dtt)
            End Using
            Return l_dtt
        End Function

        ''' <summary>
        ''' Ejecuta la sentencia dentro de la transacción dada o, si es Nothing, en una conexión propia,
        ''' y devuelve el primer valor que produce.
        ''' </summary>
        Public Shared Function f_obj_ejecutar(ByVal p_trn As DbTransaction, ByVal p_str_sql As String, ByVal ParamArray p_arr_valores() As Object) As Object
            If p_trn IsNot Nothing Then
                Using l_cmd As DbCommand = f_obj_comando(p_trn.Connection, p_str_sql, p_arr_valores)
                    l_cmd.Transaction = p_trn
                    Return l_cmd.ExecuteScalar()
                End Using
            End If
            Using l_cnx As DbConnection = f_obj_conexion(), l_cmd As DbCommand = f_obj_comando(l_cnx, p_str_sql, p_arr_valores)
                Return l_cmd.ExecuteScalar()
            End Using
        End Function

        ''' <summary>
        ''' SELECT campos FROM tabla WHERE filtro ORDER BY orden, con el filtro y el orden tal como los
        ''' da quien llama. Campos vacíos son todas las columnas; un "top N" inicial limita las filas.
        ''' </summary>
        Public Shared Function f_dtt_consultar(ByVal p_str_tabla As String, ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            Dim l_str_limite As String = ""
            Dim l_mat_top As Match = Regex.Match(p_str_campos, "^\s*top\s+(\d+)\s+", RegexOptions.IgnoreCase)
            If l_mat_top.Success Then
                l_str_limite = " LIMIT " & l_mat_top.Groups(1).Value
                p_str_campos = p_str_campos.Substring(l_mat_top.Length)
            End If
            Dim l_str_sql As String = "SELECT " & If(p_str_campos.Trim() = "", "*", p_str_campos) & " FROM " & p_str_tabla
            If p_str_filtro <> "" Then l_str_sql &= " WHERE " & p_str_filtro
            If p_str_orden <> "" Then l_str_sql &= " ORDER BY " & p_str_orden
            Return f_dtt_sql(l_str_sql & l_str_limite)
        End Function

    End Class

End Namespace
