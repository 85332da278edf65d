''' <summary>
''' Encrypts and decrypts the password of the config file with the DES provider Key of mdlStandard,
''' as Base64 text.
''' </summary>
Public Class clsEncryptDecrypt
    Private Const strKeyText As String = "TalvoZo"

    Shared Sub New()
        Dim arrHash() As Byte = System.Security.Cryptography.MD5.Create().ComputeHash(System.Text.Encoding.UTF8.GetBytes(strKeyText))
        Key.Key = arrHash.Take(8).ToArray()
        Key.IV = arrHash.Skip(8).ToArray()
    End Sub

    Public Shared Function Encrypt(ByVal PlainText As String) As String
        Dim arrData() As Byte = System.Text.Encoding.UTF8.GetBytes(PlainText)
        Return Convert.ToBase64String(Key.CreateEncryptor().TransformFinalBlock(arrData, 0, arrData.Length))
    End Function

    Public Shared Function Decrypt(ByVal CypherText As String) As String
        Dim arrData() As Byte = Convert.FromBase64String(CypherText)
        Return System.Text.Encoding.UTF8.GetString(Key.CreateDecryptor().TransformFinalBlock(arrData, 0, arrData.Length))
    End Function
End Class
