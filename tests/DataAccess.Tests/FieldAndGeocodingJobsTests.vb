Imports System.IO
Imports DataAccess
Imports OSGeo.OGR
Imports Xunit

''' <summary>
''' Workers of CYVOVOOutRun.12.vb, called as their entry points call them behind the
''' licence gate: order, redefine and delete fields, reverse geocoding, perpendiculars, point
''' intersection, thin points.
''' </summary>
Public Class FieldAndGeocodingJobsTests
    Inherits FolderTests

    ''' <summary>
    ''' Lists a row's field names without the empty-key entry, which in these rows holds the
    ''' geometry as WKT.
    ''' </summary>
    Private Shared Function Fields(ByVal row As Dictionary(Of String, String)) As String()
        Return row.Keys.Where(Function(k) k <> "").ToArray()
    End Function

    ''' <summary>The street layer and the entry's range-field dictionary for the four-field type.</summary>
    Private Function Streets() As DatasetHandle
        ' Two east-running streets, Main along y 0 and High along y 50. Each carries left (fl..tl)
        ' and right (fr..tr) house-number ranges; Main has odd 1..99 on the left and even 2..100
        ' on the right.
        Return Layer("streets.shp", wkbGeometryType.wkbLineString,
                     "LINESTRING (0 0,100 0)|name=Main|fl=1|tl=99|fr=2|tr=100", "LINESTRING (0 50,100 50)|name=High|fl=1|tl=9|fr=2|tr=10")
    End Function

    ''' <summary>
    ''' Builds a case-insensitive dictionary from alternating pairs: a code that is decoded to a
    ''' key, then its value. The pair list must have an even length, and a repeated decoded key
    ''' makes Add throw.
    ''' </summary>
    Private Shared Function Ranges(ByVal ParamArray pairs() As Object) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For i As Integer = 0 To pairs.Length - 1 Step 2
            d.Add(StringDecoder.Decode(CInt(pairs(i))), CStr(pairs(i + 1)))
        Next
        Return d
    End Function

    <Fact>
    Public Sub OrderFieldsWritesOnlyTheListedFieldsInListOrder()
        Dim h As DatasetHandle = Layer("in.shp", wkbGeometryType.wkbPoint, "POINT (1 2)|a=x|b=5|c=y")
        ' "nope" names no field, and the trailing separator leaves an empty entry; both drop out.
        ' "A" finds field a regardless of case.
        Dim rows = Written(FieldEditor.OrderFieldFeatureClass(h, P("o.shp"), UpdateRuleParser.ParseFieldList(h, "c;A;nope;", "0")))
        Assert.Equal({"c", "a"}, Fields(rows(0)))
        ' Field b is left out entirely, while the geometry is copied unchanged.
        Assert.Equal({"y", "x", "POINT (1 2)"}, {rows(0)("c"), rows(0)("a"), rows(0)("")})
    End Sub

    <Fact>
    Public Sub OrderAndDeleteFieldsFindFieldNamesHoldingAZero()
        Dim h As DatasetHandle = Layer("in.shp", wkbGeometryType.wkbPoint, "POINT (1 2)|F10=x|VAL=5|NAME=y")
        ' F10 contains the digit 0, the same character as the last argument, and must still be
        ' found whole and kept in its listed place.
        Dim rows = Written(FieldEditor.OrderFieldFeatureClass(h, P("o.shp"), UpdateRuleParser.ParseFieldList(h, "VAL;F10;NAME;", "0")))
        Assert.Equal({"VAL", "F10", "NAME"}, Fields(rows(0)))
        ' The leading ChrW(0) does not stop F10 from being matched and deleted.
        rows = Written(FieldEditor.DeleteFieldsFromFeatureClass(h, P("d.shp"), "Id", UpdateRuleParser.ParseFieldList(h, ChrW(0) & "F10", "0")))
        Assert.Equal({"VAL", "NAME"}, Fields(rows(0)))
        Assert.Equal({"F10"}, UpdateRuleParser.ParseFieldList(h, "F10", "0"))
    End Sub

    <Fact>
    Public Sub RedefineFieldsRenamesRetypesAndResizesAndMakesUnknownTypesText()
        Dim h As DatasetHandle = Layer("in.shp", wkbGeometryType.wkbPoint, "POINT (0 0)|name=Alexander|val=3.75|keep=7|same=s")
        ' These two decoded strings separate the values within one entry and the entries from one
        ' another.
        Dim s7802 As String = StringDecoder.Decode(7802), s5274 As String = StringDecoder.Decode(5274)
        ' Each entry starts with the old name, the new name and a type code. The fourth value is
        ' the width, which cuts name to 5 characters. keep has no new name and an unknown type,
        ' and ghost names no field of the layer.
        Dim sList As String = String.Join(s7802, {"name", "title", "59400", "5", "2"}) & s5274 &
                              String.Join(s7802, {"val", "amount", "59413", "8", "0"}) & s5274 &
                              String.Join(s7802, {"keep", "", "bogus", "6", "0"}) & s5274 &
                              String.Join(s7802, {"ghost", "x", "59413", "4", "0"}) & s5274
        Dim hOut As DatasetHandle = FieldEditor.RedefineFieldFeatureClass(h, P("o.shp"), "Id", sList)
        Dim oDefn As FeatureDefn = hOut.ActiveLayer.GetLayerDefn()
        ' The unknown type falls back to OFTString, and same, which is not listed, is copied as it
        ' was.
        Assert.Equal({"OFTString", "OFTInteger", "OFTString", "OFTString"},
                     Enumerable.Range(0, 4).Select(Function(i) oDefn.GetFieldDefn(i).GetFieldType().ToString()))
        Assert.Equal(5, oDefn.GetFieldDefn(0).GetWidth())
        Dim rows = Written(hOut)
        Assert.Equal({"title", "amount", "keep", "same"}, Fields(rows(0)))
        ' Alexander cut to width 5 gives Alexa, and 3.75 written as an integer gives 3.
        Assert.Equal({"Alexa", "3", "7", "s"}, {rows(0)("title"), rows(0)("amount"), rows(0)("keep"), rows(0)("same")})
    End Sub

    <Fact>
    Public Sub DeleteFieldsDropsTheListedOnesAndKeepsAnIdFieldWhenNoneIsLeft()
        Dim h As DatasetHandle = Layer("in.shp", wkbGeometryType.wkbPoint, "POINT (0 0)|a=1|b=x", "POINT (1 1)|a=2|b=y")
        ' "A" matches field a regardless of case.
        Dim rows = Written(FieldEditor.DeleteFieldsFromFeatureClass(h, P("one.shp"), "Id", UpdateRuleParser.ParseFieldList(h, "A", "0")))
        Assert.Equal({"b"}, Fields(rows(0)))
        Assert.Equal("y", rows(1)("b"))
        rows = Written(FieldEditor.DeleteFieldsFromFeatureClass(h, P("all.shp"), "Id", UpdateRuleParser.ParseFieldList(h, "a;b", "0")))
        ' With every field deleted, the Id field passed in is written instead, holding 0 and 1 for
        ' the two features.
        Assert.Equal({"Id"}, Fields(rows(0)))
        Assert.Equal({"0", "1"}, rows.Select(Function(r) r("Id")))
    End Sub

    <Fact>
    Public Sub ReverseGeocodingInterpolatesTheNumberOnTheSideOfTheNearestStreet()
        Dim pts As DatasetHandle = Layer("p.shp", wkbGeometryType.wkbPoint, "POINT (25 5)|id=1", "POINT (50 -3)|id=2", "POINT (60 46)|id=3", "POINT (500 500)|id=4")
        Dim ref As DatasetHandle = Streets()
        ' The search tolerance is 10. The list ";name" copies each matched street's name field,
        ' skipping its leading empty entry.
        Dim rows = Written(KeyValueSelectors.ReversedGeocoding(pts, ref, P("o.shp"), 10, "64323",
                       Ranges(34291, "fl", 34296, "tl", 34301, "fr", 34306, "tr"), UpdateRuleParser.ParseFieldList(ref, ";name", "0"), True))
        ' (25 5): left of Main a quarter along 1..99 odd; (50 -3): right, half along 2..100 even;
        ' (60 46): right of High (4 away, nearer than Main); (500 500): no street within 10.
        Assert.Equal({"25", "52", "6", ""}, rows.Select(Function(r) r("ADDR_NUM")))
        Assert.Equal({"L", "R", "R", ""}, rows.Select(Function(r) r("SIDE")))
        Assert.Equal({"Main", "Main", "High", ""}, rows.Select(Function(r) r("name")))
        ' NEAR_FID is the street's feature index. A point with no street in reach keeps its own id
        ' but gets empty street fields.
        Assert.Equal({"0", "0", "1", ""}, rows.Select(Function(r) r("NEAR_FID")))
        Assert.Equal({"1", "2", "3", "4"}, rows.Select(Function(r) r("id")))
    End Sub

    <Fact>
    Public Sub ReverseGeocodingTwoFieldTypeReadsTheLeftRangeOnBothSidesAndOtherTypesWriteNoNumber()
        Dim pts As DatasetHandle = Layer("p.shp", wkbGeometryType.wkbPoint, "POINT (50 -3)")
        Dim ref As DatasetHandle = Streets()
        Dim rows = Written(KeyValueSelectors.ReversedGeocoding(pts, ref, P("two.shp"), 10, "34267",
                       Ranges(34288, "fl", 6210, "tl"), New List(Of String), True))
        ' (50 -3) lies on the right of Main, yet its number 51 comes from the odd left range
        ' 1..99.
        Assert.Equal({"51", "R"}, {rows(0)("ADDR_NUM"), rows(0)("SIDE")})
        ' An empty range dictionary with another type code writes no ADDR_NUM field at all, yet
        ' the nearest street is still found.
        rows = Written(KeyValueSelectors.ReversedGeocoding(pts, ref, P("none.shp"), 10, "64490", Ranges(), New List(Of String), True))
        Assert.False(rows(0).ContainsKey("ADDR_NUM"))
        Assert.Equal("0", rows(0)("NEAR_FID"))
    End Sub

    <Fact>
    Public Sub ReverseGeocodingSearchesInTheReferenceSrsAndWritesThereWithoutKeepSourceSref()
        ' The points are in EPSG:4326 degrees and the street is in EPSG:3857 metres.
        Dim pts As DatasetHandle = Layer("ll.shp", wkbGeometryType.wkbPoint, 4326, "POINT (0.0094 0.00005)")
        Dim ref As DatasetHandle = Layer("m.shp", wkbGeometryType.wkbLineString, 3857, "LINESTRING (1000 0,1100 0)")
        ' With the last argument False, the output stays in the street layer's reference system.
        Dim rows = Written(KeyValueSelectors.ReversedGeocoding(pts, ref, P("o.shp"), 10, "64490", Ranges(), New List(Of String), False))
        ' 0.00005 degrees north is about 5.6 metres, which is inside the tolerance of 10 and on
        ' the left of the east-running line.
        Assert.Equal({"0", "L"}, {rows(0)("NEAR_FID"), rows(0)("SIDE")})
        ' 0.0094 degrees of longitude times about 111319.5 metres per degree at the Web Mercator
        ' equator gives 1046.4, so the written point is in metres.
        Assert.Equal(1046.4, Geometry.CreateFromWkt(rows(0)("")).GetX(0), 1)
    End Sub

    <Fact>
    Public Sub PerpendicularsRunFromLineEndsToTheFootOrTheNearestVertexOfTheNearestLine()
        Dim src As DatasetHandle = Layer("src.shp", wkbGeometryType.wkbLineString, "LINESTRING (3 2,3 8)|id=1", "LINESTRING (12 1,12 19)|id=2", "LINESTRING (5 0,5 -9)|id=3")
        Dim ref As DatasetHandle = Layer("ref.shp", wkbGeometryType.wkbLineString, "LINESTRING (0 0,10 0)", "LINESTRING (0 20,10 20)")
        ' The tolerance is 5. (3 2) lies 2 above y 0, so its foot is (3 0). (12 1) lies past the
        ' end of the first line, so it joins the vertex (10 0) about 2.24 away, and (12 19) joins
        ' (10 20) in the same way.
        Dim rows = Written(KeyValueSelectors.PerpendicularsToPolylines(src, ref, P("o.shp"), 5, True, "64554", "2640"))
        ' (3 8) is 8 from the nearest line, beyond the tolerance; (5 0) lies on a line already.
        Assert.Equal({"LINESTRING (3 2,3 0)", "LINESTRING (12 1,10 0)", "LINESTRING (12 19,10 20)"}, rows.Select(Function(r) r("")))
        ' The field named by the code string holds the index of the reference line that was
        ' reached.
        Assert.Equal({"0", "0", "1"}, rows.Select(Function(r) r("64554")))
        ' Each output line keeps the id of the source line it starts from.
        Assert.Equal({"1", "2", "2"}, rows.Select(Function(r) r("id")))
    End Sub

    <Fact>
    Public Sub PointIntersectionWritesWhereOutlinesMeetWithTheReferenceIdAndSourceFieldsOnRequest()
        Dim src As DatasetHandle = Layer("src.shp", wkbGeometryType.wkbPolygon, "POLYGON ((0 0,2 0,2 2,0 2,0 0))|name=sq")
        Dim ref As DatasetHandle = Layer("ref.shp", wkbGeometryType.wkbPolygon, "POLYGON ((1 1,3 1,3 3,1 3,1 1))", "POLYGON ((10 10,11 10,11 11,10 10))", "POLYGON ((-1 0.5,3 0.5,3 1.5,-1 0.5))")
        ' The field name PointIntersection() is cut to the 10 characters a shapefile field name
        ' can hold, giving PointInter, which holds the reference feature's index.
        Dim rows = Written(KeyValueSelectors.PointIntersection(src, ref, P("bare.shp"), False, "PointIntersection()", "2640"))
        ' The outlines of the first reference square and the source square cross at (2 1) and (1
        ' 2).
        Assert.Equal(2, rows.Where(Function(r) r("PointInter") = "0").Count())
        Assert.Contains(rows, Function(r) r("") = "POINT (2 1)")
        Assert.Contains(rows, Function(r) r("") = "POINT (1 2)")
        ' The thin third polygon crosses the square's sides x 0 and x 2 twice each: along y 0.5,
        ' and along its slanted edge at (0 0.75) and (2 1.25). That makes four points, while the
        ' second polygon never meets the square.
        Assert.Equal(4, rows.Where(Function(r) r("PointInter") = "2").Count())
        Assert.False(rows(0).ContainsKey("name"))
        Dim lines As DatasetHandle = Layer("lines.shp", wkbGeometryType.wkbLineString, "LINESTRING (1 -1,1 3)")
        ' With True the source fields come along. The vertical line crosses the square's outline
        ' at (1 0) and (1 2).
        rows = Written(KeyValueSelectors.PointIntersection(src, lines, P("attr.shp"), True, "PointIntersection()", "2640"))
        Assert.Equal({"POINT (1 0)", "POINT (1 2)"}, rows.Select(Function(r) r("")).OrderBy(Function(s) s))
        Assert.Equal({"sq", "sq"}, rows.Select(Function(r) r("name")))
    End Sub

    <Fact>
    Public Sub ThinPointsKeepsPointsFartherThanTheToleranceAndLinksTheOthersToTheirNearestKeptPoint()
        Dim h As DatasetHandle = Layer("p.shp", wkbGeometryType.wkbPoint, "POINT (0 0)|n=a", "POINT (1 0)|n=b", "POINT (5 0)|n=c", "POINT (6 0)|n=d", "POINT (4 0)|n=e")
        ' The tolerance is 1.5. In feature order, a (0) is kept and b (1) lies 1 from a. c (5)
        ' lies 5 from a and is kept, while d (6) and e (4) each lie 1 from c.
        Dim rows = Written(KeyValueSelectors.ThinPointFeatureClass(h, P("o.shp"), 1.5, P("links.shp"), StringDecoder.Decode(324), "64665", "64805"))
        Assert.Equal({"a", "c"}, rows.Select(Function(r) r("n")))
        ' Kept points carry their own feature index in the field named by the code string.
        Assert.Equal({"0", "2"}, rows.Select(Function(r) r("64665")))
        Dim links = ReadLayer(P("links.shp"))
        ' Each link runs from a dropped point to its nearest kept point and carries the dropped
        ' point's fields with the kept point's index.
        Assert.Equal({"LINESTRING (1 0,0 0)", "LINESTRING (6 0,5 0)", "LINESTRING (4 0,5 0)"}, links.Select(Function(r) r("")))
        Assert.Equal({"b", "d", "e"}, links.Select(Function(r) r("n")))
        Assert.Equal({"0", "2", "2"}, links.Select(Function(r) r("64665")))
    End Sub

End Class
