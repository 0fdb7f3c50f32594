Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Registry and password reading for MPSettings. Decrypt undoes what the program's
''' CryptorEngine.Encrypt stores with its default key, by the same TripleDES steps (the program
''' references this library, so the library cannot call that class).
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> Public Class Config

    ''' <summary>
    ''' The value Name under UserKey for a user setting, else under AppKey (full key paths from the
    ''' hive, as MPSettings gives them); Nothing when the key or value is missing.
    ''' </summary>
    Public Shared Function GetRegistryValue(UserKey As String, AppKey As String, Name As String, UserSetting As Boolean) As String
        Return CStr(Registry.GetValue(If(UserSetting, UserKey, AppKey), Name, Nothing))
    End Function

    Public Shared Function Decrypt(cipherString As String, useHashing As Boolean) As String
        Dim keyArray As Byte() = Encoding.UTF8.GetBytes("asinglestring")
        If useHashing Then keyArray = MD5.Create().ComputeHash(keyArray)
        Dim data As Byte() = Convert.FromBase64String(cipherString)
        Using tdes As New TripleDESCryptoServiceProvider With {.Key = keyArray, .Mode = CipherMode.ECB, .Padding = PaddingMode.PKCS7}
            Return Encoding.UTF8.GetString(tdes.CreateDecryptor().TransformFinalBlock(data, 0, data.Length))
        End Using
    End Function

End Class
