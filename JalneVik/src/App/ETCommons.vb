Namespace ETGeoWizards.ETCommons
''' <summary>
''' CreateObject for the files that import this namespace. There is no COM here: the object is made
''' from the class of the loaded assemblies whose ProgId attribute or full name is sProgId, so a
''' stand-in plugs in without a change of the call; with none, Visual Basic's CreateObject answers.
''' </summary>
Friend Module ObjectFactory

    Friend Function CreateObject(ByVal sProgId As String, Optional ByVal sServerName As String = "") As Object
        For Each a As Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies()
            If a.IsDynamic Then Continue For
            For Each t As Type In a.GetExportedTypes()
                Dim pAttr = CType(Attribute.GetCustomAttribute(t, GetType(Runtime.InteropServices.ProgIdAttribute)), Runtime.InteropServices.ProgIdAttribute)
                If String.Equals(t.FullName, sProgId, StringComparison.OrdinalIgnoreCase) OrElse (pAttr IsNot Nothing AndAlso String.Equals(pAttr.Value, sProgId, StringComparison.OrdinalIgnoreCase)) Then Return Activator.CreateInstance(t)
            Next
        Next
        Return Interaction.CreateObject(sProgId, sServerName)
    End Function

End Module
End Namespace
