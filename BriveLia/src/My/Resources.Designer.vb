Option Strict On
Option Explicit On


Namespace My
    Namespace Resources
        Namespace BriveLia
        End Namespace
    End Namespace
End Namespace
