Imports System.IO
Imports DataAccess
Imports OSGeo.OGR
Imports Xunit

''' <summary>
''' Workers of CYVOVOOutRun.3.vb (random points on polylines, point and vector grids, cluster
''' polygons), called with the arguments their entry points pass behind the licence gate.
''' </summary>
Public Class GridAndClusterJobsTests
    Inherits FolderTests

    ''' <summary>
    ''' Normalize fixes the start vertex and ring direction, so polygons compare as ISO WKT text
    ''' whatever vertex order the worker wrote.
    ''' </summary>
    Private Function Normalized(ByVal row As Dictionary(Of String, String)) As String
        Dim sWkt As String = ""
        Geom(row).Normalize().ExportToIsoWkt(sWkt)
        Return sWkt
    End Function

    ''' <summary>
    ''' Compares the first vertex to 6 decimal places, since coordinates built with square roots are
    ''' not exact.
    ''' </summary>
    Private Sub AssertPoint(ByVal x As Double, ByVal y As Double, ByVal row As Dictionary(Of String, String))
        Assert.Equal(x, Geom(row).GetX(0), 6)
        Assert.Equal(y, Geom(row).GetY(0), 6)
    End Sub

    <Fact>
    Public Sub RandomPointsOnPolylinesLieOnEachLineAwayFromItsEnds()
        Dim hIn As DatasetHandle = Layer("lines.shp", wkbGeometryType.wkbLineString,
            "LINESTRING(0 0,100 0)|NAME=a", "LINESTRING(0 10,0 60)|NAME=b")
        ' Four points per line, each at least 10 from the line's ends. The empty field names mean
        ' the fixed count and distance are used.
        Dim rows = Written(FeatureGenerator.CreateRandomPointsOnPolylines(hIn, P("pts.shp"), "", 4, 10, "", 1000000))
        hIn.Dataset.Dispose()
        ' Eight points result: the first four from line a and the rest from line b, each with its
        ' line's NAME copied.
        Assert.Equal(8, rows.Count)
        For Each r In rows.Take(4)
            Assert.Equal("a", r("NAME"))
            Assert.Equal(0.0, Geom(r).GetY(0))
            Assert.InRange(Geom(r).GetX(0), 10.0, 90.0)
        Next
        For Each r In rows.Skip(4)
            Assert.Equal("b", r("NAME"))
            ' Line b runs from y 10 to 60, so staying 10 from each end leaves 20..50.
            Assert.InRange(Geom(r).GetY(0), 20.0, 50.0)
        Next
    End Sub

    <Fact>
    Public Sub RandomPointsTakeCountAndDistanceFromFieldsAndAvoidInnerVertices()
        Dim hIn As DatasetHandle = Layer("lines.shp", wkbGeometryType.wkbLineString,
            "LINESTRING(0 0,50 0,100 0)|N=5|D=20", "LINESTRING(0 10,30 10)|N=5|D=20")
        ' The 30-long line has no place 20 from both ends; the other keeps 20 from its middle vertex.
        Dim rows = Written(FeatureGenerator.CreateRandomPointsOnPolylines(hIn, P("pts.shp"), "N", 0, 0, "D", 1000000))
        Assert.Equal(5, rows.Count)
        For Each r In rows
            Dim x As Double = Geom(r).GetX(0)
            Assert.True((x >= 20 AndAlso x <= 30) OrElse (x >= 70 AndAlso x <= 80), x.ToString())
        Next
        ' A count field that does not exist gives Nothing and no file.
        Assert.Null(FeatureGenerator.CreateRandomPointsOnPolylines(hIn, P("none.shp"), "MISSING", 0, 0, "", 1000000))
        Assert.False(File.Exists(P("none.shp")))
        hIn.Dataset.Dispose()
    End Sub

    <Fact>
    Public Sub PointGridExtentPutsPointsOnTheNodesInsideTheExtent()
        ' 105050 is the wizard's grid type with its own Y size.
        Dim rows = Written(FeatureGenerator.CreatePointGrid(P("grid.shp"), "105050", 10, 5, New Envelope(0, 25, 0, 10), Nothing))
        Assert.Equal(9, rows.Count)
        AssertPoint(0, 0, rows(0))
        AssertPoint(20, 10, rows(8))
        ' COL and ROW start at 1, so the last node is column 3, row 3.
        Assert.Equal("3", rows(8)("COL"))
        Assert.Equal("3", rows(8)("ROW"))
    End Sub

    <Fact>
    Public Sub PointGridOriginBuildsColumnsByRowsOfATriangularGrid()
        Dim oSrs As New OSGeo.OSR.SpatialReference("")
        oSrs.ImportFromEPSG(32633)
        ' 69637: rows sqrt(3)/2 of the X size apart, every other row shifted half a column.
        Dim h As DatasetHandle = FeatureGenerator.CreatePointGrid(P("grid.gpkg"), "69637", 100, 200, 3, 2, 10, 10, oSrs)
        ' The output layer carries the spatial reference passed in.
        Assert.Equal(32633, CInt(h.ActiveLayer.GetSpatialRef().GetAuthorityCode(Nothing)))
        Dim rows = Written(h)
        Assert.Equal(6, rows.Count)
        AssertPoint(100, 200, rows(0))
        ' rows(3) is the first point of the second row: half of 10 to the right and 10 * sqrt(3)/2
        ' = 5*sqrt(3) up. The points therefore run along rows first.
        AssertPoint(105, 200 + 5 * Math.Sqrt(3), rows(3))
    End Sub

    <Fact>
    Public Sub PointGridTypesSetSpacingAndPlacement()
        ' 69624 uses the X size both ways; "CELL CENTRE" puts the points in the middle of the cells.
        Dim rows = Written(FeatureGenerator.CreatePointGrid(P("square.shp"), "69624", 0, 0, 2, 2, 10, 99, Nothing))
        ' The Y size of 99 is ignored, so the fourth point of the 2 by 2 grid lands at (10 10).
        AssertPoint(10, 10, rows(3))
        ' Over 0..20 by 0..10 with size 10 there are two cells, centred at (5 5) and (15 5).
        rows = Written(FeatureGenerator.CreatePointGrid(P("centre.shp"), "CELL CENTRE", 10, 10, New Envelope(0, 20, 0, 10), Nothing))
        Assert.Equal(2, rows.Count)
        AssertPoint(5, 5, rows(0))
        AssertPoint(15, 5, rows(1))
    End Sub

    <Fact>
    Public Sub VectorGridExtentCoversTheExtentWithCells()
        ' Columns step 10 from 0 until the extent's right edge at 25 is covered, so the third cell
        ' reaches 30. One row covers 0..10.
        Dim rows = Written(FeatureGenerator.CreateVectorGrid(P("cells.shp"), "SQUARE", 10, 10, New Envelope(0, 25, 0, 10), Nothing))
        Assert.Equal(3, rows.Count)
        Assert.Equal("POLYGON ((20 0,20 10,30 10,30 0,20 0))", rows(2)(""))
    End Sub

    <Fact>
    Public Sub VectorGridOriginStaggersHexagonColumns()
        ' The origin is (0 0), with 2 by 2 cells of width 4 and height 2. rows(2) is the first
        ' cell of the second column, so here the cells run down columns first.
        Dim rows = Written(FeatureGenerator.CreateVectorGrid(P("hex.shp"), "HEXAGON", 0, 0, 2, 2, 4, 2, Nothing))
        Assert.Equal(4, rows.Count)
        ' The second column is 3/4 of a width right and half a height up; the cells do not overlap.
        Assert.Equal(New Double() {2, 1, 5, 2}, {Geom(rows(0)).Centroid().GetX(0), Geom(rows(0)).Centroid().GetY(0),
                                                 Geom(rows(2)).Centroid().GetX(0), Geom(rows(2)).Centroid().GetY(0)})
        Dim oAll As Geometry = Geom(rows(0))
        For Each r In rows.Skip(1)
            oAll = oAll.Union(Geom(r))
        Next
        ' A flat-topped hexagon of width 4 and height 2 has area 3/4 * 4 * 2 = 6, so four cells
        ' that do not overlap give a union of 24.
        Assert.Equal(4 * 6.0, oAll.GetArea(), 6)
    End Sub

    <Fact>
    Public Sub HexagonGridOverAnExtentCoversItAndLeavesOutCellsThatOnlyTouchIt()
        Dim rows = Written(FeatureGenerator.CreateVectorGrid(P("hex.shp"), "HEXAGON", 4, 2, New Envelope(0, 10, 0, 5), Nothing))
        Dim oExtent As Geometry = Geometry.CreateFromWkt("POLYGON((0 0,10 0,10 5,0 5,0 0))")
        Dim oAll As Geometry = Geom(rows(0))
        For Each r In rows
            ' Every cell kept shares some area with the extent, so a cell meeting it only at an
            ' edge or corner would fail here.
            Assert.True(Geom(r).Intersection(oExtent).GetArea() > 0, r(""))
            oAll = oAll.Union(Geom(r))
        Next
        ' The union of the cells covers the whole extent.
        Assert.True(oAll.Contains(oExtent))
    End Sub

    <Fact>
    Public Sub ClusterPolygonsSJoinPointsWithinTheToleranceInGridCells()
        Dim hIn As DatasetHandle = Layer("pts.shp", wkbGeometryType.wkbPoint,
            "POINT(1 1)", "POINT(4 1)", "POINT(7 1)", "POINT(40 40)")
        ' The tolerance is 3. (1 1), (4 1) and (7 1) are 3 apart and form one cluster, while (40
        ' 40) stands alone.
        Dim rows = Written(GeoprocessingTools.MakePolygonsFromPointsCS(hIn, P("clusters.shp"), 3, False))
        hIn.Dataset.Dispose()
        Assert.Equal(2, rows.Count)
        Assert.Equal("3", rows(0)("NUM_POINTS"))
        ' The cluster is three 3 by 3 cells side by side, from x 1 to 10 and y 1 to 4.
        Assert.Equal("POLYGON ((1 1,1 4,10 4,10 1,1 1))", Normalized(rows(0)))
        Assert.Equal("2", rows(1)("CLUSTER_ID"))
        ' The lone point's cluster is a single 3 by 3 cell of area 9, numbered 2.
        Assert.Equal(9.0, Geom(rows(1)).GetArea())
    End Sub

    <Fact>
    Public Sub ClusterPolygonsSJoinDiagonalCellsAndFillHolesOnRequest()
        ' A ring of eight points one apart around an empty cell, and a pair in diagonal cells.
        Dim hIn As DatasetHandle = Layer("pts.shp", wkbGeometryType.wkbPoint,
            "POINT(0.5 0.5)", "POINT(1.5 0.5)", "POINT(2.5 0.5)", "POINT(2.5 1.5)", "POINT(2.5 2.5)", "POINT(1.5 2.5)",
            "POINT(0.5 2.5)", "POINT(0.5 1.5)", "POINT(10.4 0.9)", "POINT(10.6 1.6)")
        ' With tolerance 1, the eight ring cells of 1 by 1 give area 8, and the middle cell is a
        ' hole.
        Dim rows = Written(GeoprocessingTools.MakePolygonsFromPointsCS(hIn, P("holes.shp"), 1, False))
        Assert.Equal(8.0, Geom(rows(0)).GetArea())
        ' The two diagonal cells are joined through the cell beside them at x 10.5..11.5, y
        ' 0.5..1.5, which gives an L of three cells.
        Assert.Equal("POLYGON ((9.5 0.5,9.5 1.5,10.5 1.5,10.5 2.5,11.5 2.5,11.5 0.5,9.5 0.5))", Normalized(rows(1)))
        rows = Written(GeoprocessingTools.MakePolygonsFromPointsCS(hIn, P("filled.shp"), 1, True))
        ' With holes filled, the middle cell counts too, giving 9.
        Assert.Equal(9.0, Geom(rows(0)).GetArea())
        hIn.Dataset.Dispose()
    End Sub

    <Fact>
    Public Sub ClusterPolygonsCBuildConvexConcaveAndClippedShapes()
        Dim hIn As DatasetHandle = Layer("pts.shp", wkbGeometryType.wkbPoint,
            "POINT(0 0)", "POINT(4 0)", "POINT(8 0)", "POINT(8 4)", "POINT(8 8)", "POINT(50 50)")
        Dim area As New Dictionary(Of String, Double)
        ' The types the wizard passes; "790" is the polygon type code the entry passes.
        For Each sType As String In {"Convex", "ConcaveA", "ConvexClip"}
            ' The tolerance is 4. (0 0), (4 0), (8 0), (8 4) and (8 8) each lie 4 from a neighbour
            ' and form one cluster of 5, while (50 50) is alone.
            Dim rows = Written(KeyValueSelectors.CreateClusterPolygons(hIn, P(sType & ".shp"), 4, "", "790", sType, "test"))
            Assert.Equal(2, rows.Count)
            Assert.Equal("5", rows(0)("NUM_POINTS"))
            For Each sPoint As String In {"POINT(0 0)", "POINT(8 8)"}
                Assert.True(Geom(rows(0)).Contains(Geometry.CreateFromWkt(sPoint)), sType)
            Next
            ' The lone point gives a disc of radius 2 and area 4π, checked to whole units.
            Assert.Equal(Math.PI * 4, Geom(rows(1)).GetArea(), 0)
            area(sType) = Geom(rows(0)).GetArea()
        Next
        hIn.Dataset.Dispose()
        ' The convex hull is the largest, the clipped hull is smaller, and the concave shape is
        ' the smallest.
        Assert.True(area("Convex") > area("ConvexClip") AndAlso area("ConvexClip") > area("ConcaveA"), String.Join(" ", area))
    End Sub

End Class
