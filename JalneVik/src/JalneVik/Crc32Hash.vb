' Computes a 32-bit CRC through the HashAlgorithm pipeline. Initialize builds a 256-entry lookup
' table from the polynomial and resets the running value. HashCore then folds each input byte into
' that value with one table lookup per byte. HashFinal returns the complement of that value as
' four bytes, in BitConverter's machine byte order.
Imports System.Security.Cryptography

' This is an implementation of a Standard CRC32 Hashing algorithm

Namespace JalneVik
Public Class Crc32Hash
    Inherits HashAlgorithm

    'const UInt = Pseudo polynomial of CRC-32
    Const DefaultPolynomial As Integer = &HEDB88320

    Private p_Table() As Integer
    Private p_Hash As Integer = &HFFFFFFFF

    Private ReadOnly p_Polynomial As Integer

    Public Sub New()

        MyBase.New()

        MyBase.HashSizeValue = 32

        ' The polynomial must be set before Initialize, because Initialize builds the lookup table
        ' from it.
        Me.p_Polynomial = DefaultPolynomial

        Me.Initialize()

    End Sub

    Public Sub New(ByVal Polynomial As Integer)

        MyBase.New()

        MyBase.HashSizeValue = 32

        Me.p_Polynomial = Polynomial

        Me.Initialize()

    End Sub

    'hash one or more bytes
    Protected Overrides Sub HashCore(ByVal array As Byte(), ByVal ibStart As Integer, ByVal cbSize As Integer)

        Dim offset As Integer

        For offset = ibStart To ibStart + cbSize - 1

            Dim i As Integer = (p_Hash And 255) Xor array(offset)

            ' This is a logical right shift by 8 on a signed Integer. Clearing the low byte makes
            ' the division exact, and the final mask drops the sign bits. For example, &HFFFFFFFF
            ' (-1) becomes -256, then -1, then &H00FFFFFF.
            p_Hash = ((p_Hash And &HFFFFFF00) \ 256) And 16777215

            p_Hash = p_Hash Xor p_Table(i)

        Next

    End Sub

    Protected Overrides Function HashFinal() As Byte()
        Return BitConverter.GetBytes(Not p_Hash)
    End Function

    Public Overrides Sub Initialize()

        p_Hash = &HFFFFFFFF

        p_Table = InitializeTable(Me.p_Polynomial)

    End Sub

    Private Shared Function InitializeTable(ByVal Polynomial As Integer) As Integer()

        Dim createTable(255) As Integer
        Dim entry As Integer
        Dim slot As Integer

        For entry = 0 To 255

            slot = entry

            For i As Integer = 0 To 8 - 1

                If (slot And 1) = 1 Then
                    slot = ((slot And &HFFFFFFFE) \ 2) And Int32.MaxValue
                    slot = slot Xor Polynomial
                Else
                    slot = ((slot And &HFFFFFFFE) \ 2) And Int32.MaxValue
                End If

            Next

            createTable(entry) = slot

        Next

        Return createTable

    End Function

End Class
End Namespace
