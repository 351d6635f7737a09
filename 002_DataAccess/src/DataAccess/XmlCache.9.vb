Option Strict On

' Workers of XmlCache that the entry points of AlneRix/CYVOVOOutRun.9.vb call.

Namespace DataAccess
Partial Module XmlCache

    ''' <summary>
    ''' The KML options ExportToGoogle hands to WriteKml. Each option sits in the field the entry assigns
    ''' it to, whatever the field's name says (see CYVOVOOutRun.ExportToGoogle).
    ''' </summary>
    Public Class LayerInfo
        ''' <summary>KML description.</summary>
        Public _layerName As String
        ''' <summary>File name of the input without extension.</summary>
        Public _layerPath As String
        ''' <summary>Shape type of the input (DatasetKind.GetShapeType).</summary>
        Public _layerFormat As String
        ''' <summary>The input dataset.</summary>
        Public _layerType As DatasetHandle
        ''' <summary>Label field.</summary>
        Public _geometryType As String
        ''' <summary>Transparency.</summary>
        Public _dimension As Integer
        ''' <summary>Z source.</summary>
        Public _extent As String
        ''' <summary>Fixed Z value or Z field, by the Z source.</summary>
        Public _encoding As String
        ''' <summary>Z units.</summary>
        Public _sourceName As String
        ''' <summary>Z type (altitude mode).</summary>
        Public _targetName As String
        ''' <summary>Extrude.</summary>
        Public _isEditable As Boolean
        ''' <summary>Show labels.</summary>
        Public _isIndexed As Boolean
        ''' <summary>Info symbol.</summary>
        Public _comment As String
        ''' <summary>Info symbol size.</summary>
        Public _tolerance As Double
        ''' <summary>Style entries.</summary>
        Public _attributes As Dictionary(Of String, String)
    End Class

    ''' <summary>
    ''' Writes the dataset as KML styled by lInfo (see LayerInfo for which option each field holds).
    ''' </summary>
    Public Function WriteKml(ByVal dsIn As DatasetHandle, ByVal sOutFName As String,
                             ByVal lInfo As XmlCache.LayerInfo, ByVal iPrec As Integer) As Boolean
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
