Namespace App
''' <summary>
''' This module declares no members, so it contributes no callable code.
''' </summary>
Module RandomHelpers

End Module
End Namespace
