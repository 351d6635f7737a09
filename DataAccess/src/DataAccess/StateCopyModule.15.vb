Option Strict On

Imports OSGeo.OGR

' Workers of StateCopyModule that the entry points of AlneRix/CYVOVOOutRun.15.vb call.

Namespace DataAccess
Partial Module StateCopyModule

    ''' <summary>
    ''' Copies the features with Z and M removed into a layer of the plain (2D) geometry type, any
    ''' type of input, attributes kept. sFixM and sZMShpFolder are the entry point's own labels,
    ''' passed through; the copy needs neither.
    ''' </summary>
    Public Function Convert3DTo2DShape(ByVal pInTL As DatasetHandle, ByVal sOutFName As String, ByVal sFixM As String,
                                       ByVal sZMShpFolder As String) As DatasetHandle
        Dim eType As wkbGeometryType = CType((CInt(pInTL.ActiveLayer.GetGeomType()) And &H7FFFFFFF) Mod 1000, wkbGeometryType)
        Return CopyWithGeometryChange(pInTL, sOutFName, eType, pInTL.ActiveLayer.GetSpatialRef(),
            Function(g As Geometry) As Geometry
                Dim gPlain As Geometry = g.Clone()
                gPlain.FlattenTo2D()
                gPlain.SetMeasured(0)
                Return gPlain
            End Function)
    End Function

End Module
End Namespace
