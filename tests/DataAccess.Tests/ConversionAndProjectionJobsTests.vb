Imports System.Globalization
Imports System.IO
Imports System.IO.Compression
Imports System.Xml.Linq
Imports DataAccess
Imports OSGeo.OGR
Imports Xunit

''' <summary>
''' Workers of CYVOVOOutRun.9.vb, called as their entry points call them behind the
''' licence gate: KML export, MapInfo and DXF import, shapefile to zip, new file geodatabase,
''' select and export, project, buffer, move.
''' </summary>
Public Class ConversionAndProjectionJobsTests
    Inherits FolderTests

    Private Shared Function Num(ByVal s As String) As Double
        ' Parses with the invariant culture, so numbers read back as text compare the same under
        ' any machine locale.
        Return Double.Parse(s, CultureInfo.InvariantCulture)
    End Function

    <Fact>
    Public Sub KmlExportWritesStyledLabelledPlacemarksInLonLatAtTheFixedHeight()
        ' The EPSG:3857 vertex (1113194.9 6446275.8) is lon 10, lat 50 in degrees, which is what
        ' the KML checks below read back.
        Dim dsIn As DatasetHandle = Layer("parks.shp", wkbGeometryType.wkbPolygon, 3857,
            "POLYGON ((1113194.9 6446275.8,1113294.9 6446275.8,1113294.9 6446375.8,1113194.9 6446275.8))|name=Park")
        ' The options as ExportToGoogle stores them: fixed Z 12.5, extrude, labels from "name".
        Dim sFill As String = NativeMethods.ToKmlColor(NativeMethods.ColorFromName("Blue"), 40)
        ' Several asserted values appear here. 12.5 comes back as each vertex's Z, Absolute as the
        ' altitudeMode absolute, sFill as the PolyStyle colour and CStr(2.5) as the LineStyle
        ' width.
        Dim lInfo As New XmlCache.LayerInfo With {._layerName = "desc", ._layerPath = "parks", ._layerFormat = DatasetKind.GetDatasetType(dsIn),
            ._layerType = dsIn, ._geometryType = "name", ._dimension = 40, ._extent = StringDecoder.Decode(9739), ._encoding = (12.5).ToString(),
            ._sourceName = "Meters", ._targetName = "Absolute", ._isEditable = True, ._isIndexed = True, ._comment = "Info", ._tolerance = 1.0,
            ._attributes = New Dictionary(Of String, String) From {{StringDecoder.Decode(38316), StringDecoder.Decode(38359)},
                {StringDecoder.Decode(38359), sFill & StringDecoder.Decode(19477) & "ff808080" & StringDecoder.Decode(19477) & CStr(2.5)}}}
        Assert.True(XmlCache.WriteKml(dsIn, P("parks.kml"), lInfo, 4))

        ' Read back through OGR, the placemark label is the Name field and the geometry is the WKT
        ' under the empty key.
        Dim rows = ReadLayer(P("parks.kml"))
        Assert.Equal("Park", rows.Single()("Name"))
        ' GetGeometryRef(0) is the polygon's outer ring, and its first vertex must come back as
        ' (10, 50, 12.5) after reprojection.
        Dim g As Geometry = Geometry.CreateFromWkt(rows(0)(""))
        Assert.Equal(10.0, g.GetGeometryRef(0).GetX(0), 4)
        Assert.Equal(50.0, g.GetGeometryRef(0).GetY(0), 4)
        Assert.Equal(12.5, g.GetGeometryRef(0).GetZ(0), 6)
        Dim k As XNamespace = "http://www.opengis.net/kml/2.2"
        Dim doc As XDocument = XDocument.Load(P("parks.kml"))
        ' A single style is expected: PolyStyle holds the fill exactly as ToKmlColor built it, and
        ' LineStyle holds the width text 2.5.
        Assert.Equal(sFill, doc.Descendants(k + "PolyStyle").Single().Element(k + "color").Value)
        Assert.Equal("2.5", doc.Descendants(k + "LineStyle").Single().Element(k + "width").Value)
        Assert.Equal("absolute", doc.Descendants(k + "altitudeMode").Single().Value)
        Assert.Equal("1", doc.Descendants(k + "extrude").Single().Value)
        ' KML coordinates are lon,lat,alt tuples separated by spaces, and the first tuple must
        ' carry the fixed height.
        Assert.Equal("10,50,12.5", doc.Descendants(k + "coordinates").First().Value.Split(" "c)(0))
    End Sub

    ''' <summary>
    ''' Grey with a second argument of 0 must give ff808080, the same text the test above writes
    ''' directly into the line style.
    ''' </summary>
    <Fact>
    Public Sub KmlExportsDefaultLineColourGreyIsGrey()
        ' ExportToGoogle's default sLineColor, as it turns it into the KML line colour.
        Assert.Equal("ff808080", NativeMethods.ToKmlColor(NativeMethods.ColorFromName("Grey"), 0))
    End Sub

    <Fact>
    Public Sub MapInfoImportCopiesOneKindToTheOutputAndSplitsMixedKinds()
        Dim dsIn As DatasetHandle = Layer("parcels.tab", wkbGeometryType.wkbUnknown, 4326,
            "POLYGON ((0 0,1 0,1 1,0 0))|name=a|v=1", "POLYGON ((5 5,6 5,6 6,5 5))|name=b|v=2")
        ' A MapInfo table with one geometry kind is copied to the named output, keeping both
        ' attribute fields in feature order.
        Assert.True(FormatConverter.ConvertMapInfo(dsIn, P("parcels.shp")))
        Assert.Equal({"a 1", "b 2"}, ReadLayer(P("parcels.shp")).Select(Function(r) r("name") & " " & r("v")))

        ' With points and lines mixed, the GeoPackage gets one layer per kind, named after the
        ' input plus _point or _line. A lone line is stored as a MULTILINESTRING.
        Dim dsMixed As DatasetHandle = Layer("mixed.tab", wkbGeometryType.wkbUnknown, 4326, "POINT (1 2)|name=p", "LINESTRING (0 0,1 1)|name=l")
        Assert.True(FormatConverter.ConvertMapInfo(dsMixed, P("mixed.gpkg")))
        Assert.Equal("p", ReadLayer(P("mixed.gpkg/mixed_point")).Single()("name"))
        Assert.Equal("MULTILINESTRING ((0 0,1 1))", ReadLayer(P("mixed.gpkg/mixed_line")).Single()(""))
    End Sub

    <Fact>
    Public Sub DxfImportWritesEachGeometryKindAsAGeodatabaseFeatureClass()
        WriteLayer(P("plan.dxf"), wkbGeometryType.wkbUnknown, 0, "POINT (1 2)", "LINESTRING (0 0,5 5)", "POLYGON ((0 0,4 0,4 4,0 0))")
        ' The part after the backslash names the layers in the new geodatabase: plan_point,
        ' plan_line and plan_polygon. The triangle (0 0,4 0,4 4) has area 8, and a missing DXF
        ' returns False.
        Assert.True(FormatConverter.ConvertDxf(P("plan.dxf"), P("cad.gdb\plan")))
        Assert.Equal("POINT (1 2)", ReadLayer(P("cad.gdb/plan_point")).Single()(""))
        Assert.Equal("MULTILINESTRING ((0 0,5 5))", ReadLayer(P("cad.gdb/plan_line")).Single()(""))
        Assert.Equal(8.0, Geometry.CreateFromWkt(ReadLayer(P("cad.gdb/plan_polygon")).Single()("")).Area(), 6)
        Assert.False(FormatConverter.ConvertDxf(P("none.dxf"), P("none.gpkg")))
    End Sub

    <Fact>
    Public Sub ZipHoldsTheShapefilesComponentFilesOnly()
        WriteLayer(P("roads.shp"), wkbGeometryType.wkbLineString, 4326, "LINESTRING (0 0,1 1)|name=a")
        ' The empty roads2.dbf shares the prefix roads but is not a component of roads.shp, so it
        ' must stay out of the archive. roads.prj exists because the layer was written with EPSG
        ' 4326.
        File.WriteAllText(P("roads2.dbf"), "")
        Assert.True(StateCopyModule.ZipShapefile(P("roads.shp"), P("roads.zip"), "", ""))
        Using zip As ZipArchive = ZipFile.OpenRead(P("roads.zip"))
            Dim names = zip.Entries.Select(Function(e) e.FullName).ToList()
            Assert.All({"roads.shp", "roads.shx", "roads.dbf", "roads.prj"}, Sub(n) Assert.Contains(n, names))
            Assert.DoesNotContain("roads2.dbf", names)
        End Using
    End Sub

    <Fact>
    Public Sub NewFileGeodatabaseIsMadeOnceUnderTheNameBeforeDotGdb()
        ' The name is cut before .gdb, so base.gdb.old creates base.gdb. Asking again for base
        ' returns False because that geodatabase already exists.
        Assert.True(StateCopyModule.CreateFileGdb(_dir, "base.gdb.old"))
        Using ds As DataSource = Ogr.Open(P("base.gdb"), 0)
            Assert.Equal("OpenFileGDB", ds.GetDriver().GetName())
        End Using
        Assert.False(StateCopyModule.CreateFileGdb(_dir, "base"))
    End Sub

    <Fact>
    Public Sub SelectAndExportCopiesMatchingFeaturesAndABadClauseWritesNothing()
        Dim dsIn As DatasetHandle = Layer("pts.shp", wkbGeometryType.wkbPoint, 0, "POINT (0 0)|v=1", "POINT (1 1)|v=2", "POINT (2 2)|v=3")
        ' Only features with v >= 2 are copied. A malformed clause throws and leaves no output
        ' file behind.
        Dim rows = Written(StateCopyModule.SelectFeatures(dsIn, P("sel.shp"), "v >= 2", "", "", False))
        Assert.Equal({"2", "3"}, rows.Select(Function(r) r("v")))
        Assert.ThrowsAny(Of Exception)(Function() StateCopyModule.SelectFeatures(dsIn, P("bad.shp"), "nofield > ", "", "", False))
        Assert.False(File.Exists(P("bad.shp")))
    End Sub

    <Fact>
    Public Sub ProjectUsesTheReferenceSystemAndNeedsBothSystems()
        Dim dsIn As DatasetHandle = Layer("geo.shp", wkbGeometryType.wkbPoint, 4326, "POINT (10 50)|v=1")
        Dim dsRef As DatasetHandle = Layer("merc.shp", wkbGeometryType.wkbPoint, 3857, "POINT (0 0)")
        ' Points move from EPSG 4326 to the reference layer's 3857, so (10 50) becomes about
        ' (1113194.9, 6446275.8) to one decimal, with attributes kept. An input with no reference
        ' system returns Nothing.
        Dim rows = Written(StateCopyModule.ProjectDataset(dsIn, dsRef, P("proj.shp"), "", ""))
        Dim g As Geometry = Geometry.CreateFromWkt(rows.Single()(""))
        Assert.Equal(1113194.9, g.GetX(0), 1)
        Assert.Equal(6446275.8, g.GetY(0), 1)
        Assert.Equal("1", rows(0)("v"))
        Dim dsBare As DatasetHandle = Layer("bare.shp", wkbGeometryType.wkbPoint, 0, "POINT (0 0)")
        Assert.Null(StateCopyModule.ProjectDataset(dsBare, dsRef, P("proj2.shp"), "", ""))
    End Sub

    <Fact>
    Public Sub BufferByFixedDistanceKeepsEveryFeatureAndItsFields()
        Dim dsIn As DatasetHandle = Layer("wells.shp", wkbGeometryType.wkbPoint, 0, "POINT (0 0)|name=a", "POINT (10 0)|name=b")
        ' A 1-unit buffer around each point has area π, checked to two decimals, and each row
        ' keeps its source name in order.
        Dim rows = Written(StateCopyModule.BufferFeatures(dsIn, P("buf.shp"), 1.0, "", False, "", "", False))
        Assert.Equal({"a", "b"}, rows.Select(Function(r) r("name")))
        Assert.All(rows, Sub(r) Assert.Equal(Math.PI, Geometry.CreateFromWkt(r("")).Area(), 2))
    End Sub

    <Fact>
    Public Sub BufferDissolvesByTheWizardsFieldListWithItsStatisticsRules()
        Dim dsIn As DatasetHandle = Layer("sites.shp", wkbGeometryType.wkbPoint, 0,
            "POINT (0 0)|cls=a|v=2|r=1|n=first", "POINT (1 0)|cls=a|v=4|r=1|n=last", "POINT (20 0)|cls=b|v=6|r=2|n=only")
        ' As BufferWizard builds them: no distance, the distance field, fields and rules ending in 5274.
        Dim s5274 As String = StringDecoder.Decode(5274), s7802 As String = StringDecoder.Decode(7802)
        Dim sRules As String = "v" & s7802 & "MEAN" & s5274 & "cls" & s7802 & "COUNT" & s5274 & "n" & s7802 & StringDecoder.Decode(53688) & s5274
        ' Dissolving by cls with distances from r: class a averages v as (2 + 4)/2 = 3, counts 2
        ' rows and keeps the last n, last, while class b has one row. b's radius of 2 gives an
        ' area of 4π ≈ 12.57, checked to one decimal. A missing distance field returns Nothing.
        Dim rows = Written(StateCopyModule.BufferFeatures(dsIn, P("dis.shp"), 0, "r", True, "cls" & s5274, sRules, False))
        Assert.Equal({"a 3 2 last", "b 6 1 only"}, rows.Select(Function(r) r("cls") & " " & Num(r("MEAN_v")) & " " & r("COUNT_cls") & " " & r("LAST_n")))
        Assert.Equal(4 * Math.PI, Geometry.CreateFromWkt(rows(1)("")).Area(), 1)
        Assert.Null(StateCopyModule.BufferFeatures(dsIn, P("nofield.shp"), 0, "missing", False, "", "", False))
    End Sub

    <Fact>
    Public Sub BufferMultipartKeepsApartPiecesInOneFeatureOtherwiseOnePerPiece()
        Dim dsIn As DatasetHandle = Layer("two.shp", wkbGeometryType.wkbPoint, 0, "POINT (0 0)|v=1", "POINT (10 0)|v=2")
        ' Both points are dissolved. With multipart on, the two disjoint circles stay one feature
        ' with 2 parts; with it off, each piece becomes its own row.
        Dim multi = Written(StateCopyModule.BufferFeatures(dsIn, P("multi.gpkg"), 1.0, "", True, "", "", True))
        Assert.Equal(2, Geometry.CreateFromWkt(multi.Single()("")).GetGeometryCount())
        Dim parts = Written(StateCopyModule.BufferFeatures(dsIn, P("single.gpkg"), 1.0, "", True, "", "", False))
        Assert.Equal(2, parts.Count)
    End Sub

    <Fact>
    Public Sub MoveTranslatesEveryVertex()
        Dim dsIn As DatasetHandle = Layer("sq.gpkg", wkbGeometryType.wkbPolygon, 0, "POLYGON ((0 0,1 0,1 1,0 0))|v=7")
        ' Every vertex is shifted by (10, −5), and the attribute v is carried over.
        Dim rows = Written(StateCopyModule.MoveFeatures(dsIn, P("moved.gpkg"), StringDecoder.Decode(5281), 10, -5))
        Assert.Equal("POLYGON ((10 -5,11 -5,11 -4,10 -5))", rows.Single()(""))
        Assert.Equal("7", rows(0)("v"))
    End Sub

End Class
