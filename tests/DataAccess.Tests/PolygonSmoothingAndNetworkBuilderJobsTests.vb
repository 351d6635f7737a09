Imports System.IO
Imports DataAccess
Imports MelroDor
Imports OSGeo.OGR
Imports Xunit

''' <summary>
''' Workers of CYVOVOOutRun.20.vb: smooth, snap, partition and triangulate polygons,
''' and the two network builders, called as their entry points call them behind the licence gate.
''' </summary>
Public Class PolygonSmoothingAndNetworkBuilderJobsTests
    Inherits FolderTests

    Private Const Square As String = "POLYGON((0 0,10 0,10 10,0 10,0 0))|NAME=sq"

    <Fact>
    Public Sub SmoothPolygonsUsesTheMethodEachEntryPasses()
        Dim hIn As DatasetHandle = Layer("sq.shp", wkbGeometryType.wkbPolygon, Square)
        ' Bezier: through the corners, 3 points per edge, bulging out of the square.
        Dim row = Written(GeoprocessingTools.bSmoothPolygons(hIn, P("bez.shp"), etVecDSI.cgADSITypeName, 3, 3, 0, 0))(0)
        Dim g As Geometry = Geom(row)
        Assert.Equal("sq", row("NAME"))
        Assert.Equal(13, g.GetGeometryRef(0).GetPointCount())
        ' The shapefile keeps the outer ring clockwise: the second corner is (0 10).
        Assert.Equal({0.0, 10.0}, {g.GetGeometryRef(0).GetX(3), g.GetGeometryRef(0).GetY(3)})
        Assert.True(g.GetArea() > 100)
        ' B-spline: inside the control polygon.
        g = Geom(Written(GeoprocessingTools.bSmoothPolygons(hIn, P("bs.shp"), cGeomSmoothedBySpline, 3, 3, 0, 0))(0))
        Assert.True(g.GetArea() < 100 AndAlso g.GetArea() > 50)
        ' Full tension keeps the straight edges; generalizing gives the square back.
        g = Geom(Written(GeoprocessingTools.bSmoothPolygons(hIn, P("t.shp"), cGeomSmoothedByTension, 3, 100, 0, 0))(0))
        Assert.Equal(100, g.GetArea(), 9)
        Assert.Equal(13, g.GetGeometryRef(0).GetPointCount())
        g = Geom(Written(GeoprocessingTools.bSmoothPolygons(hIn, P("tg.shp"), cGeomSmoothedByTension, 3, 100, 0, 0.001))(0))
        Assert.Equal(5, g.GetGeometryRef(0).GetPointCount())
        ' Densify 5 first: two edges per side, each smoothed into 3 points.
        g = Geom(Written(GeoprocessingTools.bSmoothPolygons(hIn, P("bd.shp"), etVecDSI.cgADSITypeName, 3, 3, 5, 0))(0))
        hIn.Dataset.Dispose()
        Assert.Equal(25, g.GetGeometryRef(0).GetPointCount())
    End Sub

    <Fact>
    Public Sub SnapPolygonsMovesVerticesToTheReferenceAndInsertsItsVertices()
        Dim hIn As DatasetHandle = Layer("in.gpkg", wkbGeometryType.wkbPolygon, Square)
        Dim hRef As DatasetHandle = Layer("ref.gpkg", wkbGeometryType.wkbLineString, "LINESTRING(10.5 0.5,10.5 5,10.5 10.5)")
        Dim rows = Written(GeoprocessingTools.bSnapPolygons(hIn, hRef, P("ins.gpkg"), 1, "EdgeInsert", "OVER", False))
        Assert.Equal("POLYGON ((0 0,10.5 0.5,10.5 5.0,10.5 10.0,0 10,0 0))", rows(0)(""))
        Assert.Equal("sq", rows(0)("NAME"))
        rows = Written(GeoprocessingTools.bSnapPolygons(hIn, hRef, P("edge.gpkg"), 1, "Edge", "OVER", False))
        Assert.Equal("POLYGON ((0 0,10.5 0.5,10.5 10.0,0 10,0 0))", rows(0)(""))
        ' To vertices, by either option.
        For Each opts As String() In {New String() {"Vertex", "OVER"}, New String() {"Edge", "Vertex"}}
            rows = Written(GeoprocessingTools.bSnapPolygons(hIn, hRef, P(opts(0) & opts(1) & ".gpkg"), 1, opts(0), opts(1), False))
            Assert.Equal("POLYGON ((0 0,10.5 0.5,10.5 10.5,0 10,0 0))", rows(0)(""))
        Next
        hIn.Dataset.Dispose()
        hRef.Dataset.Dispose()
    End Sub

    <Fact>
    Public Sub PartitionPolygonsCutsAlongCrossingLinesOnly()
        Dim hIn As DatasetHandle = Layer("pp.shp", wkbGeometryType.wkbPolygon,
            "POLYGON((0 0,10 0,10 10,0 10,0 0),(2 2,3 2,3 3,2 3,2 2))|ID=1", "POLYGON((20 0,30 0,30 10,20 10,20 0))|ID=2")
        ' One line crosses the first polygon; the other ends inside it.
        Dim hRef As DatasetHandle = Layer("cut.shp", wkbGeometryType.wkbLineString, "LINESTRING(5 -1,5 11)", "LINESTRING(7 -1,7 5)")
        Dim rows = Written(GeoprocessingTools.bPartitionPolygons(hIn, hRef, P("parts.shp")))
        hIn.Dataset.Dispose()
        hRef.Dataset.Dispose()
        Assert.Equal({"1", "1", "2"}, rows.Select(Function(r) r("ID")).ToArray())
        Assert.Equal({49.0, 50.0, 100.0}, rows.Select(Function(r) Geom(r).GetArea()).OrderBy(Function(a) a).ToArray())
    End Sub

    <Fact>
    Public Sub TriangulatePolygonsCoversEachPolygonWithTrianglesInsideIt()
        Dim hIn As DatasetHandle = Layer("l.gpkg", wkbGeometryType.wkbPolygon,
            "POLYGON((0 0,10 0,10 4,4 4,4 10,0 10,0 0))|ID=1", "POLYGON((20 0,30 0,30 10,20 10,20 0),(22 2,23 2,23 3,22 3,22 2))|ID=2")
        Dim rows = Written(PolygonTools.bTriangulatePolygons(hIn, P("tri.gpkg")))
        hIn.Dataset.Dispose()
        ' n + 2 holes - 2 triangles: 4 for the L shape, 8 for the square with a hole.
        Assert.Equal(4, rows.Where(Function(r) r("ID") = "1").Count())
        Assert.Equal(8, rows.Where(Function(r) r("ID") = "2").Count())
        Assert.All(rows, Sub(r) Assert.Equal(4, Geom(r).GetGeometryRef(0).GetPointCount()))
        Assert.Equal(64, rows.Where(Function(r) r("ID") = "1").Sum(Function(r) Geom(r).GetArea()), 9)
        Assert.Equal(99, rows.Where(Function(r) r("ID") = "2").Sum(Function(r) Geom(r).GetArea()), 9)
    End Sub

    ''' <summary>One-way, two-way, blocked and reversed lines, and one whose start lies on level 2.</summary>
    Private Function Roads() As String
        WriteLayer(P("roads.shp"), wkbGeometryType.wkbLineString, 0,
            "LINESTRING(0 0,10 0)|DIR=<FT>|FT=2|TF=20|FL=1|TL=1", "LINESTRING(10 0,10 10)|DIR=|FT=3|TF=30|FL=1|TL=1",
            "LINESTRING(10 10,0 10)|DIR=<Block>|FT=4|TF=40|FL=1|TL=1", "LINESTRING(0 10,0 0)|DIR=<TF>|FT=5|TF=50|FL=1|TL=1",
            "LINESTRING(10 0,20 0)|DIR=|FT=6|TF=60|FL=2|TL=1")
        Return P("roads.shp")
    End Function

    Private Shared Function Edges(ByVal sNetwork As String) As String
        Dim net As GalneVio.Network = GalneVio.NetworkStore.ReadNetwork(sNetwork)
        Return If(net.Params.NetworkType = GalneVio.NetworkType.SDN, "SDN ", "Road ") & net.Vertices.Count() & ": " & String.Join(" ", net.Graph.Edges.Select(Function(e) e.ToString()).OrderBy(Function(s) s, StringComparer.Ordinal))
    End Function

    <Fact>
    Public Sub BuildBidirectionalNetworkWritesCostsPerDirection()
        Dim sRoads As String = Roads()
        Assert.Equal(0, MiscConstants.CalculateNetworkCosts(sRoads, P("roads.mdb"), "DIR", "FL", "TL", "FT", "TF"))
        Assert.Equal("Road 6: 0->1:2 0->3:50 1->2:3 2->1:30 4->5:6 5->4:60", Edges(P("roads.mdb")))
        Assert.Equal("FT", GalneVio.NetworkStore.ReadNetwork(P("roads.mdb")).Params.FromToCost)
    End Sub

    <Fact>
    Public Sub BuildSingleDirectionNetworkUsesOneCostAndDefaultsForMissingFields()
        Dim sRoads As String = Roads()
        Assert.Equal(0, MiscConstants.CalculateSingleDirectionalNetworkCosts(sRoads, P("one.net"), "FT", "FL", "TL", "DIR"))
        ' A stream network, which the stream tools take.
        Assert.Equal("SDN 6: 0->1:2 0->3:5 1->2:3 2->1:3 4->5:6 5->4:6", Edges(P("one.net")))
        ' No fields: every line two-way at cost 1, all ends on one level.
        Assert.Equal(0, MiscConstants.CalculateSingleDirectionalNetworkCosts(sRoads, P("plain.net"), "", "", "", ""))
        Assert.Equal("SDN 5: 0->1:1 0->3:1 1->0:1 1->2:1 1->4:1 2->1:1 2->3:1 3->0:1 3->2:1 4->1:1", Edges(P("plain.net")))
    End Sub

End Class
