Option Strict On

Imports OSGeo.OGR

' Workers of PolygonTools that the entry points of AlneRix/CYVOVOOutRun.20.vb call.

Namespace DataAccess
Partial Module PolygonTools

    ''' <summary>
    ''' Covers each polygon with triangles: its constrained Delaunay triangulation, whose edges
    ''' follow the rings and whose triangles leave the holes out. Each triangle is written as a
    ''' polygon with the attributes of the polygon it covers.
    ''' </summary>
    Public Function bTriangulatePolygons(ByVal pDS As DatasetHandle, ByVal sOutFName As String) As DatasetHandle
        Return PolygonPiecesCopy(pDS, sOutFName,
            Function(g As Geometry) As List(Of Geometry)
                Dim triangles As New List(Of Geometry)
                Using oAll As Geometry = g.ConstrainedDelaunayTriangulation()
                    For i As Integer = 0 To oAll.GetGeometryCount() - 1
                        triangles.Add(oAll.GetGeometryRef(i).Clone())
                    Next
                End Using
                Return triangles
            End Function)
    End Function

End Module
End Namespace
