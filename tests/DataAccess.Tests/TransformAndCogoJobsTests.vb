Imports System.IO
Imports DataAccess
Imports OSGeo.OGR
Imports Xunit

''' <summary>
''' The workers behind CYVOVOOutRun.10.vb (scale, rotate, sort, COGO inverse, points and
''' station lines along lines, pies and lines from points), called as their entry points call them.
''' </summary>
Public Class TransformAndCogoJobsTests
    Inherits FolderTests

    ''' <summary>
    ''' Compares polygons by the area of their symmetric difference, to nine decimals, so a ring
    ''' that starts at another vertex or runs the other way still matches; only the area covered
    ''' counts.
    ''' </summary>
    Private Sub AssertSameShape(ByVal sExpected As String, ByVal sActual As String)
        Assert.Equal(0.0, Geometry.CreateFromWkt(sActual).SymDifference(Geometry.CreateFromWkt(sExpected)).Area(), 9)
    End Sub

    ''' <summary>
    ''' Checks vertex i of g to six decimals, which absorbs the rounding left by the trigonometry in
    ''' rotations and polar lines.
    ''' </summary>
    Private Sub AssertPoint(ByVal x As Double, ByVal y As Double, ByVal g As Geometry, ByVal i As Integer)
        Assert.Equal(x, g.GetX(i), 6)
        Assert.Equal(y, g.GetY(i), 6)
    End Sub

    <Fact>
    Public Sub ScaleShapesScalesAboutTheOriginOrTheReferencePoint()
        Dim h As DatasetHandle = Layer("sq.shp", wkbGeometryType.wkbPolygon, "POLYGON ((1 1,2 1,2 2,1 2,1 1))|name=a")
        ' With no reference layer the square is scaled about (1, 1), the last two arguments: x 2
        ' becomes (2 - 1) * 2 + 1 = 3 and y 2 becomes (2 - 1) * 3 + 1 = 4, the corner (1, 1) stays
        ' put, and the name field is carried over.
        Dim rows = Written(StateCopyModule.ScaleShapes(h, P("scaled.shp"), 2, 3, Nothing, 1, 1))
        AssertSameShape("POLYGON ((1 1,3 1,3 4,1 4,1 1))", rows(0)(""))
        Assert.Equal("a", rows(0)("name"))
        Dim oRef As DatasetHandle = Layer("ref.shp", wkbGeometryType.wkbPoint, "POINT (2 2)")
        ' With a reference layer its point (2, 2) is the centre and the 0, 0 passed last does not
        ' move it: x 1 becomes (1 - 2) * 2 + 2 = 0, while the corner (2, 2) stays.
        rows = Written(StateCopyModule.ScaleShapes(h, P("byref.shp"), 2, 2, oRef, 0, 0))
        AssertSameShape("POLYGON ((0 0,2 0,2 2,0 2,0 0))", rows(0)(""))
    End Sub

    <Fact>
    Public Sub RotateShapesTurnsCounterClockwiseAboutTheOrigin()
        Dim h As DatasetHandle = Layer("l.shp", wkbGeometryType.wkbLineString, "LINESTRING (2 1,3 1)")
        ' A quarter turn counter-clockwise about (1, 1): (2 1) lies at (1, 0) from the centre and
        ' turns to (0, 1), that is (1 2); (3 1) turns the same way to (1 3).
        Dim rows = Written(StateCopyModule.RotateShapes(h, P("rot.shp"), 90, Nothing, 1, 1))
        Dim g As Geometry = Geometry.CreateFromWkt(rows(0)(""))
        AssertPoint(1, 2, g, 0)
        AssertPoint(1, 3, g, 1)
    End Sub

    <Fact>
    Public Sub SortShapesOrdersByTheWizardsFieldsAndDirectionsAndNumbersTheFeatures()
        Dim h As DatasetHandle = Layer("p.shp", wkbGeometryType.wkbPoint,
            "POINT (0 0)|kind=b|size=1", "POINT (1 0)|kind=a|size=1", "POINT (2 0)|kind=a|size=5", "POINT (3 0)|kind=b|size=7")
        ' The wizard's flat "field;mode;" list, parsed as the entry point parses it.
        Dim fields = UpdateRuleParser.FieldsListToDictionary(h, "kind;Ascending;size;Descending;nothere;Ascending;", StringDecoder.Decode(5708))
        ' The field the layer lacks is dropped from the dictionary; the two kept stay in the
        ' wizard's order, which is the order of precedence in the sort.
        Assert.Equal({"kind", "size"}, fields.Keys)
        Dim rows = Written(StateCopyModule.SortShapes(h, P("sorted.shp"), fields, "ETG_OBJECTID_SORTED"))
        ' Sorted by kind ascending, then by size descending within a kind: a/5 at (2 0), a/1 at (1
        ' 0), b/7 at (3 0), b/1 at (0 0).
        Assert.Equal({"POINT (2 0)", "POINT (1 0)", "POINT (3 0)", "POINT (0 0)"}, rows.Select(Function(r) r("")))
        ' The new field is read back as ETG_OBJECT because a shapefile's DBF keeps only ten
        ' characters of a field name; it numbers the features from 1 in their sorted order.
        Assert.Equal({"1", "2", "3", "4"}, rows.Select(Function(r) r("ETG_OBJECT")))
    End Sub

    <Fact>
    Public Sub CogoInverseWritesEachSegmentWithItsDistanceDirectionAndEnds()
        Dim h As DatasetHandle = Layer("l.shp", wkbGeometryType.wkbLineString, "LINESTRING (0 0,0 10,10 10.006)|id=7")
        ' Each segment of the line becomes a feature of its own, carrying the source's attributes
        ' and its end coordinates.
        Dim rows = Written(GeometryTools.CogoInverse(h, P("cogo.shp"), True, False, "North", "Degree", 2, 2))
        Assert.Equal({"LINESTRING (0 0,0 10)", "LINESTRING (0 10,10.0 10.006)"}, rows.Select(Function(r) r("")))
        ' The second segment is sqrt(10² + 0.006²), about 10.0000018, long, so at two decimals it
        ' also shows 10.00.
        Assert.Equal({"10.00", "10.00"}, rows.Select(Function(r) r("DISTANCE")))
        ' Measured clockwise from north, the first segment points straight up (0) and the second
        ' at 90 - atan(0.006 / 10), about 89.97 degrees.
        Assert.Equal({"0.00", "89.97"}, rows.Select(Function(r) r("DIRECTION")))
        ' Y_END 10.006 rounds to 10.01 at two decimals, and the id 7 is copied onto every segment.
        Assert.Equal({"7", "10.01"}, {rows(1)("id"), rows(1)("Y_END")})
    End Sub

    <Fact>
    Public Sub CogoInverseMakesCurvesLinearWithTheSavedToleranceAsTheAngleStep()
        ' A GeoPackage layer holds the circular string, a half circle of radius 10 through (10
        ' 10).
        Dim h As DatasetHandle = Layer("arc.gpkg", wkbGeometryType.wkbCircularString, "CIRCULARSTRING (0 0,10 10,20 0)")
        Dim engine As New AlneRix.CYVOVOOutRun(False)
        For Each t As Integer In {10, 1}
            ' CogoInverse takes no engine, so the tolerance reaches it only through the saved
            ' settings that this setter updates.
            engine.SetCurveDensificationTolerance(t)
            ' The half circle in steps of t degrees: 180 / t segments, GDAL may add one.
            Assert.InRange(Written(GeometryTools.CogoInverse(h, P("c" & t & ".shp"), False, False, "North", "Degree", 2, 2)).Count, 180 \ t, 180 \ t + 1)
        Next
    End Sub

    <Fact>
    Public Sub CogoInverseReadsEveryDirectionTypeAndUnitOfTheWizard()
        ' The line runs south-east, 45 degrees below the x axis, and each call below writes one
        ' decimal.
        Dim h As DatasetHandle = Layer("l.shp", wkbGeometryType.wkbLineString, "LINESTRING (0 0,1 -1)")
        Dim dir = Function(sType As String, sUnits As String, sName As String) _
            Written(GeometryTools.CogoInverse(h, P(sName), False, False, sType, sUnits, 2, 1))(0)("DIRECTION")
        ' Clockwise from north the line points at 135 degrees, which as a quadrant bearing is S 45
        ' E.
        Assert.Equal("S 45-00-00.0 E", dir("North", "Quadrant", "q.shp"))
        ' Clockwise from west, south-east is 225 degrees, written as degrees, minutes and seconds.
        Assert.Equal("225-00-00.0", dir("West", "Normal", "dms.shp"))
        ' Clockwise from south it is 315 degrees; at 6400 mils a turn that is 315 * 6400 / 360 =
        ' 5600.
        Assert.Equal("5600.0", dir("South", "Mils", "mil.shp"))
        ' Clockwise from east it is 45 degrees; at 400 grads a turn that is 50.
        Assert.Equal("50.0", dir("East", "Grad", "grad.shp"))
        ' An unknown direction type or unit gives Nothing rather than a layer.
        Assert.Null(GeometryTools.CogoInverse(h, P("bad.shp"), False, False, "Up", "Degree", 2, 2))
        Assert.Null(GeometryTools.CogoInverse(h, P("bad2.shp"), False, False, "North", "Furlong", 2, 2))
    End Sub

    <Fact>
    Public Sub PointsAlongPolylinesPlacesAPointAtTheShareOfTheLengthOffsetToTheSide()
        ' The line is 4 + 6 = 10 long, and its id goes onto every point.
        Dim h As DatasetHandle = Layer("l.shp", wkbGeometryType.wkbLineString, "LINESTRING (0 0,4 0,4 6)|id=3")
        ' A quarter of the length is 2.5, still on the eastward segment at (2.5, 0); left of that
        ' heading is +y, so an offset of 2 gives (2.5, 2).
        Dim rows = Written(GeometryTools.PointsAlongPolylines(h, P("left.shp"), 0.25, "Left", 2))
        Assert.Equal("POINT (2.5 2.0)", rows(0)(""))
        Assert.Equal("3", rows(0)("id"))
        ' Three quarters is 7.5, which is 3.5 up the northward segment at (4, 3.5); right of north
        ' is +x, so the point lands at (6, 3.5).
        Assert.Equal("POINT (6.0 3.5)", Written(GeometryTools.PointsAlongPolylines(h, P("right.shp"), 0.75, "Right", 2))(0)(""))
        ' The whole length with no offset lands on the last vertex.
        Assert.Equal("POINT (4 6)", Written(GeometryTools.PointsAlongPolylines(h, P("none.shp"), 1, "None", 2))(0)(""))
    End Sub

    <Fact>
    Public Sub CreateStationLinesDrawsSquareLinesAtEachStation()
        Dim h As DatasetHandle = Layer("l.shp", wkbGeometryType.wkbLineString, "LINESTRING (0 0,10 0)|id=1")
        Dim rows = Written(GeometryTools.CreateStationLines(h, P("st.shp"), 5, "Right", "Custom", 2))
        Assert.Equal({"LINESTRING (0 0,0 -2)", "LINESTRING (5 0,5 -2)", "LINESTRING (10 0,10 -2)"}, rows.Select(Function(r) r("")))
        Assert.Equal({0.0, 5.0, 10.0}, rows.Select(Function(r) Val(r("STATION"))))
        ' With no side the station line is centred on the line, reaching 1 to each side.
        rows = Written(GeometryTools.CreateStationLines(h, P("across.shp"), 10, "None", "Custom", 2))
        Assert.Equal("LINESTRING (0 1,0 -1)", rows(0)(""))
        ' A zero interval gives Nothing instead of stations.
        Assert.Null(GeometryTools.CreateStationLines(h, P("zero.shp"), 0, "Right", "Custom", 2))
    End Sub

    <Fact>
    Public Sub CreateStationLinesReachesAcrossTheExtentOrStopsAtItsBox()
        Dim h As DatasetHandle = Layer("l.shp", wkbGeometryType.wkbLineString, "LINESTRING (0 0,6 0)", "LINESTRING (0 8,6 8)")
        ' The extent's diagonal is 10.
        Dim rows = Written(GeometryTools.CreateStationLines(h, P("unl.shp"), 3, "Left", "Unlimit", 0))
        ' Stations fall at 0, 3 and 6 on each line, so rows(1) is the station at x = 3 on the
        ' first; Unlimit makes it as long as the diagonal, 10, whatever the 0 length passed.
        Assert.Equal("LINESTRING (3 0,3 10)", rows(1)(""))
        rows = Written(GeometryTools.CreateStationLines(h, P("box.shp"), 3, "Left", "BBOX", 0))
        ' BBOX stops the same station line at the top of the extent, y = 8.
        Assert.Equal("LINESTRING (3 0,3 8)", rows(1)(""))
    End Sub

    <Fact>
    Public Sub PointsToPieSegmentsDrawsASectorAroundTheDirection()
        Dim h As DatasetHandle = Layer("p.shp", wkbGeometryType.wkbPoint, "POINT (0 0)|az=90.0|r=10.0|w=90.0|id=1", "POINT (5 5)|az=0.0|r=0.0|w=90.0|id=2")
        ' The entry point hands on the distance field before the direction field.
        Dim rows = Written(GeometryTools.PointsToPieSegments(h, P("pies.shp"), "r", "az", "w", "Азим", "deg"))
        ' The second point has radius 0 and yields no feature.
        Assert.Single(rows)
        Dim g As Geometry = Geometry.CreateFromWkt(rows(0)(""))
        ' A 90-degree sector of radius 10 is a quarter disc of area π * 100 / 4, about 78.5,
        ' checked to one decimal.
        Assert.Equal(Math.PI * 100 / 4, g.Area(), 1)
        ' Azimuth 90 points east and the sector spans 45 to 135 degrees from north: (9 0) lies on
        ' its axis, while (5 6) is under 10 away but at about 40 degrees, outside it.
        Assert.True(g.Contains(Geometry.CreateFromWkt("POINT (9 0)")))
        Assert.False(g.Contains(Geometry.CreateFromWkt("POINT (5 6)")))
        ' Naming a width field that the layer lacks gives Nothing.
        Assert.Null(GeometryTools.PointsToPieSegments(h, P("nofield.shp"), "r", "az", "nothere", "Азим", "deg"))
    End Sub

    <Fact>
    Public Sub LinesFromPointDirDistFollowsTheDirectionTypeAndUnit()
        Dim h As DatasetHandle = Layer("p.shp", wkbGeometryType.wkbPoint, "POINT (1 1)|az=30.0|d=2.0|id=4")
        ' A length of 2 at 30 decimal degrees ends at (1 + √3, 2), an offset of (2 cos 30, 2 sin
        ' 30), so this type counts the angle counter-clockwise from east; vertex 1 is the line's
        ' end.
        Dim rows = Written(GeometryTools.LinesFromPointDirDist(h, P("polar.shp"), "d", "az", "Arcs up to", "DECDEG"))
        Dim g As Geometry = Geometry.CreateFromWkt(rows(0)(""))
        AssertPoint(1 + Math.Sqrt(3), 2, g, 1)
        Assert.Equal("4", rows(0)("id"))
        ' DMS is a packed D.MMSS number: 30.0000 is 30 degrees; south azimuth turns it round.
        g = Geometry.CreateFromWkt(Written(GeometryTools.LinesFromPointDirDist(h, P("south.shp"), "d", "az", "ЮА", "'.'."))(0)(""))
        ' Counted clockwise from south, 30 degrees gives the offset (-2 sin 30, -2 cos 30) = (-1,
        ' -√3), ending at (0, 1 - √3).
        AssertPoint(0, 1 - Math.Sqrt(3), g, 1)
    End Sub

End Class
