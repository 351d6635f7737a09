Imports System.IO
Imports System.Reflection
Imports AlneRix
Imports DataAccess
Imports OSGeo.OGR
Imports Xunit

''' <summary>
''' Workers of CYVOVOOutRun.17.vb, called as their entry points call them behind the
''' licence gate: shapes to Z, points to ZM, polygons to polylines and points, polylines to
''' polygons, Eliminate; and the engine's public settings and licence calls.
''' </summary>
Public Class ZAndPolygonConversionJobsTests
    Inherits FolderTests

    ''' <summary>
    ''' A 10 by 10 square with a 6 by 6 hole; each ring has four corners and repeats its first
    ''' point, so the outer ring holds five points.
    ''' </summary>
    Private Const Holed As String = "POLYGON ((0 0,0 10,10 10,10 0,0 0),(2 2,8 2,8 8,2 8,2 2))"

    <Fact>
    Public Sub ShapeToShapeZTakesZFromTheFieldAndAddsM()
        Dim dsIn As DatasetHandle = Layer("poly.shp", wkbGeometryType.wkbPolygon, "POLYGON ((0 0,0 1,1 1,0 0))|h=5.5|name=a")
        ' Every vertex takes Z 5.5 from field h and an M of 0, and the name is carried over.
        Dim rows = Written(GeometryConverter.ConvertToShapeZ(dsIn, P("polyz.shp"), "h", True))
        Assert.Equal("POLYGON ZM ((0 0 5.5 0,0 1 5.5 0,1 1 5.5 0,0 0 5.5 0)) a", rows.Single()("") & " " & rows(0)("name"))
        ' A Z field that the layer lacks gives Nothing instead of a layer.
        Assert.Null(GeometryConverter.ConvertToShapeZ(dsIn, P("x.shp"), "nope", False))
    End Sub

    <Fact>
    Public Sub PointsToPointsZMTakesMFromTheFieldAndKeepsThePointsZWithoutAZField()
        Dim dsIn As DatasetHandle = Layer("p.shp", wkbGeometryType.wkbPoint25D, "POINT Z (1 2 7)|m=3")
        ' With the first two field names empty, the point keeps its coordinates and its own Z of
        ' 7, and takes M 3 from field m.
        Assert.Equal("POINT ZM (1 2 7 3)", Written(GeometryConverter.ConvertPointsToZM(dsIn, P("pzm.shp"), "", "", "m")).Single()(""))
        ' Naming a field that the layer lacks in the second slot gives Nothing.
        Assert.Null(GeometryConverter.ConvertPointsToZM(dsIn, P("x.shp"), "", "nope", ""))
    End Sub

    <Fact>
    Public Sub PolygonsToPolylinesWritesEveryRingAndDropsZUnlessKept()
        Dim dsIn As DatasetHandle = Layer("pz.shp", wkbGeometryType.wkbPolygon25D,
            "POLYGON Z ((0 0 1,0 10 1,10 10 1,10 0 1,0 0 1),(2 2 1,8 2 1,8 8 1,2 8 1,2 2 1))|name=a", "POLYGON Z ((20 0 1,20 1 1,21 1 1,20 0 1))|name=b")
        ' With both flags False the Z of 1 is dropped; a polygon with a hole becomes a
        ' MULTILINESTRING of both rings, and a single ring becomes a plain LINESTRING.
        Dim rows = Written(GeometryConverter.ConvertPolygonsToPolylines(dsIn, P("pl.shp"), False, False))
        Assert.Equal({"MULTILINESTRING ((0 0,0 10,10 10,10 0,0 0),(2 2,8 2,8 8,2 8,2 2)) a", "LINESTRING (20 0,20 1,21 1,20 0) b"},
                     rows.Select(Function(r) r("") & " " & r("name")))
    End Sub

    <Fact>
    Public Sub PolygonsToPointsNumbersHoleVerticesInThePolygonDropsDuplicatesAndTakesCentroids()
        Dim dsIn As DatasetHandle = Layer("holed.shp", wkbGeometryType.wkbPolygon, Holed & "|name=a", Holed & "|name=b")
        ' Only the hole's vertices are written. POSITION counts points through the whole polygon,
        ' so after the outer ring's five (0 to 4) the hole starts at 5, and its repeated closing
        ' point is left out. Polygon b is identical, so its points all repeat a's and are dropped.
        Dim rows = Written(GeometryConverter.ConvertPolygonsToPoints(dsIn, P("in.shp"), "Interior Vertices", True, "\PolygonsToPoints.etp", "\ProcessInfo.xml", True, False, False))
        Assert.Equal({"POINT (2 2) 5 a", "POINT (8 2) 6 a", "POINT (8 8) 7 a", "POINT (2 8) 8 a"},
                     rows.Select(Function(r) r("") & " " & r("POSITION") & " " & r("name")))
        rows = Written(GeometryConverter.ConvertPolygonsToPoints(dsIn, P("c.shp"), "centroids", False, "\PolygonsToPoints.etp", "\ProcessInfo.xml", False, False, False))
        ' The two identical polygons both have their centroid at (5, 5), and with these flags both
        ' points are kept.
        Assert.Equal({"POINT (5 5)", "POINT (5 5)"}, rows.Select(Function(r) r("")))
        ' The wizard's option codes are not the engine's options.
        Assert.Null(GeometryConverter.ConvertPolygonsToPoints(dsIn, P("x.shp"), "1", False, "", "", False, False, False))
    End Sub

    <Fact>
    Public Sub PolylinesToPolygonsJoinsChainsAndForcesClosureWithinTheTolerance()
        Dim dsIn As DatasetHandle = Layer("lines.shp", wkbGeometryType.wkbLineString,
            "LINESTRING (0 0,0 1,1 1,0 0)|name=closed", "LINESTRING (5 5,5 6,6 6)|name=chain", "LINESTRING (5 5,6 6)|name=piece",
            "LINESTRING (10 10,10 11,11 11,10.5 10)|name=gap")
        ' The entry's defaults: chains, no forced closure.
        Dim rows = Written(GeometryConverter.ConvertPolylinesToPolygons(dsIn, P("a.shp"), True, False, 0))
        ' The closed ring passes unchanged; chain and piece share the ends (5 5) and (6 6), so
        ' they join into one ring that takes chain's name, while gap stays open and is left out.
        Assert.Equal({"POLYGON ((0 0,0 1,1 1,0 0)) closed", "POLYGON ((5 5,5 6,6 6,5 5)) chain"}, rows.Select(Function(r) r("") & " " & r("name")))
        ' Forced closure within 1 also closes gap, whose ends (10 10) and (10.5 10) are 0.5 apart.
        Assert.Equal({"closed", "chain", "gap"}, Written(GeometryConverter.ConvertPolylinesToPolygons(dsIn, P("b.shp"), True, True, 1)).Select(Function(r) r("name")))
        ' What the wizard sends with "Force closing" unchecked: its checkbox lands in bUsePolylineChains.
        Assert.Equal({"closed"}, Written(GeometryConverter.ConvertPolylinesToPolygons(dsIn, P("c.shp"), False, True, 0)).Select(Function(r) r("name")))
    End Sub

    <Fact>
    Public Sub EliminateMergesBySizeIntoTheLongestBorderOrIntoTheNeighbourOfTheSameJoinValue()
        Dim dsIn As DatasetHandle = Layer("parcels.shp", wkbGeometryType.wkbPolygon,
            "POLYGON ((0 0,0 10,10 10,10 0,0 0))|name=a|kind=y", "POLYGON ((10 0,10 10,20 10,20 0,10 0))|name=b|kind=x",
            "POLYGON ((7 10,7 11,11 11,11 10,7 10))|name=c|kind=x")
        ' Polygon c (x 7 to 11, y 10 to 11) has area 4, under the size of 5, so it merges into the
        ' neighbour with the longest shared border: 3 along a against 1 along b, which makes a 100
        ' + 4 = 104.
        Dim rows = Written(GeoprocessingTools.EliminatePolygons(dsIn, P("size.shp"), "Area", "SizeBased", "5", 0, "", ""))
        Assert.Equal({"a 104", "b 100"}, rows.Select(Function(r) r("name") & " " & Geometry.CreateFromWkt(r("")).Area()))
        ' Here the expression picks c, and c merges into the neighbour with the same kind, x,
        ' which is b, although that border is shorter.
        rows = Written(GeoprocessingTools.EliminatePolygons(dsIn, P("attr.shp"), "Area", "AttributeBased", "name = 'c'", 0, "kind", ""))
        Assert.Equal({"a 100", "b 104"}, rows.Select(Function(r) r("name") & " " & Geometry.CreateFromWkt(r("")).Area()))
        ' A size that is not a number gives Nothing.
        Assert.Null(GeoprocessingTools.EliminatePolygons(dsIn, P("x.shp"), "Area", "SizeBased", "small", 0, "", ""))
    End Sub

    <Fact>
    Public Sub MultiPartPolygonAndLineLayersPassTheGeometryCheck()
        ' Both layers go into one GeoPackage, named as "file\layer", with multi-part types that
        ' the geometry check has to accept.
        Dim sPolys As String = WriteLayer(P("m.gpkg\areas"), wkbGeometryType.wkbMultiPolygon, 0, "MULTIPOLYGON (((0 0,0 1,1 1,0 0)))")
        Dim sLines As String = WriteLayer(P("m.gpkg\roads"), wkbGeometryType.wkbMultiLineString, 0, "MULTILINESTRING ((0 0,1 1))")
        ' The licence-gated entry points each answer 1.
        Assert.Equal(1, New CYVOVOOutRun(True, "").PolygonsToPolylines(sPolys, P("pl.shp")))
        Assert.Equal(1, New CYVOVOOutRun(True, "").PolylinesToPolygons(sLines, P("pg.shp")))
        ' The log holds no complaint about the geometry type, so the multi-part layers passed the
        ' check and the calls went on to the licence gate.
        Assert.DoesNotContain("must be a", ReadLog(_dir))
        Assert.Contains("Fixed license not found.  PolylinesToPolygons", ReadLog(_dir))
    End Sub

    <Fact>
    Public Sub SettingsSettersClampTheToleranceAndKeepMemoryUseForTheNextStart()
        ' The settings live under XDG_DATA_HOME, which NewFolder pointed at this test's own
        ' folder.
        Dim engine As New CYVOVOOutRun(False)
        Assert.Equal(0, engine.SetCurveDensificationTolerance(25) + engine.UseMemoryForTempData(True))
        ' A fresh load reads what the setters saved, as the next start would: 25 is clamped down
        ' to 10, and the memory choice is kept.
        Dim restarted As EngineSettings = EngineSettings.Load()
        Assert.Equal(10.0, restarted.curvesDensificationTolerance)
        Assert.True(restarted.useMemory)
        ' 0.5 is clamped up to 1.
        engine.SetCurveDensificationTolerance(0.5)
        Assert.Equal(1.0, EngineSettings.Load().curvesDensificationTolerance)
    End Sub

    <Fact>
    Public Sub LicenceCallsKeepAnsweringAsAnUnregisteredInstall()
        Dim engine As New CYVOVOOutRun(False)
        Dim sKey As String = P("key.lic")
        File.WriteAllText(sKey, "ABCD-EFGH" & vbLf & "IJKL")
        Dim shown As String = Nothing
        Dim ret As Integer
        ' LoadLicenseKey blocks in a modal message box, whose message loop still runs this Windows
        ' Forms timer; every 100 ms the timer reads the box's private string fields and closes it
        ' so the call can return.
        Using tmr As New Timer With {.Interval = 100}
            AddHandler tmr.Tick, Sub()
                                     ' ToList takes a copy first because closing a form changes
                                     ' Application.OpenForms during the loop.
                                     For Each frm As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name.Contains("MessageBox")).ToList()
                                         shown = String.Join("|", frm.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).
                                             Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) x.GetValue(frm)))
                                         frm.Close()
                                     Next
                                 End Sub
            tmr.Start()
            ret = engine.LoadLicenseKey(sKey)
        End Using
        ' The call returns 0 even though the box reports the key as invalid.
        Assert.Equal(0, ret)
        Assert.Contains("InvalidKey", shown)
        ' Afterwards IsLicensed and ReleaseLicense both answer 1.
        Assert.Equal(1, engine.IsLicensed())
        Assert.Equal(1, engine.ReleaseLicense())
    End Sub

End Class
