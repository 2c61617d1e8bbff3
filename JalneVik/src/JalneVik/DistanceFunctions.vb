' Contract for distance measures: between two points, and from a point to a box.
Option Strict On
Option Explicit On
Namespace JalneVik
Public Interface DistanceFunctions

    Function Distance(ByVal p1() As Double, ByVal p2() As Double) As Double
    Function DistanceToRectangle(ByVal point() As Double, ByVal min() As Double, ByVal max() As Double) As Double

End Interface
End Namespace
