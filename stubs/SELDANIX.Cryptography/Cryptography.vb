' Stand-in for SELDANIX.Cryptography, the maker's own library (not in the first commit), which
' encrypts the licence file. AES from the framework, key derived from a fixed passphrase; the
' text is stored as Base64 (salt, IV and cipher text).
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace Global.SELDANIX.Cryptography

    Public Module Cryptography

        Private Const Passphrase As String = "xg_add licence file"

        Public Function Encrypt(ByVal plainText As String) As String
            Using aes As Aes = Aes.Create()
                Dim salt(15) As Byte
                Using rng As RandomNumberGenerator = RandomNumberGenerator.Create()
                    rng.GetBytes(salt)
                End Using
                aes.Key = DeriveKey(salt)
                aes.GenerateIV()
                Using ms As New MemoryStream()
                    ms.Write(salt, 0, salt.Length)
                    ms.Write(aes.IV, 0, aes.IV.Length)
                    Using cs As New CryptoStream(ms, aes.CreateEncryptor(), CryptoStreamMode.Write)
                        Dim data As Byte() = Encoding.UTF8.GetBytes(plainText)
                        cs.Write(data, 0, data.Length)
                    End Using
                    Return Convert.ToBase64String(ms.ToArray())
                End Using
            End Using
        End Function

        Public Function Decrypt(ByVal cipherText As String) As String
            Dim all As Byte() = Convert.FromBase64String(cipherText.Trim())
            Using aes As Aes = Aes.Create()
                Dim salt(15) As Byte
                Dim iv(15) As Byte
                Array.Copy(all, 0, salt, 0, 16)
                Array.Copy(all, 16, iv, 0, 16)
                aes.Key = DeriveKey(salt)
                aes.IV = iv
                Using cs As New CryptoStream(New MemoryStream(all, 32, all.Length - 32), aes.CreateDecryptor(), CryptoStreamMode.Read)
                    Using reader As New StreamReader(cs, Encoding.UTF8)
                        Return reader.ReadToEnd()
                    End Using
                End Using
            End Using
        End Function

        Private Function DeriveKey(ByVal salt As Byte()) As Byte()
            Using kdf As New Rfc2898DeriveBytes(Passphrase, salt, 10000)
                Return kdf.GetBytes(32)
            End Using
        End Function

    End Module

End Namespace
