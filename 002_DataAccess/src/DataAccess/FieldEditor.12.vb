Option Strict On

' Workers of FieldEditor that the entry points of AlneRix/CYVOVOOutRun.12.vb call.

Namespace DataAccess
Partial Module FieldEditor

    ''' <summary>
    ''' Copies the dataset with its fields in the listed order.
    ''' </summary>
    Public Function OrderFieldFeatureClass(ByVal srcFeatLay As DatasetHandle, ByVal sOutFName As String,
                                           ByVal aOutFieldList As List(Of String)) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Copies the dataset with fields renamed, retyped or resized per sRedefineFieldList.
    ''' </summary>
    Public Function RedefineFieldFeatureClass(ByVal srcFeatLay As DatasetHandle, ByVal sOutFName As String,
                                              ByVal sConstFieldName As String, ByVal sRedefineFieldList As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Copies the dataset without the listed fields.
    ''' </summary>
    Public Function DeleteFieldsFromFeatureClass(ByVal srcFeatLay As DatasetHandle, ByVal sOutFName As String,
                                                 ByVal sConstFieldName As String,
                                                 ByVal aOutFieldList As List(Of String)) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
