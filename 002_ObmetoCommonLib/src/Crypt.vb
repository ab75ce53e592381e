Imports System.IO
Imports System.Security.Cryptography

''' <summary>
''' Encrypts a stream into a file, and decrypts such a file back into an object, with an AES key
''' derived from a password.
''' </summary>
Public Class Crypt
    Private Shared ReadOnly maSalt As Byte() = Text.Encoding.ASCII.GetBytes("Obmeto.CommonLib.Crypt")

    Private Function NewAlgorithm(ByVal tcPassword As String) As SymmetricAlgorithm
        Dim loAes As New RijndaelManaged
        Using loKey As New Rfc2898DeriveBytes(tcPassword, maSalt)
            loAes.Key = loKey.GetBytes(32)
            loAes.IV = loKey.GetBytes(16)
        End Using
        Return loAes
    End Function

    Public Sub EncryptObjectToFile(ByVal toStream As Stream, ByVal tcPath As String, ByVal tcPassword As String)
        Using loAes = NewAlgorithm(tcPassword), loFile As New FileStream(tcPath, FileMode.Create, FileAccess.Write),
              loCrypto As New CryptoStream(loFile, loAes.CreateEncryptor, CryptoStreamMode.Write)
            toStream.CopyTo(loCrypto)
        End Using
    End Sub

    ''' <summary>Throws on a wrong password or a damaged file.</summary>
    Public Sub DecryptFileToObject(ByRef toObject As Object, ByVal tcPath As String, ByVal tcPassword As String)
        Using loAes = NewAlgorithm(tcPassword), loFile As New FileStream(tcPath, FileMode.Open, FileAccess.Read),
              loCrypto As New CryptoStream(loFile, loAes.CreateDecryptor, CryptoStreamMode.Read), loPlain As New MemoryStream
            loCrypto.CopyTo(loPlain)
            loPlain.Position = 0
            toObject = New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Deserialize(loPlain)
        End Using
    End Sub
End Class
