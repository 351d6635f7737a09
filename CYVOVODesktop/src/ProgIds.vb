Imports System.Runtime.InteropServices

Module ProgIds

    ''' <summary>
    ''' Makes the class registered under a ProgID (its ProgId attribute) or a full class name, from the assemblies
    ''' loaded in the host; this stands where COM would create the object. Throws when no class has that name.
    ''' </summary>
    Friend Function CreateObject(ByVal progId As String) As Object
        For Each asm In AppDomain.CurrentDomain.GetAssemblies()
            If asm.IsDynamic Then Continue For
            Dim types As Type()
            Try
                types = asm.GetExportedTypes()
            Catch
                Continue For
            End Try
            For Each t In types
                Dim attr = CType(Attribute.GetCustomAttribute(t, GetType(ProgIdAttribute)), ProgIdAttribute)
                If t.FullName = progId OrElse (attr IsNot Nothing AndAlso attr.Value = progId) Then
                    Return Activator.CreateInstance(t)
                End If
            Next
        Next
        Throw New TypeLoadException("No class is registered as " & progId)
    End Function

End Module
