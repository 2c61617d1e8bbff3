' Orders clsDist objects by ascending distance for sorting, giving 0 when distances are equal, -1
' when the first is smaller and 1 otherwise.
Imports JalneVik

Namespace App
    Friend Class DistanceComparer
        Implements IComparer(Of clsDist)

        Friend Function Compare(ByVal d1 As clsDist, ByVal d2 As clsDist) As Integer Implements IComparer(Of clsDist).Compare
            If d1.distance = d2.distance Then
                Return 0
            ElseIf d1.distance < d2.distance Then
                Return -1
            Else
                Return 1
            End If
        End Function
    End Class
End Namespace
