Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' Starts the built site as the README does (start.sh), on a fresh database, and stops it at the end.
''' </summary>
Public Class Sitio
    Implements IDisposable

    ''' <summary>
    ''' This is three folders above the test binaries. start.sh runs from here, and the site's files
    ''' are under the site subfolder.
    ''' </summary>
    Public Shared ReadOnly Raiz As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "../../.."))
    Public Shared ReadOnly Carpeta As String = Path.Combine(Raiz, "site")
    ''' <summary>
    ''' Loopback address plus the port chosen in the constructor. Navegador appends every relative
    ''' path to it.
    ''' </summary>
    Public ReadOnly Base As String
    Private ReadOnly proceso As Process

    Public Sub New()
        ' Removes the database, the mail folder and the uploaded files so each run starts empty.
        ' Each path is checked both as a file and as a directory.
        For Each l_str_ruta In {"App_Data/samm.db", "App_Data/correo", "archivos"}
            Dim l_str_completa = Path.Combine(Carpeta, l_str_ruta)
            If File.Exists(l_str_completa) Then File.Delete(l_str_completa)
            If Directory.Exists(l_str_completa) Then Directory.Delete(l_str_completa, True)
        Next
        ' Binding to port 0 lets the OS choose a free port. The listener is stopped at once so the
        ' site can bind that port.
        Dim l_tcp As New TcpListener(IPAddress.Loopback, 0)
        l_tcp.Start()
        Dim l_int_puerto = CType(l_tcp.LocalEndpoint, IPEndPoint).Port
        l_tcp.Stop()
        Base = "http://127.0.0.1:" & l_int_puerto
        ' The port is start.sh's only argument, and the process is kept so Dispose can end it.
        proceso = Process.Start(New ProcessStartInfo("bash", $"start.sh {l_int_puerto}") With {.WorkingDirectory = Raiz, .RedirectStandardOutput = True})
        Using l_cli As New HttpClient()
            ' Polls the sign-in page up to 120 times, 500 ms apart (about a minute), and returns
            ' on the first success status. Connection errors come out of .Result as
            ' AggregateException and only lead to the next try.
            For l_int_i = 1 To 120
                Try
                    If l_cli.GetAsync(Base & "/forms/publica/ingreso.aspx").Result.IsSuccessStatusCode Then Return
                Catch ex As AggregateException
                End Try
                Threading.Thread.Sleep(500)
            Next
        End Using
        ' Reached only after every attempt fails, so the fixture fails and no test runs against a
        ' site that is down.
        Throw New InvalidOperationException("the site did not start")
    End Sub

    ''' <summary>
    ''' Runs SQL on the site's database through sqlite3 and returns what it prints.
    ''' </summary>
    Public Function Sql(ByVal p_str_sql As String) As String
        ' The SQL is passed as its own argument, so no shell quoting is involved. Output is
        ' trimmed, so a one-value query returns just the value, for example 540|2.
        Dim l_psi As New ProcessStartInfo("sqlite3", {Path.Combine(Carpeta, "App_Data/samm.db"), p_str_sql}) With {.RedirectStandardOutput = True}
        Using l_proc = Process.Start(l_psi)
            Dim l_str_salida = l_proc.StandardOutput.ReadToEnd()
            l_proc.WaitForExit()
            Return l_str_salida.Trim()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kill(True) ends the whole process tree, so whatever start.sh launched stops along with
        ' bash.
        proceso.Kill(True)
    End Sub

End Class

''' <summary>
''' Test classes marked Collection("sitio") share one Sitio through their constructors. The site
''' starts once and those tests do not run in parallel.
''' </summary>
<CollectionDefinition("sitio")>
Public Class ColeccionSitio
    Implements ICollectionFixture(Of Sitio)
End Class

''' <summary>
''' A browser session: keeps cookies and the last page, and posts its form back as the browser would.
''' </summary>
Public Class Navegador

    Private ReadOnly sitio As Sitio
    Private ReadOnly cliente As HttpClient
    ''' <summary>
    ''' Pagina and Direccion hold the decoded body and final URL of the last response. Enviar reads
    ''' both to rebuild the form and find where to post it.
    ''' </summary>
    Public Pagina As String = ""
    Public Direccion As String = ""
    Public Respuesta As HttpResponseMessage

    Public Sub New(ByVal p_sitio As Sitio, Optional ByVal p_bol_seguir As Boolean = True)
        sitio = p_sitio
        ' Each instance has its own cookie container, which is what keeps sessions separate
        ' between Navegador objects.
        cliente = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer(), .AllowAutoRedirect = p_bol_seguir})
    End Sub

    Public Function Abrir(ByVal p_str_ruta As String, Optional ByVal p_str_referer As String = Nothing) As String
        ' Absolute URLs, such as links taken from a page, are used as given. Other paths are
        ' appended to the site base.
        Dim l_msg As New HttpRequestMessage(HttpMethod.Get, If(p_str_ruta.StartsWith("http"), p_str_ruta, sitio.Base & p_str_ruta))
        If p_str_referer IsNot Nothing Then l_msg.Headers.Referrer = New Uri(sitio.Base & p_str_referer)
        Return Leer(l_msg)
    End Function

    Private Function Leer(ByVal p_msg As HttpRequestMessage) As String
        Respuesta = cliente.SendAsync(p_msg).Result
        ' RequestUri here is the URL after any redirects, so form actions resolve against the page
        ' actually shown.
        Direccion = If(Respuesta.RequestMessage.RequestUri.ToString(), "")
        ' Entities are decoded so assertions can match accented text and quotes directly.
        Pagina = WebUtility.HtmlDecode(Respuesta.Content.ReadAsStringAsync().Result)
        Return Pagina
    End Function

    ''' <summary>
    ''' Posts the page's form: its fields as they stand (hidden, text, checked, selected), changed by p_arr_campos
    ''' given as "name", "value" pairs; a name with no pair value ends in the button that is pressed.
    ''' </summary>
    Public Function Enviar(ByVal ParamArray p_arr_campos() As String) As String
        Dim l_campos As New Dictionary(Of String, String)
        ' Skips inputs with no name as well as submit and image inputs, since only the pressed
        ' button is sent. Skips checkboxes and radios unless checked. A checked checkbox with no
        ' value sends "on".
        For Each l_m As Match In Regex.Matches(Pagina, "<input\b[^>]*>")
            Dim l_str_tipo = Atributo(l_m.Value, "type"), l_str_nombre = Atributo(l_m.Value, "name")
            If l_str_nombre Is Nothing OrElse l_str_tipo = "submit" OrElse l_str_tipo = "image" Then Continue For
            If (l_str_tipo = "checkbox" OrElse l_str_tipo = "radio") AndAlso Not l_m.Value.Contains("checked") Then Continue For
            l_campos(l_str_nombre) = If(Atributo(l_m.Value, "value"), If(l_str_tipo = "checkbox", "on", ""))
        Next
        For Each l_m As Match In Regex.Matches(Pagina, "<select\b[^>]*name=""([^""]*)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            ' Only an option written as selected="selected" before value is recognized. With none,
            ' the select is left out of the post.
            Dim l_sel = Regex.Match(l_m.Groups(2).Value, "<option selected=""selected"" value=""([^""]*)""")
            If l_sel.Success Then l_campos(l_m.Groups(1).Value) = l_sel.Groups(1).Value
        Next
        For Each l_m As Match In Regex.Matches(Pagina, "<textarea\b[^>]*name=""([^""]*)""[^>]*>(.*?)</textarea>", RegexOptions.Singleline)
            ' All leading CR and LF characters are dropped from the content.
            l_campos(l_m.Groups(1).Value) = l_m.Groups(2).Value.TrimStart(ChrW(10), ChrW(13))
        Next
        ' Arguments are read in name, value pairs, and a Nothing value removes the field. A
        ' trailing odd name is the pressed button: it sends name.x=5 and name.y=5 if name.x was
        ' set or the page has an image input of that name, otherwise name=x. Example:
        ' Enviar("txt_usuario","41","btn_ingresar") sets txt_usuario=41 and btn_ingresar=x.
        For l_int_i = 0 To p_arr_campos.Length - 1 Step 2
            If l_int_i + 1 < p_arr_campos.Length Then
                If p_arr_campos(l_int_i + 1) Is Nothing Then l_campos.Remove(p_arr_campos(l_int_i)) Else l_campos(p_arr_campos(l_int_i)) = p_arr_campos(l_int_i + 1)
            ElseIf l_campos.Remove(p_arr_campos(l_int_i) & ".x") OrElse Pagina.Contains("type=""image"" name=""" & p_arr_campos(l_int_i) & """") Then
                l_campos(p_arr_campos(l_int_i) & ".x") = "5"
                l_campos(p_arr_campos(l_int_i) & ".y") = "5"
            Else
                l_campos(p_arr_campos(l_int_i)) = "x"
            End If
        Next
        Dim l_str_accion = Atributo(Regex.Match(Pagina, "<form\b[^>]*>").Value, "action")
        ' The action of the first form is resolved relative to the final URL of the last page.
        Dim l_msg As New HttpRequestMessage(HttpMethod.Post, New Uri(New Uri(Direccion), l_str_accion)) With {.Content = New FormUrlEncodedContent(l_campos)}
        Return Leer(l_msg)
    End Function

    Private Shared Function Atributo(ByVal p_str_etiqueta As String, ByVal p_str_nombre As String) As String
        ' Needs whitespace before the name and a double-quoted value, so single-quoted attributes
        ' are not found. Returns Nothing when there is no match.
        Dim l_m = Regex.Match(p_str_etiqueta, "\s" & p_str_nombre & "=""([^""]*)""")
        Return If(l_m.Success, l_m.Groups(1).Value, Nothing)
    End Function

    ''' <summary>
    ''' Signs in through the sign-in stand-in.
    ''' </summary>
    Public Sub Ingresar(ByVal p_int_usuario As Integer, Optional ByVal p_int_rol As Integer = 2, Optional ByVal p_str_ruta As String = "/forms/publica/ingreso.aspx", Optional ByVal p_str_empresa As String = "1")
        Abrir(p_str_ruta)
        ' The sign-in page is opened first so Enviar has its form fields to post, with
        ' btn_ingresar as the pressed button.
        Enviar("txt_usuario", CStr(p_int_usuario), "txt_empresa", p_str_empresa, "txt_rol", CStr(p_int_rol), "txt_licencia", "L1", "btn_ingresar")
    End Sub

End Class
