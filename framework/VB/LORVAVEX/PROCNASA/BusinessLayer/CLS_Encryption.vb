Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace LORVAVEX.PROCNASA.BusinessLayer

    ''' <summary>
    ''' Encrypts and decrypts the texts the program keeps in its files (connection data, project list):
    ''' AES-256 in CBC mode, the key and IV derived from this framework's passphrase, Base64 text.
    ''' A text that is empty, or is not a text encrypted with this key, decrypts to String.Empty.
    ''' </summary>
    Public NotInheritable Class CLS_Encryption

        Private Const PASSPHRASE As String = "LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption"
        Private Shared ReadOnly SALT As Byte() = Encoding.ASCII.GetBytes("PROCNASA-Config99")

        Private Sub New()
        End Sub

        Private Shared Function CreateAes() As Aes
            Dim oAes As Aes = Aes.Create()
            Using oKey As New Rfc2898DeriveBytes(PASSPHRASE, SALT, 1000)
                oAes.KeySize = 256
                oAes.Key = oKey.GetBytes(32)
                oAes.IV = oKey.GetBytes(16)
            End Using
            oAes.Mode = CipherMode.CBC
            oAes.Padding = PaddingMode.PKCS7
            Return oAes
        End Function

        ''' <summary>Encrypts a text; returns it as Base64.</summary>
        Public Shared Function Encrypt(ByVal Text As String) As String
            If String.IsNullOrEmpty(Text) Then Return String.Empty
            Using oAes As Aes = CreateAes(), oEncryptor As ICryptoTransform = oAes.CreateEncryptor()
                Dim bytes As Byte() = Encoding.UTF8.GetBytes(Text)
                Return Convert.ToBase64String(oEncryptor.TransformFinalBlock(bytes, 0, bytes.Length))
            End Using
        End Function

        ''' <summary>Decrypts a text made by Encrypt.</summary>
        Public Shared Function Decrypt(ByVal Text As String) As String
            Return AES256_Decrypt(Text)
        End Function

        ''' <summary>Decrypts a Base64 AES-256 text made with this key.</summary>
        Public Shared Function AES256_Decrypt(ByVal Text As String) As String
            If String.IsNullOrEmpty(Text) Then Return String.Empty
            Try
                Dim bytes As Byte() = Convert.FromBase64String(Text)
                Using oAes As Aes = CreateAes(), oDecryptor As ICryptoTransform = oAes.CreateDecryptor()
                    Return Encoding.UTF8.GetString(oDecryptor.TransformFinalBlock(bytes, 0, bytes.Length))
                End Using
            Catch ex As FormatException
                Return String.Empty
            Catch ex As CryptographicException
                Return String.Empty
            End Try
        End Function

    End Class

End Namespace
