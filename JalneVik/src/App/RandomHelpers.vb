Namespace App
''' <summary>
''' Small numeric helpers.
''' </summary>
Module RandomHelpers

    ''' <summary>An angle in degrees, in radians.</summary>
    Public Function DegToRad(ByVal dDegrees As Double) As Double
        Return dDegrees * Math.PI / 180
    End Function

End Module
End Namespace
