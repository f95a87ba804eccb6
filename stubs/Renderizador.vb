' Builds the PDF as text with five numbered objects, records where each object starts for the xref
' table, then encodes it as Latin-1, where each character is one byte, so those character offsets
' match the byte offsets.
Imports System.Text

''' <summary>
''' STAND-IN for the report engine that is not here: it renders any report as a plain one-page PDF
''' that names the report and the record.
''' </summary>
Public NotInheritable Class Renderizador

    Public Shared Function f_by_pdf(ByVal p_str_reporte As String, ByVal p_int_id As Integer) As Byte()
        Dim l_str_texto As String = ("Reporte " & p_str_reporte & " - registro " & p_int_id).Replace("\", "\\").Replace("(", "\(").Replace(")", "\)")
        Dim l_str_contenido As String = "BT /F1 14 Tf 72 770 Td (" & l_str_texto & ") Tj ET"
        Dim l_arr_objetos() As String = {
            "<< /Type /Catalog /Pages 2 0 R >>",
            "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
            "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Contents 4 0 R /Resources << /Font << /F1 5 0 R >> >> >>",
            "<< /Length " & Encoding.GetEncoding(28591).GetByteCount(l_str_contenido) & " >>" & vbLf & "stream" & vbLf & l_str_contenido & vbLf & "endstream",
            "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>"}
        Dim l_sb As New StringBuilder("%PDF-1.4" & vbLf)
        Dim l_lst_posiciones As New List(Of Integer)
        For l_int_i As Integer = 0 To l_arr_objetos.Length - 1
            l_lst_posiciones.Add(l_sb.Length)
            l_sb.Append(l_int_i + 1).Append(" 0 obj" & vbLf).Append(l_arr_objetos(l_int_i)).Append(vbLf & "endobj" & vbLf)
        Next
        Dim l_int_xref As Integer = l_sb.Length
        l_sb.Append("xref" & vbLf & "0 " & (l_arr_objetos.Length + 1) & vbLf & "0000000000 65535 f " & vbLf)
        For Each l_int_pos As Integer In l_lst_posiciones
            l_sb.Append(l_int_pos.ToString("D10")).Append(" 00000 n " & vbLf)
        Next
        l_sb.Append("trailer" & vbLf & "<< /Size " & (l_arr_objetos.Length + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & l_int_xref & vbLf & "%%EOF")
        Return Encoding.GetEncoding(28591).GetBytes(l_sb.ToString())
    End Function

End Class
