Imports System.Security.Cryptography

''' <summary>
''' Encrypts and decrypts a text in Content with Key. The same key and text always give the same
''' cipher text.
''' </summary>
Public Class Crypt2
    ''' <summary>
    ''' Chooses the cipher that NewAlgorithm builds; Rijndael is the first member and so the
    ''' default.
    ''' </summary>
    Public Enum Algorithm
        Rijndael
        TripleDES
    End Enum

    Public Enum EncodingType
        Base64
        hex
    End Enum

    ''' <summary>
    ''' Every caller in the process shares these four values: set EncryptionAlgorithm, Encoding and
    ''' Key, then call EncryptString or DecryptString, which read and replace Content; decrypting
    ''' needs the same three values that were used to encrypt.
    ''' </summary>
    Public Shared Property EncryptionAlgorithm As Algorithm
    Public Shared Property Encoding As EncodingType
    Public Shared Property Key As String
    Public Shared Property Content As String

    Private Shared Function NewAlgorithm() As SymmetricAlgorithm
        Dim loAlgorithm As SymmetricAlgorithm
        If EncryptionAlgorithm = Algorithm.TripleDES Then
            loAlgorithm = New TripleDESCryptoServiceProvider
        Else
            loAlgorithm = New RijndaelManaged
        End If
        ' Key and IV come from one derivation of Key with a fixed salt, so the IV is the bytes
        ' that follow the key bytes; a Key of Nothing is treated like an empty Key.
        Using loKey As New Rfc2898DeriveBytes(If(Key, ""), Text.Encoding.ASCII.GetBytes("Obmeto.CommonLib.Crypt2"))
            ' Sizes follow the algorithm's defaults: Rijndael takes 256/8 = 32 key bytes and 128/8
            ' = 16 IV bytes, TripleDES 192/8 = 24 and 64/8 = 8.
            loAlgorithm.Key = loKey.GetBytes(loAlgorithm.KeySize \ 8)
            loAlgorithm.IV = loKey.GetBytes(loAlgorithm.BlockSize \ 8)
        End Using
        Return loAlgorithm
    End Function

    Public Shared Sub EncryptString(ByVal tcText As String)
        Using loAlgorithm = NewAlgorithm(), loEncryptor = loAlgorithm.CreateEncryptor
            Dim laPlain As Byte() = Text.Encoding.UTF8.GetBytes(tcText)
            Dim laCipher As Byte() = loEncryptor.TransformFinalBlock(laPlain, 0, laPlain.Length)
            If Encoding = EncodingType.hex Then
                ' Hex is uppercase with the dashes removed, e.g. bytes 0A FF give "0AFF".
                Content = BitConverter.ToString(laCipher).Replace("-", "")
            Else
                Content = Convert.ToBase64String(laCipher)
            End If
        End Using
    End Sub

    ''' <summary>Decrypts Content in place; False when it does not decrypt.</summary>
    Public Shared Function DecryptString() As Boolean
        Try
            Dim laCipher As Byte()
            If Encoding = EncodingType.hex Then
                ' Two characters per byte; with an odd length the last character is dropped, e.g.
                ' "0AF" yields one byte.
                laCipher = Enumerable.Range(0, Content.Length \ 2).Select(Function(i) Convert.ToByte(Content.Substring(i * 2, 2), 16)).ToArray
            Else
                laCipher = Convert.FromBase64String(Content)
            End If
            Using loAlgorithm = NewAlgorithm(), loDecryptor = loAlgorithm.CreateDecryptor
                ' Content is replaced only after the transform succeeds, so after False it still
                ' holds the input.
                Content = Text.Encoding.UTF8.GetString(loDecryptor.TransformFinalBlock(laCipher, 0, laCipher.Length))
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
