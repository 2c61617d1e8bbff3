' Text holders of the Build Polygons wizard; each answers as ResourceLoader does, from its own name.
Namespace App
''' <summary>
''' The Build Polygons wizard's texts (questions, log lines, results), each a placeholder as
''' ResourceLoader gives it, and the culture its tolerance is written in.
''' </summary>
Friend Module copFrm
    Friend ReadOnly c06 As String = ResourceLoader.GetString(NameOf(c06))
    Friend ReadOnly c07 As String = ResourceLoader.GetString(NameOf(c07))
    Friend ReadOnly c08 As String = ResourceLoader.GetString(NameOf(c08))
    Friend ReadOnly AddLogMsg2 As String = ResourceLoader.GetString(NameOf(AddLogMsg2))
    Friend ReadOnly AddLogMsg11 As String = ResourceLoader.GetString(NameOf(AddLogMsg11))
    Friend ReadOnly AddLogMsg12 As String = ResourceLoader.GetString(NameOf(AddLogMsg12))
    Friend ReadOnly labResCreate As String = ResourceLoader.GetString(NameOf(labResCreate))

    ''' <summary>The culture the wizard reads the tolerance back in (CDbl and the tolerance check use the current one).</summary>
    Friend Function getRusCult() As Globalization.CultureInfo
        Return Globalization.CultureInfo.CurrentCulture
    End Function
End Module
End Namespace
