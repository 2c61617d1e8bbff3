Imports System.Security.Cryptography

Namespace App
Partial Friend NotInheritable Class TripleDesCipher

    Private m_tripleDes As TripleDESCryptoServiceProvider

    Friend Sub New(ByVal _key As String)
        m_tripleDes = New TripleDESCryptoServiceProvider()

        m_tripleDes.Key = SetBytes(_key, m_tripleDes.KeySize \ 8)
        m_tripleDes.IV = SetBytes("", m_tripleDes.BlockSize \ 8)
    End Sub

    ''' <summary>
    ''' length bytes made from text: its SHA1 hash, cut or padded with zeros to length.
    ''' </summary>
    Private Function SetBytes(ByVal text As String, ByVal length As Integer) As Byte()
        Using sha As New SHA1CryptoServiceProvider()
            Dim hash() As Byte = sha.ComputeHash(System.Text.Encoding.Unicode.GetBytes(text))
            ReDim Preserve hash(length - 1)
            Return hash
        End Using
    End Function

End Class
End Namespace
