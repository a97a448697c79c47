Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Encrypts the user name kept in the settings with AES. The text saved is Base64 of a fresh
''' random IV followed by the cipher text, so the same name gives a different text each time.
''' </summary>
Public Class StringEncryption

    ''' <summary>
    ''' The key is derived from this phrase and salt, so every copy of the program reads the
    ''' settings that another wrote.
    ''' </summary>
    Private Const passPhrase As String = "Betting_Assistant.StringEncryption"
    Private Shared ReadOnly salt As Byte() = Encoding.UTF8.GetBytes("autoUserNameStr")

    Private Shared Function createAes() As Aes
        Dim aes As Aes = Aes.Create()
        Using keyBytes As New Rfc2898DeriveBytes(passPhrase, salt, 1000)
            aes.Key = keyBytes.GetBytes(32)
        End Using
        Return aes
    End Function

    Public Shared Function AES_Encrypt(ByVal plainText As String) As String
        Using aes As Aes = createAes()
            aes.GenerateIV()
            Using output As New MemoryStream
                output.Write(aes.IV, 0, aes.IV.Length)
                Using cs As New CryptoStream(output, aes.CreateEncryptor(), CryptoStreamMode.Write)
                    Dim data As Byte() = Encoding.UTF8.GetBytes(If(plainText, ""))
                    cs.Write(data, 0, data.Length)
                    cs.FlushFinalBlock()
                    Return Convert.ToBase64String(output.ToArray)
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' "" for an empty text or one that this class did not write.
    ''' </summary>
    Public Shared Function AES_Decrypt(ByVal cipherText As String) As String
        Try
            If String.IsNullOrEmpty(cipherText) Then Return ""
            Dim data As Byte() = Convert.FromBase64String(cipherText)
            Using aes As Aes = createAes()
                Dim iv(aes.BlockSize \ 8 - 1) As Byte
                Array.Copy(data, iv, iv.Length)
                aes.IV = iv
                Using input As New MemoryStream(data, iv.Length, data.Length - iv.Length)
                    Using cs As New CryptoStream(input, aes.CreateDecryptor(), CryptoStreamMode.Read)
                        Using reader As New StreamReader(cs, Encoding.UTF8)
                            Return reader.ReadToEnd
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Return ""
        End Try
    End Function
End Class
