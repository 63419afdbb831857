Imports System.Security.Cryptography
Imports System.Text

Namespace Global.AIUploadSec

    ''' <summary>
    ''' The client's sign-in to the upload service: its id and telephone, set by
    ''' clsAIUploadClientLib.New and sent with every call as a UID.
    ''' </summary>
    Public Class clsCreds
        Public Shared Tel As String
        Public Shared ClientID As Long

        ''' <summary>
        ''' Index 0 is the client id and index 1 the telephone, as UID(InitValues) takes them.
        ''' </summary>
        Public Shared Function GetCreds() As String()
            Return New String() {ClientID.ToString, Tel}
        End Function
    End Class

    ''' <summary>
    ''' AES encryption with a key derived from the given text (SHA-256). The random IV leads the
    ''' cipher text; the result is Base64.
    ''' </summary>
    Public Class clsSec
        Private ReadOnly _key As Byte()

        Public Sub New(ByVal key As String)
            Using sha As SHA256 = SHA256.Create()
                _key = sha.ComputeHash(Encoding.UTF8.GetBytes(key))
            End Using
        End Sub

        Public Function EncryptData(ByVal text As String) As String
            Using aes As Aes = Aes.Create()
                aes.Key = _key
                aes.GenerateIV()
                Using enc As ICryptoTransform = aes.CreateEncryptor()
                    Dim plain As Byte() = Encoding.UTF8.GetBytes(text)
                    Dim cipher As Byte() = enc.TransformFinalBlock(plain, 0, plain.Length)
                    Return Convert.ToBase64String(aes.IV.Concat(cipher).ToArray())
                End Using
            End Using
        End Function
    End Class

End Namespace
