Imports System.Configuration
Imports System.Security.Cryptography

Public Interface ICriptografia
    Function f_str_encriptar(ByVal p_str_texto As String, ByVal p_str_clave As String) As String
End Interface

Public NotInheritable Class FabricaCriptografia

    Public Shared Function f_obj_obtenerCriptografia() As ICriptografia
        ' Each call returns a new instance. The class keeps no state between calls.
        Return New Criptografia()
    End Function

End Class

''' <summary>
''' AES con la clave dada o, si es "", la del appSetting claveCifrado. El texto cifrado es Base64
''' del vector inicial seguido de los datos.
''' </summary>
Friend Class Criptografia
    Implements ICriptografia

    Private Shared Function f_obj_aes(ByVal p_str_clave As String) As Aes
        Dim l_aes As Aes = Aes.Create()
        If p_str_clave = "" Then p_str_clave = ConfigurationManager.AppSettings("claveCifrado")
        ' The key is the SHA-256 hash of the UTF-8 text, which is always 32 bytes, so AES-256 is
        ' used whatever the length of the clave.
        l_aes.Key = SHA256.Create().ComputeHash(System.Text.Encoding.UTF8.GetBytes(p_str_clave))
        Return l_aes
    End Function

    Public Function f_str_encriptar(ByVal p_str_texto As String, ByVal p_str_clave As String) As String Implements ICriptografia.f_str_encriptar
        Using l_aes As Aes = f_obj_aes(p_str_clave)
            Dim l_by_texto As Byte() = System.Text.Encoding.UTF8.GetBytes(p_str_texto)
            Dim l_by_cifrado As Byte() = l_aes.CreateEncryptor().TransformFinalBlock(l_by_texto, 0, l_by_texto.Length)
            ' Each Aes object has its own random IV, so the same text encrypts differently on each
            ' call. The 16-byte IV is placed before the cipher bytes.
            Return Convert.ToBase64String(l_aes.IV.Concat(l_by_cifrado).ToArray())
        End Using
    End Function

    Public Function f_str_desencriptar(ByVal p_str_texto As String, ByVal p_str_clave As String) As String
        Dim l_by_todo As Byte() = Convert.FromBase64String(p_str_texto)
        Using l_aes As Aes = f_obj_aes(p_str_clave)
            ' The first 16 bytes are the IV and the rest is cipher text. The clave, or the
            ' appSetting when it is "", must match the one used to encrypt.
            l_aes.IV = l_by_todo.Take(16).ToArray()
            Return System.Text.Encoding.UTF8.GetString(l_aes.CreateDecryptor().TransformFinalBlock(l_by_todo, 16, l_by_todo.Length - 16))
        End Using
    End Function

End Class
