Imports System.IO
Imports DataAccess
Imports OSGeo.OGR
Imports Xunit

''' <summary>
''' Workers of CYVOVOOutRun.7, called as their entry points call them behind the
''' licence gate: intersect, merge, erase, clip, PostGIS export/import/delete (against the server
''' TEST_PG names) and GeoPackage export/import.
''' </summary>
Public Class OverlayAndDatabaseJobsTests
    Inherits FolderTests

    ''' <summary>
    ''' A 10 by 10 square of area 100; the other two squares are placed relative to it.
    ''' </summary>
    Private Const SquareA As String = "POLYGON((0 0,10 0,10 10,0 10,0 0))"
    ''' <summary>
    ''' Overlaps the right half of SquareA, giving an intersection of area 50.
    ''' </summary>
    Private Const SquareMid As String = "POLYGON((5 0,15 0,15 10,5 10,5 0))"
    ''' <summary>
    ''' Shares only the edge x = 0 with SquareA, so their intersection is a line with no area.
    ''' </summary>
    Private Const SquareLeft As String = "POLYGON((-10 0,0 0,0 10,-10 10,-10 0))"

    ''' <summary>Closes a worker's output as its entry point does and reads it back.</summary>
    ''' <summary>"WKT-type area" of each row, e.g. "MULTIPOLYGON 50".</summary>
    Private Shared Function Shapes(ByVal rows As List(Of Dictionary(Of String, String))) As String()
        ' The geometry type is the WKT text before the first space, and lines and points report an
        ' area of 0.
        Return rows.Select(Function(r) r("").Split(" "c)(0) & " " & CStr(Geometry.CreateFromWkt(r("")).Area())).ToArray()
    End Function

    ''' <summary>A part of the TEST_PG connection ("host=... port=... dbname=... user=...").</summary>
    Private Shared Function Pg(ByVal sKey As String) As String
        ' The PostGIS tests fail here, rather than being skipped, when TEST_PG is absent.
        Dim sConn As String = Environment.GetEnvironmentVariable("TEST_PG")
        Assert.False(String.IsNullOrEmpty(sConn), "TEST_PG is not set")
        ' Splits on single spaces and then on "=", so each part must read key=value; a key that is
        ' not present gives an empty string.
        Dim kv = sConn.Split(" "c).Select(Function(s) s.Split("="c)).FirstOrDefault(Function(a) a(0) = sKey)
        Return If(kv Is Nothing, "", kv(1))
    End Function

    <Fact>
    Public Sub IntersectCarriesBothAttributeSetsAndTopologyKeepsOnlyPolygons()
        Dim pIn As DatasetHandle = Poly("in.shp", SquareA & "|name=a")
        Dim pIs As DatasetHandle = Poly("is.shp", SquareMid & "|name=z|kind=k", SquareLeft & "|name=t|kind=touch")
        ' The intersection with SquareMid has area 50. SquareLeft only touches SquareA, and the
        ' topology version writes no row for it.
        Dim rows = Written(GeoprocessingTools.IntersectWithTopology(pIn, pIs, P("o.gpkg\topo")))
        ' Both layers carry "name", so the second layer's copy arrives as name_1, beside its
        ' "kind".
        Assert.Equal({"a z k"}, rows.Select(Function(r) r("name") & " " & r("name_1") & " " & r("kind")))
        Assert.Equal({"MULTIPOLYGON 50"}, Shapes(rows))
        ' Without topology the line where the squares touch is written too.
        rows = Written(DuplicateRemovalTool.IntersectPolygons(pIn, pIs, P("o.gpkg\all")))
        ' The touch with SquareLeft comes back as a LINESTRING of area 0, with the kind of the
        ' square it touched.
        Assert.Equal({"POLYGON 50", "LINESTRING 0"}, Shapes(rows))
        Assert.Equal("touch", rows(1)("kind"))
    End Sub

    <Fact>
    Public Sub MergeAppendsTheMergeLayerAndRefusesAnotherKind()
        Dim pIn As DatasetHandle = Poly("in.shp", SquareA & "|name=a")
        Dim pMrg As DatasetHandle = Poly("m.shp", SquareLeft & "|name=b|extra=5")
        ' Merging with the True flag adds the merge layer's extra field, and the input row, which
        ' has none, gets an empty value.
        Dim rows = Written(DuplicateRemovalTool.MergeLayers(pIn, pMrg, P("o.gpkg\all"), True, "", "", True))
        Assert.Equal({"a ", "b 5"}, rows.Select(Function(r) r("name") & " " & r("extra")))
        ' Both squares are written as MULTIPOLYGON, each of area 100.
        Assert.Equal({"MULTIPOLYGON 100", "MULTIPOLYGON 100"}, Shapes(rows))
        ' With False, the output keeps only the input layer's fields, so extra is gone.
        rows = Written(DuplicateRemovalTool.MergeLayers(pIn, pMrg, P("o.gpkg\own"), False, "", "", True))
        Assert.False(rows(1).ContainsKey("extra"))
        Dim lines As DatasetHandle = Layer("l.shp", wkbGeometryType.wkbLineString, "LINESTRING(0 0,1 1)")
        ' A line layer is refused for a polygon input: the worker returns Nothing, and bad.shp is
        ' not created.
        Assert.Null(DuplicateRemovalTool.MergeLayers(pIn, lines, P("bad.shp"), True, "", "", True))
        Assert.False(File.Exists(P("bad.shp")))
    End Sub

    <Fact>
    Public Sub EraseAndClipPolygonsWithAndWithoutTopology()
        Dim pIn As DatasetHandle = Poly("in.shp", SquareA & "|name=a")
        ' Covers x from 6 to 15, so it overlaps SquareA from 6 to 10 (area 40) and leaves 0 to 6
        ' (area 60).
        Dim pOver As DatasetHandle = Poly("over.shp", "POLYGON((6 0,15 0,15 10,6 10,6 0))")
        Dim results = {
            Written(GeoprocessingTools.ErasePolygonsWithTopology(pIn, pOver, P("o.gpkg\e1"))),
            Written(DuplicateRemovalTool.ErasePolygons(pIn, pOver, P("o.gpkg\e2"), "EraseSingle", MelroDor.MelroDor.gs13821, False)),
            Written(GeoprocessingTools.ClipPolygonsWithTopology(pIn, pOver, P("o.gpkg\c1"))),
            Written(DuplicateRemovalTool.ClipPolygons(pIn, pOver, P("o.gpkg\c2"), "ClipSingle", MelroDor.MelroDor.gs3122, False))}
        ' Erase leaves 60 and clip keeps 40. The topology workers write MULTIPOLYGON and the
        ' others write POLYGON.
        Assert.Equal({"MULTIPOLYGON 60", "POLYGON 60", "MULTIPOLYGON 40", "POLYGON 40"}, results.Select(Function(r) Shapes(r).Single()))
        ' Every output is a single feature that still carries the input's name.
        Assert.All(results, Sub(r) Assert.Equal("a", r.Single()("name")))
        ' The log holds the text passed to the erase without topology, followed by " 1".
        Assert.Contains(MelroDor.MelroDor.gs13821 & " 1", ReadLog(_dir))
    End Sub

    <Fact>
    Public Sub LinesAndOtherKindsAreClippedAndErased()
        Dim pClip As DatasetHandle = Poly("clip.shp", SquareA)
        Dim lines As DatasetHandle = Layer("l.shp", wkbGeometryType.wkbLineString, "LINESTRING(-5 5,15 5)|id=1")
        ' The line from x -5 to 15 at y 5 is cut at the square's sides. Clipping keeps 0 to 10,
        ' and erasing keeps the two outer pieces as one multi-line.
        Assert.Equal("MULTILINESTRING ((0 5,10 5))", Written(GeoprocessingTools.ClipLinesWithTopology(lines, pClip, P("o.gpkg\lc"))).Single()(""))
        Assert.Equal("MULTILINESTRING ((-5 5,0 5),(10 5,15 5))", Written(GeoprocessingTools.EraseLinesWithTopology(lines, pClip, P("o.gpkg\le"))).Single()(""))
        Dim pts As DatasetHandle = Layer("p.shp", wkbGeometryType.wkbPoint, "POINT(1 1)|id=1", "POINT(20 20)|id=2")
        ' (1 1) lies in the square and (20 20) outside, so the clip keeps id 1 and the erase keeps
        ' id 2.
        Assert.Equal("1", Written(DuplicateRemovalTool.OverlayLines(pts, pClip, P("pc.shp"), True, "ClipSingle", MelroDor.MelroDor.gs3122)).Single()("id"))
        Assert.Equal("2", Written(DuplicateRemovalTool.OverlayLines(pts, pClip, P("pe.shp"), False, "EraseSingle", MelroDor.MelroDor.gs13821)).Single()("id"))
    End Sub

    ''' <summary>A shapefile whose layer name is a new table name, with two features.</summary>
    Private Function TableShapefile() As String
        ' The "j14_" prefix with 12 characters of a fresh GUID gives a table name that earlier
        ' runs cannot have used. The second feature is two triangles of area 50 each, so each
        ' feature totals 100.
        Return WriteLayer(P("j14_" & Guid.NewGuid().ToString("N").Substring(0, 12) & ".shp"), wkbGeometryType.wkbPolygon, 4326,
                          SquareA & "|name=a|code=7", "MULTIPOLYGON(((20 0,30 0,30 10,20 0)),((40 0,50 0,50 10,40 0)))|name=b|code=8")
    End Function

    <Fact>
    Public Sub PostGisExportThenImportCarriesTheFeaturesAndReplacesNothing()
        Dim sShp As String = TableShapefile()
        Dim sTable As String = Path.GetFileNameWithoutExtension(sShp)
        Dim lst As New List(Of String) From {sTable}
        Assert.True(PostGisTransfer.ExportLayers(New List(Of String) From {sShp}, Pg("host"), Pg("dbname"), Pg("port"), Pg("user"), ""))
        Try
            Directory.CreateDirectory(P("ws"))
            ' Importing into the folder writes a shapefile named after the table.
            Assert.True(PostGisTransfer.ImportLayers(Pg("host"), Pg("dbname"), lst, P("ws"), Pg("port"), Pg("user"), ""))
            Dim rows = ReadLayer(P("ws/" & sTable & ".shp"))
            Assert.Equal({"a 7", "b 8"}, rows.Select(Function(r) r("name") & " " & r("code")))
            ' The square stays a POLYGON and the two-triangle feature stays a MULTIPOLYGON.
            Assert.Equal({"POLYGON 100", "MULTIPOLYGON 100"}, Shapes(rows))
            ' Neither the table nor the imported shapefile is replaced by a second run.
            Assert.False(PostGisTransfer.ExportLayers(New List(Of String) From {sShp}, Pg("host"), Pg("dbname"), Pg("port"), Pg("user"), ""))
            ' The second import finds the shapefile already there and returns False, but a
            ' GeoPackage target still takes the table as a layer.
            Assert.False(PostGisTransfer.ImportLayers(Pg("host"), Pg("dbname"), lst, P("ws"), Pg("port"), Pg("user"), ""))
            Assert.True(PostGisTransfer.ImportLayers(Pg("host"), Pg("dbname"), lst, P("ws.gpkg"), Pg("port"), Pg("user"), ""))
            Assert.Equal(2, ReadLayer(P("ws.gpkg\" & sTable)).Count)
        Finally
            ' The table is dropped in Finally, so a failing assert still leaves the database
            ' without it.
            Assert.True(PostGisTransfer.DeleteLayers(Pg("host"), Pg("dbname"), lst, Pg("port"), Pg("user"), ""))
        End Try
    End Sub

    <Fact>
    Public Sub PostGisDeleteDropsTheListedTablesAndReportsMissingOnes()
        Dim sShp As String = TableShapefile()
        Dim sTable As String = Path.GetFileNameWithoutExtension(sShp)
        Assert.True(PostGisTransfer.ExportLayers(New List(Of String) From {sShp}, Pg("host"), Pg("dbname"), Pg("port"), Pg("user"), ""))
        ' One missing table makes the call return False, yet the listed existing table is still
        ' dropped: the import below finds nothing and creates no GeoPackage.
        Assert.False(PostGisTransfer.DeleteLayers(Pg("host"), Pg("dbname"), New List(Of String) From {"j14_missing", sTable}, Pg("port"), Pg("user"), ""))
        Assert.False(PostGisTransfer.ImportLayers(Pg("host"), Pg("dbname"), New List(Of String) From {sTable}, P("ws.gpkg"), Pg("port"), Pg("user"), ""))
        Assert.False(File.Exists(P("ws.gpkg")))
        ' A database that does not open fails every worker.
        Assert.False(PostGisTransfer.ExportLayers(New List(Of String) From {sShp}, Pg("host"), "j14_nodb", Pg("port"), Pg("user"), ""))
        ' With an empty list, the False can only come from the database not opening.
        Assert.False(PostGisTransfer.DeleteLayers(Pg("host"), "j14_nodb", New List(Of String), Pg("port"), Pg("user"), ""))
    End Sub

    <Fact>
    Public Sub GeoPackageExportAndImportCarryEveryLayer()
        ' Two layers of different geometry kinds, written with 0 as the spatial reference
        ' argument.
        Dim sA As String = WriteLayer(P("a.shp"), wkbGeometryType.wkbPolygon, 0, SquareA & "|name=a")
        Dim sB As String = WriteLayer(P("b.shp"), wkbGeometryType.wkbLineString, 0, "LINESTRING(0 0,1 1)|id=1")
        Assert.True(FormatConverter.ExportToGeoPackage(New List(Of String) From {sA, sB}, P("x.gpkg")))
        ' A layer the GeoPackage holds already is not replaced; a missing dataset is reported.
        Assert.False(FormatConverter.ExportToGeoPackage(New List(Of String) From {sA, P("missing.shp")}, P("x.gpkg")))
        ' The data source stays open for both imports, so it is disposed only after them.
        Dim ds As DataSource = FormatConverter.OpenDataSource(P("x.gpkg"))
        Directory.CreateDirectory(P("ws"))
        ' Nothing as the layer list imports every layer, one shapefile each.
        Assert.True(FormatConverter.ImportLayers(ds, P("ws"), Nothing))
        Assert.Equal("a", ReadLayer(P("ws/a.shp")).Single()("name"))
        Assert.Equal("LINESTRING (0 0,1 1)", ReadLayer(P("ws/b.shp")).Single()(""))
        ' The unknown layer name makes the result False, but "b" is still imported, as the next
        ' assert shows.
        Assert.False(FormatConverter.ImportLayers(ds, P("ws.gpkg"), New List(Of String) From {"nolayer", "b"}))
        Assert.Equal("1", ReadLayer(P("ws.gpkg\b")).Single()("id"))
        ds.Dispose()
        ' A missing file gives Nothing rather than an exception.
        Assert.Null(FormatConverter.OpenDataSource(P("missing.gpkg")))
    End Sub

End Class
