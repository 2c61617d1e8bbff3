Imports System.Security.Cryptography

Namespace App
Partial Friend NotInheritable Class TripleDesCipher

    Private m_tripleDes As TripleDESCryptoServiceProvider

    Friend Sub New(ByVal _key As String)
        m_tripleDes = New TripleDESCryptoServiceProvider()

        m_tripleDes.Key = SetBytes(_key, m_tripleDes.KeySize \ 8)
        m_tripleDes.IV = SetBytes("", m_tripleDes.BlockSize \ 8)
    End Sub


End Class
End Namespace
