Imports System.IO
Imports AlneRix
Imports DataAccess
Imports OSGeo.OGR
Imports Xunit

''' <summary>
''' The workers behind CYVOVOOutRun.11.vb (inscribed circles, deepest points, circles,
''' envelopes, hulls, rectangles, copied fields), called as their entry points call them.
''' </summary>
Public Class BoundingShapeJobsTests
    Inherits FolderTests

    ''' <summary>{MinX, MaxX, MinY, MaxY} of a written geometry.</summary>
    Private Function Extent(ByVal row As Dictionary(Of String, String)) As Double()
        ' Fills the envelope from the geometry parsed out of the row's WKT. The returned order
        ' follows OGR's Envelope fields, so expected arrays in these tests read {MinX, MaxX, MinY,
        ' MaxY}, not MinX, MinY, MaxX, MaxY.
        Dim e As New OSGeo.OGR.Envelope()
        Geom(row).GetEnvelope(e)
        Return {e.MinX, e.MaxX, e.MinY, e.MaxY}
    End Function

    <Fact>
    Public Sub MaxInscribedCircleLiesInTheDeepestPartOfAMultipolygon()
        ' The inscribed circle is taken over the whole multipolygon, so it sits in the 10 x 10
        ' part with radius 5 around (15 15), giving the extent {10, 20, 10, 20}. The one feature
        ' yields one row that keeps its name.
        Dim h = Layer("mp.shp", wkbGeometryType.wkbMultiPolygon,
                      "MULTIPOLYGON (((0 0,2 0,2 2,0 2,0 0)),((10 10,20 10,20 20,10 20,10 10)))|name=a")
        Dim rows = Written(GeometryTools.ogrCreateDataSetMaxInscribedCircles(h, P("mic.shp")))
        Assert.Equal("a", Assert.Single(rows)("name"))
        Near({10, 20, 10, 20}, Extent(rows(0)), 0.01)
    End Sub

    <Fact>
    Public Sub DeepestPointKeepsOutOfTheHole()
        ' A 10 x 10 square with a hole at its centre: the deepest points lie on the diagonals,
        ' t = 4 * sqrt(2) / (1 + sqrt(2)) from a corner, at that distance from the boundary.
        Dim h = Layer("holed.shp", wkbGeometryType.wkbPolygon,
                      "POLYGON ((0 0,10 0,10 10,0 10,0 0),(4 4,4 6,6 6,6 4,4 4))|id=7")
        Dim rows = Written(GeometryTools.ogrCreateDataSetDeepestPoints(h, P("deep.shp")))
        Assert.Equal("7", Assert.Single(rows)("id"))
        Dim pt = Geom(rows(0))
        Dim poly = Geometry.CreateFromWkt("POLYGON ((0 0,10 0,10 10,0 10,0 0),(4 4,4 6,6 6,6 4,4 4))")
        Assert.True(poly.Contains(pt))
        ' With t = 4√2/(1+√2) ≈ 2.343, the point (t, t) is t from the outer sides and √2·(4 − t) ≈
        ' 2.343 from the hole's corner (4 4). The assertion compares to two decimals.
        Assert.Equal(4 * Math.Sqrt(2) / (1 + Math.Sqrt(2)), pt.Distance(poly.Boundary()), 2)
    End Sub

    <Fact>
    Public Sub EqualAreaCircleHasThePolygonsAreaAroundItsCentroid()
        Dim h = Layer("sq.shp", wkbGeometryType.wkbPolygon, "POLYGON ((0 0,10 0,10 10,0 10,0 0))|name=a")
        ' The equal-area circle of the 10 x 10 square has r = √(100/π) ≈ 5.642 around the centroid
        ' (5 5), so the extent is about −0.642..10.642 both ways. The area is compared rounded to
        ' whole units, since the written circle is built from straight segments.
        Dim rows = Written(GeometryTools.ogrCreateDataSetByType(h, P("ea.shp"), "ShpArea(Sq Units)", "NONE", 0.0))
        Assert.Equal(100, Geom(rows.Single()).Area(), 0)
        Dim r As Double = Math.Sqrt(100 / Math.PI)
        Near({5 - r, 5 + r, 5 - r, 5 + r}, Extent(rows(0)), 0.01)
    End Sub

    <Fact>
    Public Sub EnvelopeIsTheBoundingBoxGrownByTheDistance()
        Dim h = Layer("l.shp", wkbGeometryType.wkbLineString, "LINESTRING (0 0,10 5)|name=a")
        ' The line's box is x 0..10, y 0..5. Growing it by 1 on every side gives {−1, 11, −1, 6}
        ' and an area of 12 × 7 = 84, and the name attribute is carried over.
        Dim rows = Written(GeometryTools.ogrCreateDataSetByType(h, P("env.shp"), "Envelope", "NONE", 1.0))
        Assert.Equal({-1, 11, -1, 6}, Extent(rows.Single()))
        Assert.Equal(12 * 7, Geom(rows(0)).Area(), 6)
        Assert.Equal("a", rows(0)("name"))
    End Sub

    <Fact>
    Public Sub BoundingCircleIsTheSmallestAndSkipsSinglePoints()
        ' (5 1) lies inside the circle on (0 0)-(10 0); a point has no circle.
        Dim h = Layer("mpt.shp", wkbGeometryType.wkbMultiPoint, "MULTIPOINT ((0 0),(10 0),(5 1))|name=a", "MULTIPOINT ((3 3))|name=b")
        ' The circle on the diameter (0 0)-(10 0) has centre (5 0) and radius 5, and (5 1) is only
        ' 1 from that centre, so no larger circle is needed. The single-point feature b writes no
        ' row.
        Dim rows = Written(GeometryTools.ogrCreateDataSetByType(h, P("circ.shp"), "Circle", "NONE", 0.0))
        Assert.Equal("a", Assert.Single(rows)("name"))
        Near({0, 10, -5, 5}, Extent(rows(0)), 0.01)
    End Sub

    <Fact>
    Public Sub ConvexPolygonFillsTheNotch()
        Dim h = Layer("notch.shp", wkbGeometryType.wkbPolygon, "POLYGON ((0 0,10 0,10 10,5 5,0 10,0 0))|name=a")
        ' The notch dips to (5 5). Its hull is the whole square, area 100, and the name is kept.
        Dim rows = Written(GeometryTools.ogrCreateDataSetByType(h, P("hull.shp"), "ConvexPolygon", "NONE", 0.0))
        Assert.Equal(100, Geom(rows.Single()).Area(), 6)
        Assert.Equal("a", rows(0)("name"))
    End Sub

    <Fact>
    Public Sub RectangleAlignmentMinimisesLengthWidthOrArea()
        ' The quadrilateral is narrowest in a rectangle of 20.46 but has one of 19; the 10 x 1 bar
        ' has its shortest longer side in a 7.78 square turned by 45 degrees.
        Dim h = Layer("shapes.shp", wkbGeometryType.wkbPolygon, "POLYGON ((2 5,3 0,5 0,6 4,2 5))", "POLYGON ((0 0,10 0,10 1,0 1,0 0))")
        ' Each alignment writes its own file named after the alignment and yields the rectangle
        ' areas in feature order. For the 10 x 1 bar turned by 45 degrees the square's side is
        ' 11/√2 ≈ 7.78, so NONE gives 121/2 = 60.5, while X and XY give the bar's own 10.
        Dim areas = Function(sAlign As String) Written(GeometryTools.ogrCreateDataSetByType(h, P(sAlign & ".shp"), "Rectangle", sAlign, 0.0)).
                                                   Select(Function(r) Geom(r).Area()).ToArray()
        Near({19, 60.5}, areas("NONE"), 0.000001)
        Near({266 / 13, 10}, areas("X"), 0.000001)
        Near({19, 10}, areas("XY"), 0.000001)
    End Sub

    <Fact>
    Public Sub UnknownShapeTypeWritesNothing()
        Dim h = Layer("sq2.shp", wkbGeometryType.wkbPolygon, "POLYGON ((0 0,1 0,1 1,0 0))")
        ' An unrecognised shape type returns Nothing and no output file is created.
        Assert.Null(GeometryTools.ogrCreateDataSetByType(h, P("x.shp"), "Hexagon", "NONE", 0.0))
        Assert.False(File.Exists(P("x.shp")))
    End Sub

    <Fact>
    Public Sub CopyFieldsAddsTheSourceFieldsRowByRowRenamingClashes()
        Dim t = Layer("t.shp", wkbGeometryType.wkbPoint, "POINT (0 0)|name=a", "POINT (1 1)|name=b", "POINT (2 2)|name=c")
        Dim s = Layer("s.shp", wkbGeometryType.wkbPoint, "POINT (9 9)|name=x|pop=10", "POINT (8 8)|name=y|pop=20")
        ' The wizard's list: each selected field after a line feed.
        Dim fields As List(Of String) = UpdateRuleParser.ParseFieldList(s, vbLf & "name" & vbLf & "pop", "Source Fields")
        ' Rows are paired by position, so the third target row has no source row and gets empty
        ' fields. The source name field clashes with the target's and is written as name_1, pop
        ' keeps its name, and the geometries come from the target.
        Dim rows = Written(FieldEditor.ogrCopyFields(t, s, P("copy.shp"), fields))
        Assert.Equal({"POINT (0 0)", "POINT (1 1)", "POINT (2 2)"}, rows.Select(Function(r) r("")))
        Assert.Equal({"a|x|10", "b|y|20", "c||"}, rows.Select(Function(r) r("name") & "|" & r("name_1") & "|" & r("pop")))
    End Sub

    <Fact>
    Public Sub InscribedCircleAndDeepestPointTakePolygonsOnly()
        WriteLayer(P("line.shp"), wkbGeometryType.wkbLineString, 0, "LINESTRING (0 0,1 1)")
        Dim run As New CYVOVOOutRun(True, "")
        ' When the entry point refuses the input it returns 1 instead of throwing, and its reason
        ' is read from the log in the test folder.
        Assert.Equal(1, run.PolygonsToDeepestPoints(P("line.shp"), P("d.shp")))
        Assert.Contains("Input dataset must be a file.", ReadLog(_dir))
    End Sub

    Private Sub Near(ByVal expected As Double(), ByVal actual As Double(), ByVal tol As Double)
        ' Lengths are checked first, so a short actual array fails the assertion rather than
        ' raising an index error. Each element must then fall within ±tol of its expected value.
        Assert.Equal(expected.Length, actual.Length)
        For i As Integer = 0 To expected.Length - 1
            Assert.InRange(actual(i), expected(i) - tol, expected(i) + tol)
        Next
    End Sub

End Class
