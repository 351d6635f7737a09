Imports System.IO
Imports AlneRix
Imports DataAccess
Imports OSGeo.OGR
Imports Xunit

''' <summary>
''' Workers of CYVOVOOutRun.8.vb, called as their entry points call them behind the
''' licence gate: imports from an ArcGIS REST service and a WFS (the stand-in stubs/GisServer on
''' 127.0.0.1), GML, OSM, GeoJSON, GENERATE text and KML.
''' </summary>
Public Class ServiceAndFormatImportJobsTests
    Inherits FolderTests

    ''' <summary>
    ''' Reads the layer and turns each feature into its values in field-name order, joined by
    ''' spaces, with features joined by " | ". The geometry sits under the empty key, which sorts
    ''' first, so each row starts with its WKT; a point with name=x gives "POINT (1 2) x".
    ''' </summary>
    Private Function Rows(ByVal sName As String) As String
        Return String.Join(" | ", ReadLayer(P(sName)).Select(Function(r) String.Join(" ", r.OrderBy(Function(kv) kv.Key).Select(Function(kv) kv.Value))))
    End Function

    ''' <summary>The service: roads (3 lines, UTM 33N) and parcels (a polygon with a hole and a triangle, WGS84).</summary>
    Private Function Serve() As Global.GisServer.GisServer
        ' The server is built over this folder, so it must exist before the shapefiles it will
        ' answer with are written into it.
        Directory.CreateDirectory(P("served"))
        Dim roads As String = P("served/roads.shp")
        ' Lanes are 2, 1 and 4, so only a and b pass the where clause "lanes < 3" used below.
        WriteLayer(roads, wkbGeometryType.wkbLineString, 32633, "LINESTRING(500000 5000000,500100 5000100)|name=a|lanes=2",
                   "LINESTRING(501000 5001000,501100 5001100)|name=b|lanes=1", "LINESTRING(500000 5000200,500100 5000300)|name=c|lanes=4")
        ' The first parcel is a 10 by 10 square with a 2 by 2 hole and the second is a triangle;
        ' both come back in this order in the paged and WFS imports.
        WriteLayer(P("served/parcels.shp"), wkbGeometryType.wkbPolygon, 4326, "POLYGON((0 0,0 10,10 10,10 0,0 0),(2 2,4 2,4 4,2 4,2 2))|code=7", "POLYGON((20 0,30 10,30 0,20 0))|code=8")
        ' Each test opens the server in a Using block, so it is disposed when the test ends.
        Return New Global.GisServer.GisServer(P("served"))
    End Function

    <Fact>
    Public Sub RestLayerIsQueriedByWhereAndEnvelope()
        Using server = Serve()
            ' The four numbers are joined and split on the same separator. The box they make takes
            ' in roads a and c but not b, which starts at 501000 5001000.
            Dim env As Envelope = NativeMethods.ParseEnvelope("499000" & StringDecoder.GetString(5708) & "4999000" & StringDecoder.GetString(5708) & "500500" & StringDecoder.GetString(5708) & "5000500", StringDecoder.GetString(5708))
            ' Road c is inside the box but fails "lanes < 3" with lanes=4, and road b passes the
            ' clause but lies outside the box, so road a is the only match.
            Assert.True(PostGisTransfer.ImportRestLayer(server.RestUrl, "roads", P("out.shp"), "lanes < 3", env, "", "", True))
            Assert.Equal("LINESTRING (500000 5000000,500100 5000100) 2 a 0", Rows("out.shp"))
            ' An unknown layer name gives False instead of throwing, even with no envelope.
            Assert.False(PostGisTransfer.ImportRestLayer(server.RestUrl, "rivers", P("none.shp"), "", Nothing, "", "", True))
        End Using
    End Sub

    <Fact>
    Public Sub RestLayersArePagedIntoTheWorkspaceAndAnExistingOutputIsKept()
        Using server = Serve()
            ' One record per page, so the two parcels take two requests and must be joined back in
            ' order.
            server.MaxRecordCount = 1
            Directory.CreateDirectory(P("ws"))
            ' An output for roads is already in place, and the import must leave it untouched.
            WriteLayer(P("ws/roads.shp"), wkbGeometryType.wkbPoint, 0, "POINT(1 1)")
            Dim names = UpdateRuleParser.SplitList("parcels" & StringDecoder.GetString(5708) & "roads", StringDecoder.GetString(5708))
            ' The call returns False overall, yet parcels, listed first, is still written in full.
            Assert.False(PostGisTransfer.ImportRestLayers(server.RestUrl, names, P("ws"), "", Nothing, "", ""))
            ' The trailing 0 and 1 come from a field whose name sorts after code, and they tell
            ' the two paged records apart.
            Assert.Equal("POLYGON ((0 0,0 10,10 10,10 0,0 0),(2 2,4 2,4 4,2 4,2 2)) 7 0 | POLYGON ((20 0,30 10,30 0,20 0)) 8 1", Rows("ws/parcels.shp"))
            Assert.Equal("POINT (1 1) 0", Rows("ws/roads.shp"))
        End Using
    End Sub

    <Fact>
    Public Sub WfsLayersKeepCoordinatesAndAttributes()
        Using server = Serve()
            Assert.True(PostGisTransfer.ImportWfsLayers(server.WfsUrl, New List(Of String) From {"parcels", "roads"}, P("wfs.gdb"), "", ""))
            ' The polygons come back as multipolygons with their rings and hole unchanged, plus an
            ' identifier of the form layer.index.
            Assert.Equal("MULTIPOLYGON (((0 0,0 10,10 10,10 0,0 0),(2 2,4 2,4 4,2 4,2 2))) 7 parcels.0 | MULTIPOLYGON (((20 0,30 10,30 0,20 0))) 8 parcels.1", Rows("wfs.gdb\parcels"))
            Assert.Equal(3, ReadLayer(P("wfs.gdb\roads")).Count)
            ' A layer the WFS does not offer makes the call return False.
            Assert.False(PostGisTransfer.ImportWfsLayers(server.WfsUrl, New List(Of String) From {"rivers"}, P("wfs.gdb"), "", ""))
        End Using
    End Sub

    <Fact>
    Public Sub GmlAndGeoJsonAreWrittenByExtension()
        Dim h As DatasetHandle = Layer("in.shp", wkbGeometryType.wkbPoint, 4326, "POINT(1 2)|name=x")
        Assert.True(FormatConverter.ToGml(h, P("out.gml")))
        Assert.True(FormatConverter.ToGeoJson(h, P("out.geojson")))
        ' GML adds an identifier value, out.0, that GeoJSON does not.
        Assert.Equal("POINT (1 2) out.0 x", Rows("out.gml"))
        Assert.Equal("POINT (1 2) x", Rows("out.geojson"))
        ' Writing to a path that already exists returns False rather than overwriting it.
        Assert.False(FormatConverter.ToGeoJson(h, P("out.geojson")))
    End Sub

    <Fact>
    Public Sub GeoJsonImportKeepsTheTypeAskedAndSplitsMixedFilesForAll()
        ' The file holds a Point, a MultiPoint and a LineString, with n = 1, 2 and 3.
        File.WriteAllText(P("mixed.geojson"), "{""type"":""FeatureCollection"",""features"":[" &
            "{""type"":""Feature"",""properties"":{""n"":1},""geometry"":{""type"":""Point"",""coordinates"":[1,2]}}," &
            "{""type"":""Feature"",""properties"":{""n"":2},""geometry"":{""type"":""MultiPoint"",""coordinates"":[[3,4],[5,6]]}}," &
            "{""type"":""Feature"",""properties"":{""n"":3},""geometry"":{""type"":""LineString"",""coordinates"":[[0,0],[1,1]]}}]}")
        Dim h As DatasetHandle = DatasetHandle.OpenDataset(P("mixed.geojson"), "")
        ' Polyline keeps only the line feature, n = 3.
        Assert.True(FormatConverter.FromGeoJson(h, P("lines.shp"), "Polyline"))
        Assert.Equal("LINESTRING (0 0,1 1) 3", Rows("lines.shp"))
        ' No polygon is in the file, so nothing is written and the call returns False.
        Assert.False(FormatConverter.FromGeoJson(h, P("polygons.shp"), "Polygon"))
        ' All writes one file per geometry family, with _point and _line suffixes. The Point is
        ' promoted to MULTIPOINT so it can share a file with the MultiPoint.
        Assert.True(FormatConverter.FromGeoJson(h, P("all.shp"), "All"))
        Assert.Equal("MULTIPOINT ((1 2)) 1 | MULTIPOINT ((3 4),(5 6)) 2", Rows("all_point.shp"))
        Assert.Equal("LINESTRING (0 0,1 1) 3", Rows("all_line.shp"))
        ' For a GeoPackage the suffix goes on the layer name inside the container.
        Assert.True(FormatConverter.FromGeoJson(h, P("all.gpkg\mixed"), "All"))
        Assert.Equal("LINESTRING (0 0,1 1) 3", Rows("all.gpkg\mixed_line"))
    End Sub

    <Fact>
    Public Sub OsmIsWrittenAndReadBackByGeometryType()
        Dim h As DatasetHandle = Layer("parcels.shp", wkbGeometryType.wkbPolygon, 4326,
                                      "POLYGON((10 10,10 11,11 11,11 10,10 10),(10.2 10.2,10.4 10.2,10.4 10.4,10.2 10.4,10.2 10.2))|name=holed",
                                      "POLYGON((12 10,12 11,13 11,13 10,12 10))|name=plain")
        Assert.True(FormatConverter.ToOsm(h, P("parcels.osm"), "All"))
        Dim back As DatasetHandle = DatasetHandle.OpenDataset(P("parcels.osm"), "")
        ' The reopened OSM data is filtered by the given type selector and written to a shapefile.
        Assert.True(FormatConverter.ToOsm(back, P("polygons.shp"), StringDecoder.GetString(10046)))
        Dim rows = ReadLayer(P("polygons.shp"))
        Assert.Equal({"holed", "plain"}, rows.Select(Function(r) r("name")).OrderBy(Function(s) s))
        ' The holed square has area 1 - 0.2 × 0.2 = 0.96 and the plain one has area 1, giving
        ' 1.96, so the hole survives the round trip.
        Assert.Equal(1.96, rows.Sum(Function(r) Geometry.CreateFromWkt(r("")).Area()), 6)
        ' No feature matches this other selector, so the call returns False.
        Assert.False(FormatConverter.ToOsm(back, P("points.shp"), StringDecoder.GetString(9993)))
    End Sub

    <Fact>
    Public Sub GenerateReadsRingsHolesAndAttributes()
        ' The GENERATE text has a header of field names, an attribute line for each feature,
        ' coordinates split by a space or a comma, END after each ring, and a final END. A
        ' repeated ID line "1" adds another ring to feature 1, and a quoted empty string gives an
        ' empty name.
        File.WriteAllText(P("in.txt"), "ID NAME SIZE" & vbLf & "1 ""big one"" 2.5" & vbLf & "0 0" & vbLf & "0 10" & vbLf & "10 10" & vbLf & "10 0" & vbLf & "END" & vbLf &
                          "1" & vbLf & "2,2" & vbLf & "4,2" & vbLf & "4,4" & vbLf & "END" & vbLf & "1" & vbLf & "20 0" & vbLf & "21 0" & vbLf & "21 1" & vbLf & "END" & vbLf &
                          "2 """" 1" & vbLf & "5 5" & vbLf & "6 5" & vbLf & "6 6" & vbLf & "END" & vbLf & "END" & vbLf)
        Dim h As DatasetHandle = GenerateConverter.ReadGenerate(P("in.txt"), P("out.shp"), "Polygon", False, False, True, False, Nothing)
        ' The layer and dataset must be disposed before Rows can read the written file.
        h.ActiveLayer.Dispose()
        h.Dataset.Dispose()
        ' The ring starting at 2,2 lies inside the first ring and becomes its hole, while the ring
        ' starting at 20 0 lies outside and becomes a second part. Rings left open are closed, the
        ' triangle's vertex order is reversed, and SIZE is written with fifteen decimals.
        Assert.Equal("MULTIPOLYGON (((0 0,0 10,10 10,10 0,0 0),(2 2,4 2,4 4,2 2)),((20 0,21 1,21 0,20 0))) 1 big one 2.500000000000000 | " &
                     "POLYGON ((5 5,6 6,6 5,5 5)) 2  1.000000000000000", Rows("out.shp"))
        ' An unsupported type name returns Nothing.
        Assert.Null(GenerateConverter.ReadGenerate(P("in.txt"), P("grid.shp"), "Grid", False, False, False, False, Nothing))
        ' Setting the first flag makes the same file throw FormatException.
        Assert.Throws(Of FormatException)(Function() GenerateConverter.ReadGenerate(P("in.txt"), P("z.shp"), "Polygon", True, False, False, False, Nothing))
    End Sub

    <Fact>
    Public Sub UngenerateWritesTheFormatThatGenerateReadsBack()
        Dim h As DatasetHandle = Layer("lines.shp", wkbGeometryType.wkbLineString, 4326, "LINESTRING(0 0,1 1.5)|name=a b", "LINESTRING(2 2,3 3)|name=")
        ' The last argument, 1, gives one decimal place, so 0 prints as 0.0 and 1.5 stays 1.5.
        Assert.True(GenerateConverter.WriteGenerate(h, P("lines.txt"), StringDecoder.GetString(35417), True, False, 1))
        ' Names are quoted, an empty name as two quotes, and line endings are normalised before
        ' comparing.
        Assert.Equal("ID,name" & vbCrLf & "1,""a b""" & vbCrLf & "0.0,0.0" & vbCrLf & "1.0,1.5" & vbCrLf & "END" & vbCrLf &
                     "2,""""" & vbCrLf & "2.0,2.0" & vbCrLf & "3.0,3.0" & vbCrLf & "END" & vbCrLf & "END" & vbCrLf, File.ReadAllText(P("lines.txt")).Replace(Environment.NewLine, vbCrLf))
        ' Read back as Polyline with the last flag set, each line gains a closing vertex back to
        ' its start.
        Dim back As DatasetHandle = GenerateConverter.ReadGenerate(P("lines.txt"), P("back.shp"), "Polyline", False, False, True, True, Nothing)
        back.Dataset.Dispose()
        Assert.Equal("LINESTRING (0 0,1.0 1.5,0 0) 1 a b | LINESTRING (2 2,3 3,2 2) 2 ", Rows("back.shp"))
        ' Writing again to the existing file returns False.
        Assert.False(GenerateConverter.WriteGenerate(h, P("lines.txt"), StringDecoder.GetString(35417), True, False, 1))
    End Sub

    <Fact>
    Public Sub KmlFoldersBecomeDatasetsSplitByGeometryType()
        File.WriteAllText(P("in.kml"), "<kml xmlns=""http://www.opengis.net/kml/2.2""><Document>" &
            "<Folder><name>Roads</name><Placemark><name>r1</name><LineString><coordinates>0,0 1,1</coordinates></LineString></Placemark></Folder>" &
            "<Folder><name>Sites</name><Placemark><name>s1</name><Point><coordinates>5,5</coordinates></Point></Placemark>" &
            "<Placemark><name>s2</name><Polygon><outerBoundaryIs><LinearRing><coordinates>0,0 0,1 1,1 0,0</coordinates></LinearRing></outerBoundaryIs></Polygon></Placemark></Folder>" &
            "</Document></kml>")
        Directory.CreateDirectory(P("ws"))
        Assert.True(XmlCache.ImportKml(P("in.kml"), P("ws")))
        ' Roads holds one geometry type and keeps the plain folder name, while Sites mixes point
        ' and polygon and is split into suffixed files.
        Assert.Equal("r1", ReadLayer(P("ws/Roads.shp")).Single()("Name"))
        Assert.Equal("s1", ReadLayer(P("ws/Sites_point.shp")).Single()("Name"))
        Assert.Equal("s2", ReadLayer(P("ws/Sites_polygon.shp")).Single()("Name"))
        ' A second import into the same workspace returns False once its outputs exist.
        Assert.False(XmlCache.ImportKml(P("in.kml"), P("ws")))
    End Sub

    <Fact>
    Public Sub GetLastErrorGivesTheFailureTheEntryLogged()
        ' Port 1 on the loopback address has nothing listening, so the import fails and the entry
        ' point returns 1.
        Assert.Equal(1, New CYVOVOOutRun(False).ImportMultipleRESTLayers("http://127.0.0.1:1/x", "a", P("ws")))
        ' GetLastError, given that return code as text, returns the message the entry point
        ' logged, which starts with this fixed prefix.
        Assert.StartsWith("36796" & "55866  " & "61112", CYVOVOOutRun.GetLastError("1"))
        ' Code 0 has no logged message and yields the empty string.
        Assert.Equal("", CYVOVOOutRun.GetLastError("0"))
    End Sub

End Class
