Imports System.IO
Imports DataAccess
Imports OSGeo.OGR
Imports Xunit

''' <summary>
''' The FeatureGenerator workers behind CYVOVOOutRun.2 (tiles, square grids, point grids
''' and points in polygons), called with the arguments their entry points pass behind the gate.
''' </summary>
Public Class SamplingJobsTests
    Inherits FolderTests

    ''' <summary>The geometries a worker wrote (see Written).</summary>
    Private Shared Function Shapes(ByVal h As DatasetHandle) As List(Of Geometry)
        ' Geom turns each row that Written returns into its geometry.
        Return Written(h).Select(AddressOf Geom).ToList()
    End Function

    Private Shared Function Envelope(ByVal g As Geometry) As OSGeo.OGR.Envelope
        Dim e As New OSGeo.OGR.Envelope()
        g.GetEnvelope(e)
        Return e
    End Function

    Private Shared Function UnionOf(ByVal shapes As List(Of Geometry)) As Geometry
        ' The union is built up one shape at a time, so the list must hold at least one shape; an
        ' empty list fails at shapes(0).
        Dim u As Geometry = shapes(0)
        For Each g As Geometry In shapes.Skip(1)
            u = u.Union(g)
        Next
        Return u
    End Function

    <Fact>
    Public Sub TilesFromExtentCoverTheExtent()
        Dim tiles = Shapes(FeatureGenerator.CreateTilesFromExtent(P("tiles.shp"), New DataAccess.Envelope(0, 10, 0, 10),
                                                                   "sqtile", "Бок", 5, "sizeside", Nothing))
        ' A 10 x 10 extent with side 5 holds 2 x 2 tiles of area 25, and their union of 100 shows
        ' the tiles neither overlap nor leave gaps.
        Assert.Equal(4, tiles.Count)
        Assert.All(tiles, Sub(g) Assert.Equal(25.0, g.Area(), 6))
        Assert.Equal(100.0, UnionOf(tiles).Area(), 6)
    End Sub

    <Fact>
    Public Sub TilesFromOriginLayColumnsAndRowsFromTheLowerLeft()
        ' Three columns and two rows of hexagons with side 2, laid from the origin (100, 200).
        Dim tiles = Shapes(FeatureGenerator.CreateTilesFromOrigin(P("hex.shp"), "hextile", 100, 200, 3, 2, "Угол", 2, Nothing))
        Assert.Equal(6, tiles.Count)
        ' Standing on a corner: two sides high, two apothems wide.
        Assert.All(tiles, Sub(g) Assert.Equal(4.0, Envelope(g).MaxY - Envelope(g).MinY, 6))
        ' The apothem of a side-2 hexagon is √3, so it is 2√3 wide.
        Assert.All(tiles, Sub(g) Assert.Equal(2 * Math.Sqrt(3), Envelope(g).MaxX - Envelope(g).MinX, 6))
        Dim e As OSGeo.OGR.Envelope = Envelope(UnionOf(tiles))
        ' The union's lower-left corner lies exactly at the origin that was passed in.
        Assert.Equal(100.0, e.MinX, 6)
        Assert.Equal(200.0, e.MinY, 6)
    End Sub

    <Fact>
    Public Sub EveryTileShapeAndOrientationTessellatesWithoutGapsOrOverlaps()
        For Each sType As String In {"sqtile", "hextile", "tritile"}
            Dim iSides As Integer = If(sType = "sqtile", 4, If(sType = "hextile", 6, 3))
            ' The area of a regular polygon with n sides of length s is n·s² / (4·tan(π/n)); with
            ' s = 3 a square gives 9, a hexagon about 23.38 and a triangle about 3.90.
            Dim dArea As Double = iSides * 9 / (4 * Math.Tan(Math.PI / iSides))
            For Each sOrientation As String In {"Бок", "Угол"}
                ' A new GUID in each name keeps the six shape and orientation runs in separate
                ' files.
                Dim tiles = Shapes(FeatureGenerator.CreateTilesFromOrigin(P(sType & sOrientation.Length & Guid.NewGuid().ToString("N") & ".shp"),
                                                                           sType, 0, 0, 4, 3, sOrientation, 3, Nothing))
                Assert.Equal(12, tiles.Count)
                Assert.All(tiles, Sub(g) Assert.Equal(dArea, g.Area(), 6))
                Dim u As Geometry = UnionOf(tiles)
                ' A union area equal to the sum of 12 tiles rules out overlaps.
                Assert.Equal(12 * dArea, u.Area(), 4)
                Assert.Equal(wkbGeometryType.wkbPolygon, u.GetGeometryType())
                ' A polygon counts its rings here, so 1 means an outer ring with no holes, that
                ' is, no gaps between the tiles.
                Assert.Equal(1, u.GetGeometryCount())
            Next
        Next
    End Sub

    <Fact>
    Public Sub TileSizeIsTheSideOrTheDistanceFromTheCentreToASideOrCorner()
        ' A 10 x 10 extent holds one square of side 10: 5 to its sides, 5 * sqrt 2 to its corners.
        Dim ext As New DataAccess.Envelope(0, 10, 0, 10)
        ' The upper-case "SQTILE" is accepted as well.
        Dim one = Shapes(FeatureGenerator.CreateTilesFromExtent(P("a.shp"), ext, "SQTILE", "Бок", 5, "sizearea", Nothing))
        Assert.Equal(100.0, one.Single().Area(), 6)
        one = Shapes(FeatureGenerator.CreateTilesFromExtent(P("d.shp"), ext, "sqtile", "Бок", 5 * Math.Sqrt(2), "sizediameter", Nothing))
        Assert.Equal(100.0, one.Single().Area(), 6)

        ' An unknown tile type gives Nothing, and so do 0 columns; neither call leaves a file
        ' behind.
        Assert.Null(FeatureGenerator.CreateTilesFromExtent(P("x.shp"), ext, "circle", "Бок", 5, "sizeside", Nothing))
        Assert.Null(FeatureGenerator.CreateTilesFromOrigin(P("y.shp"), "sqtile", 0, 0, 0, 3, "Бок", 5, Nothing))
        Assert.False(File.Exists(P("x.shp")) OrElse File.Exists(P("y.shp")))
    End Sub

    <Fact>
    Public Sub SquareGridsInPolygonsCoverEachPolygonWithItsAttributes()
        Dim hIn = Poly("tri.shp", "POLYGON((0 0,10 0,0 10,0 0))|name=a")
        Dim h = FeatureGenerator.CreateSquareGridsInPolygons(hIn, P("grid.shp"), "", 2, "68701", 0, "", False)
        ' The output path is taken from the handle before Shapes(h) reads it, so the written file
        ' can be read again for its attributes.
        Dim sPath As String = h.OutputName
        Dim cells = Shapes(h)
        ' With 2-unit cells over the triangle with legs of 10, the rows from the bottom up hold 5,
        ' 4, 3, 2 and 1 cells that reach into it, 15 in all. With True only the cells wholly
        ' inside are kept: 4, 3, 2 and 1, so 10.
        Assert.Equal(15, cells.Count)
        Assert.All(ReadLayer(sPath), Sub(r) Assert.Equal("a", r("name")))
        cells = Shapes(FeatureGenerator.CreateSquareGridsInPolygons(hIn, P("inner.shp"), "", 2, "68701", 0, "", True))
        Assert.Equal(10, cells.Count)
    End Sub

    <Fact>
    Public Sub GridAngleFollowsTheLongestHullSideOrTheSmallestEnclosingRectangle()
        ' A 20 x 5 rectangle along (4, 3): sixteen 2.5 cells fit inside once the grid turns with it.
        Dim hIn = Poly("rect.shp", "POLYGON((0 0,16 12,13 16,-3 4,0 0))")
        For Each sFrom As String In {"106141", "106118"}
            Assert.Equal(16, Shapes(FeatureGenerator.CreateSquareGridsInPolygons(hIn, P(sFrom & ".shp"), "", 2.5, sFrom, 0, "", True)).Count)
        Next
        ' With "68701" the grid does not turn with the rectangle, so fewer whole cells fit in it.
        Assert.True(Shapes(FeatureGenerator.CreateSquareGridsInPolygons(hIn, P("fixed.shp"), "", 2.5, "68701", 0, "", True)).Count < 16)
    End Sub

    <Fact>
    Public Sub PointGridsInPolygonsTakeSpacingAndAngleFromFields()
        Dim hIn = Poly("sq.shp", "POLYGON((0 0,10 0,10 10,0 10,0 0))|step=5.0|ang=45.0")
        ' The spacing 5 and the angle 45 come from the fields "step" and "ang"; five points fall
        ' inside, one of them at the centre (5 5).
        Dim pts = Shapes(FeatureGenerator.CreatePointsGridInPolygons(hIn, P("pts.shp"), "step", 0, "106099", 0, "ang"))
        Assert.Equal(5, pts.Count)
        Assert.Contains(pts, Function(p) Math.Abs(p.GetX() - 5) < 0.000001 AndAlso Math.Abs(p.GetY() - 5) < 0.000001)
    End Sub

    <Fact>
    Public Sub NamedFieldMissingFromTheInputWritesNothing()
        Dim hIn = Poly("sq.shp", "POLYGON((0 0,10 0,10 10,0 10,0 0))|step=5.0")
        ' A field name that the input lacks gives Nothing, and neither call writes a file.
        Assert.Null(FeatureGenerator.CreatePointsGridInPolygons(hIn, P("p.shp"), "nosuch", 0, "68701", 0, ""))
        Assert.Null(FeatureGenerator.CreatePointsRandomlyInPolygons(hIn, P("r.shp"), "", 3, 0, 0, "", "nosuch", 100000))
        Assert.False(File.Exists(P("p.shp")) OrElse File.Exists(P("r.shp")))
    End Sub

    <Fact>
    Public Sub UniformPointsInPolygonsKeepAwayFromTheBoundary()
        Dim hIn = Poly("sq.shp", "POLYGON((0 0,10 0,10 10,0 10,0 0))")
        ' With 1 as the last argument the points stay in the 8 x 8 square from 1 to 9; four points
        ' as a 2 x 2 grid of 4-unit cells sit at the cell centres, 3 and 7.
        Dim pts = Shapes(FeatureGenerator.CreatePointsUniformlyInPolygons(hIn, P("u.shp"), "", 4, "68701", 0, "", 1))
        Dim xy = pts.Select(Function(p) Math.Round(p.GetX(), 6) & " " & Math.Round(p.GetY(), 6)).OrderBy(Function(s) s)
        Assert.Equal({"3 3", "3 7", "7 3", "7 7"}, xy)
    End Sub

    <Fact>
    Public Sub UniformPointsSpreadOverTheWholePolygon()
        Dim hIn = Poly("r.shp", "POLYGON((0 0,100 0,100 50,0 50,0 0))")
        ' With 5 kept free, the 90 x 40 inner rectangle takes 8 points as 4 columns by 2 rows,
        ' columns 22.5 apart at x = 16.25, 38.75, 61.25 and 83.75, whose mean is 50.
        Dim pts = Shapes(FeatureGenerator.CreatePointsUniformlyInPolygons(hIn, P("u.shp"), "", 8, "68701", 0, "", 5))
        Assert.Equal(8, pts.Count)
        Assert.Equal(50.0, pts.Average(Function(p) p.GetX()), 6)
        Dim xs = pts.Select(Function(p) Math.Round(p.GetX(), 4)).Distinct().OrderBy(Function(x) x).ToList()
        Assert.Equal(4, xs.Count)
        Assert.Equal(xs(1) - xs(0), xs(3) - xs(2), 3)
        Assert.Equal(xs(1) - xs(0), xs(2) - xs(1), 3)
    End Sub

    <Fact>
    Public Sub UniformPointsTakeTheirNumberFromTheField()
        Dim hIn = Poly("two.shp", "POLYGON((0 0,10 0,10 10,0 10,0 0))|n=5", "POLYGON((20 0,30 0,30 10,20 10,20 0))|n=1")
        ' Each polygon gets as many points as its "n" value, and the points carry that value.
        Dim h = FeatureGenerator.CreatePointsUniformlyInPolygons(hIn, P("u.shp"), "n", 0, "68701", 0, "", 0)
        Dim sPath As String = h.OutputName
        Shapes(h)
        Dim counts = ReadLayer(sPath).GroupBy(Function(r) r("n")).ToDictionary(Function(g) g.Key, Function(g) g.Count())
        Assert.Equal(5, counts("5"))
        Assert.Equal(1, counts("1"))
    End Sub

    <Fact>
    Public Sub RandomPointsInPolygonsKeepTheirSpacings()
        Dim hIn = Poly("two.shp", "POLYGON((0 0,10 0,10 10,0 10,0 0))", "POLYGON((20 0,30 0,30 10,20 10,20 0))")
        ' Ten points in each square, 1.5 apart and 1 from the boundary; taking x Mod 20 maps the
        ' second square onto the first for the range check.
        Dim pts = Shapes(FeatureGenerator.CreatePointsRandomlyInPolygons(hIn, P("r.shp"), "", 10, 1.5, 1, "", "", 100000))
        Assert.Equal(20, pts.Count)
        For Each p As Geometry In pts
            Dim x As Double = p.GetX() Mod 20
            Assert.InRange(x, 1.0, 9.0)
            Assert.InRange(p.GetY(), 1.0, 9.0)
            ' The spacing check runs over points from both squares.
            Assert.All(pts.Where(Function(q) q IsNot p), Sub(q) Assert.True(q.Distance(p) >= 1.5))
        Next
    End Sub

    <Fact>
    Public Sub RandomPointsTakeSpacingsFromFieldsAndStopWhenTriesRunOut()
        ' 4 from the boundary leaves a 2 x 2 square, where points 1.5 apart fit at most four times.
        Dim hIn = Poly("sq.shp", "POLYGON((0 0,10 0,10 10,0 10,0 0))|b=4.0|d=1.5")
        ' Of the 50 points asked for, only those that fit are placed, and the limit of 2000 tries
        ' ends the run instead of searching without end.
        Dim pts = Shapes(FeatureGenerator.CreatePointsRandomlyInPolygons(hIn, P("r.shp"), "", 50, 0, 0, "d", "b", 2000))
        Assert.InRange(pts.Count, 1, 4)
        Assert.All(pts, Sub(p) Assert.InRange(p.GetX(), 4.0, 6.0))
        Assert.All(pts, Sub(p) Assert.InRange(p.GetY(), 4.0, 6.0))
    End Sub

End Class
