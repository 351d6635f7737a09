Imports System.IO
Imports DataAccess
Imports MelroDor
Imports OSGeo.OGR
Imports Xunit

''' <summary>
''' Workers of CYVOVOOutRun.15.vb: flip by Z, generalize, densify, smoothing, clean
''' polylines and ZM to plain, called as their entry points call them behind the licence gate.
''' </summary>
Public Class PolylineSmoothingJobsTests
    Inherits FolderTests

    <Fact>
    Public Sub FlipPolylinesZReversesLinesAgainstTheChosenSlope()
        Dim hIn As DatasetHandle = Layer("z.gpkg", wkbGeometryType.wkbLineString25D,
            "LINESTRING Z (0 0 1,5 0 2,10 0 5)|NAME=up", "LINESTRING Z (0 5 5,10 5 1)|NAME=down")
        ' Passing True reverses the "up" line, so its Z now falls from 5 to 1. The "down" line
        ' already falls, so it is kept as it is.
        Dim rows = Written(DistanceSelectors.FlipPolylinesZ(hIn, P("down.gpkg"), True))
        Assert.Equal("LINESTRING Z (10 0 5,5 0 2,0 0 1)", rows(0)(""))
        Assert.Equal("up", rows(0)("NAME"))
        Assert.Equal("LINESTRING Z (0 5 5,10 5 1)", rows(1)(""))
        ' Passing False does the opposite: "up" keeps its order, and "down" is reversed so that
        ' its Z rises.
        rows = Written(DistanceSelectors.FlipPolylinesZ(hIn, P("up.gpkg"), False))
        Assert.Equal("LINESTRING Z (0 0 1,5 0 2,10 0 5)", rows(0)(""))
        Assert.Equal("LINESTRING Z (10 5 1,0 5 5)", rows(1)(""))
        hIn.Dataset.Dispose()
    End Sub

    <Fact>
    Public Sub GeneralizeDropsVerticesWithinTheDeviationAndKeepsZ()
        Dim hIn As DatasetHandle = Layer("g.gpkg", wkbGeometryType.wkbLineString25D,
            "LINESTRING Z (0 0 1,5 0.5 2,10 0 3,20 5 4)|ID=7")
        ' (5 0.5) lies 0.5 from the segment (0 0)-(10 0), which is within 1, so it is dropped. (10
        ' 0) lies about 2.43 from the segment (0 0)-(20 5), so it stays. The kept vertices keep
        ' their Z values.
        Dim rows = Written(DistanceSelectors.GenerDensifyPolylinesSmoothBZ(hIn, P("gen.gpkg"), 1, True))
        hIn.Dataset.Dispose()
        Assert.Equal("LINESTRING Z (0 0 1,10 0 3,20 5 4)", rows(0)(""))
        Assert.Equal("7", rows(0)("ID"))
    End Sub

    <Fact>
    Public Sub DensifyCutsSegmentsLongerThanTheToleranceAndInterpolatesZ()
        Dim hIn As DatasetHandle = Layer("d.gpkg", wkbGeometryType.wkbMultiLineString25D,
            "MULTILINESTRING Z ((0 0 0,10 0 10),(0 5 0,2 5 0))")
        ' The 10 long part needs pieces no longer than 3. 10 / 3 rounds up to 4 pieces of 2.5, and
        ' Z is interpolated in the same 2.5 steps. The 2 long part is already short enough and is
        ' left unchanged.
        Dim rows = Written(DistanceSelectors.GenerDensifyPolylinesSmoothBZ(hIn, P("dens.gpkg"), 3, False))
        hIn.Dataset.Dispose()
        Assert.Equal("MULTILINESTRING Z ((0 0 0,2.5 0.0 2.5,5 0 5,7.5 0.0 7.5,10 0 10),(0 5 0,2 5 0))", rows(0)(""))
    End Sub

    <Fact>
    Public Sub SmoothBezierPassesThroughTheDensifiedVertices()
        Dim hIn As DatasetHandle = Layer("b.shp", wkbGeometryType.wkbLineString, "LINESTRING(0 0,10 10,20 0)")
        ' The two segments each give 3 points, plus the end point, for 7 points in all. Point 3 is
        ' the original vertex (10 10), which shows the curve passes through it.
        Dim g As Geometry = Geom(Written(DistanceSelectors.InterpolatePolylinesZ(hIn, P("bez.shp"), cGeomSmoothedByBezier, 3, 3, 0, 0))(0))
        Assert.Equal(7, g.GetPointCount())
        Assert.Equal({10.0, 10.0}, {g.GetX(3), g.GetY(3)})
        Assert.True(g.GetY(2) > g.GetX(2), "the curve bulges above the first segment")
        ' Densify 5 first gives 3 segments per side, each smoothed into 3 points.
        g = Geom(Written(DistanceSelectors.InterpolatePolylinesZ(hIn, P("bez5.shp"), cGeomSmoothedByBezier, 3, 3, 5, 0))(0))
        hIn.Dataset.Dispose()
        ' Each side is about 14.14 long, so densifying at 5 gives 3 segments per side. Six
        ' segments times 3 points, plus the end point, gives 19 points, and the end points stay
        ' exact.
        Assert.Equal(19, g.GetPointCount())
        Assert.Equal({0.0, 0.0, 20.0, 0.0}, {g.GetX(0), g.GetY(0), g.GetX(18), g.GetY(18)})
    End Sub

    <Fact>
    Public Sub SmoothBSplineApproximatesTheVerticesAndKeepsTheEnds()
        Dim hIn As DatasetHandle = Layer("s.gpkg", wkbGeometryType.wkbLineString25D, "LINESTRING Z (0 0 0,10 10 10,20 0 0)")
        ' Three vertices allow degree 2 at most, whatever degree is asked.
        Dim g As Geometry = Geom(Written(DistanceSelectors.InterpolatePolylinesZ(hIn, P("bs.gpkg"), cGeomSmoothedBySpline, 2, 5, 0, 0))(0))
        hIn.Dataset.Dispose()
        ' The curve has 5 points, and its ends fall exactly on the first and last control points.
        Assert.Equal(5, g.GetPointCount())
        Assert.Equal({0.0, 0.0, 20.0, 0.0}, {g.GetX(0), g.GetY(0), g.GetX(4), g.GetY(4)})
        ' The quadratic Bezier of the three control points at its middle: y = z = 5.
        Assert.Equal({10.0, 5.0, 5.0}, {g.GetX(2), g.GetY(2), g.GetZ(2)})
    End Sub

    <Fact>
    Public Sub SmoothTSplineAtFullTensionFollowsTheSegmentsAndGeneralizesBack()
        Dim hIn As DatasetHandle = Layer("t.shp", wkbGeometryType.wkbLineString, "LINESTRING(0 0,10 10,20 0)")
        ' At tension 100 and 4 points per segment, the curve has 2 x 4 + 1 = 9 points. The loop
        ' checks that every point lies on y = 10 - |x - 10|, that is, on the original two
        ' segments.
        Dim g As Geometry = Geom(Written(DistanceSelectors.InterpolatePolylinesZ(hIn, P("t1.shp"), cGeomSmoothedByTension, 4, 100, 0, 0))(0))
        Assert.Equal(9, g.GetPointCount())
        For i As Integer = 0 To 8
            Assert.Equal(10 - Math.Abs(g.GetX(i) - 10), g.GetY(i), 9)
        Next
        ' Generalizing at 0.001 removes the points that are collinear with the segments, leaving
        ' the three input vertices.
        Dim rows = Written(DistanceSelectors.InterpolatePolylinesZ(hIn, P("t2.shp"), cGeomSmoothedByTension, 4, 100, 0, 0.001))
        hIn.Dataset.Dispose()
        Assert.Equal("LINESTRING (0 0,10 10,20 0)", rows(0)(""))
    End Sub

    ''' <summary>Two crossing lines, a reversed copy of the first, and a line overlapping the second's end.</summary>
    Private Function CleanInput(ByVal sName As String) As DatasetHandle
        ' a and b cross at (5 5), and c is a reversed copy of a. d runs along b's line, y = 10 -
        ' x, and overlaps b from (8 2) to (10 0).
        Return Layer(sName, wkbGeometryType.wkbLineString,
            "LINESTRING(0 0,10 10)|NAME=a|LEVEL=1", "LINESTRING(0 10,10 0)|NAME=b|LEVEL=2",
            "LINESTRING(10 10,0 0)|NAME=c|LEVEL=1", "LINESTRING(8 2,15 -5)|NAME=d|LEVEL=2")
    End Function

    <Fact>
    Public Sub CleanPolylinesSplitsAtCrossingsMovesDuplicatesOutAndMergesBack()
        Dim hIn As DatasetHandle = CleanInput("c.shp")
        Dim dupl = P("dupl.shp")
        Dim rows = Written(GeoprocessingTools.CleanPolylinesRMerge(hIn, P("clean.shp"), 0, dupl, "", cGeomRMergedLayer))
        hIn.Dataset.Dispose()
        ' The rows are a's two halves, then b split at (5 5), then the part of d beyond b's end.
        ' The overlaps and c have been moved out.
        Assert.Equal({"a", "a", "b", "b", "d"}, rows.Select(Function(r) r("NAME")).ToArray())
        Assert.Equal("LINESTRING (0 0,5 5)", rows(0)(""))
        ' b's pieces on both sides of d's end are merged again once d's overlap is gone.
        Assert.Equal("LINESTRING (5 5,8 2,10 0)", rows(3)(""))
        Assert.Equal("LINESTRING (10 0,15 -5)", rows(4)(""))
        ' c repeats a (its two pieces merged again); d's overlap repeats b's end.
        Dim dups = ReadLayer(dupl)
        ' c is written in its own direction, (10 10) to (0 0), and keeps its NAME.
        Assert.Equal({"LINESTRING (10 10,5 5,0 0)", "LINESTRING (8 2,10 0)"}, dups.Select(Function(r) r("")).ToArray())
        Assert.Equal({"c", "d"}, dups.Select(Function(r) r("NAME")).ToArray())
    End Sub

    <Fact>
    Public Sub CleanPolylinesSplitsOnlyLinesOfOneValueAndSnapsWithinTheTolerance()
        Dim hIn As DatasetHandle = CleanInput("c.shp")
        ' a and b have different LEVEL values, so neither is cut at (5 5), and only three rows
        ' remain.
        Dim rows = Written(GeoprocessingTools.CleanPolylinesRMerge(hIn, P("lev.shp"), 0, "", "LEVEL", cGeomRMergedLayer))
        Assert.Equal({"a", "b", "d"}, rows.Select(Function(r) r("NAME")).ToArray())
        ' A split field the layer lacks makes the call return Nothing, and the next assert shows
        ' that no output file is written.
        Assert.Null(GeoprocessingTools.CleanPolylinesRMerge(hIn, P("none.shp"), 0, "", "MISSING", cGeomRMergedLayer))
        Assert.False(File.Exists(P("none.shp")))
        hIn.Dataset.Dispose()
        ' An end 0.1 short of the other line is joined to it at a fuzzy tolerance of 0.2.
        hIn = Layer("f.shp", wkbGeometryType.wkbLineString, "LINESTRING(0 0,10 0)|NAME=a", "LINESTRING(5 0.1,5 5)|NAME=b")
        rows = Written(GeoprocessingTools.CleanPolylinesRMerge(hIn, P("fz.shp"), 0.2, "", "", cGeomRMergedLayer))
        hIn.Dataset.Dispose()
        ' a is cut at b's end point (5.0 0.1), which becomes the shared vertex of a's two pieces
        ' and of b. b's end is not moved onto a.
        Assert.Equal({"LINESTRING (0 0,5.0 0.1)", "LINESTRING (5.0 0.1,10 0)", "LINESTRING (5.0 0.1,5 5)"}, rows.Select(Function(r) r("")).ToArray())
    End Sub

    <Fact>
    Public Sub ShapeZMToShapeWritesPlainGeometriesOfAnyType()
        Dim hIn As DatasetHandle = Layer("zm.gpkg", wkbGeometryType.wkbLineStringZM, "LINESTRING ZM (0 0 1 2,3 4 5 6)|NAME=x")
        ' Z and M are both dropped, while the NAME attribute is kept.
        Dim rows = Written(StateCopyModule.Convert3DTo2DShape(hIn, P("plain.shp"), cGeomFixM, cNetZMShpFolder))
        hIn.Dataset.Dispose()
        Assert.Equal("LINESTRING (0 0,3 4)", rows(0)(""))
        Assert.Equal("x", rows(0)("NAME"))
        hIn = Layer("pz.gpkg", wkbGeometryType.wkbPoint25D, "POINT Z (1 2 3)")
        Dim h As DatasetHandle = StateCopyModule.Convert3DTo2DShape(hIn, P("p.gpkg"), cGeomFixM, cNetZMShpFolder)
        ' Even with a .gpkg path, the returned layer is declared as plain wkbPoint, not a 2.5D
        ' type.
        Assert.Equal(wkbGeometryType.wkbPoint, h.ActiveLayer.GetGeomType())
        Assert.Equal("POINT (1 2)", Written(h)(0)(""))
        hIn.Dataset.Dispose()
    End Sub

End Class
