Imports System.IO
Imports DataAccess
Imports OSGeo.OGR
Imports Xunit

''' <summary>
''' Workers of CYVOVOOutRun.24.vb, called as their entry points call them behind the
''' licence gate: subdivide polygons, connect natural neighbours.
''' </summary>
Public Class SubdivideAndNaturalNeighborsJobsTests
    Inherits FolderTests

    Private Shared Function Strips(ByVal rows As List(Of Dictionary(Of String, String))) As String()
        Return rows.Select(Function(r)
                               Dim e As New OSGeo.OGR.Envelope()
                               Dim g As Geometry = Geometry.CreateFromWkt(r(""))
                               g.GetEnvelope(e)
                               Return String.Join(" ", r("name"), Math.Round(g.Area(), 4), Math.Round(e.MinX, 4), Math.Round(e.MaxX, 4), Math.Round(e.MinY, 4), Math.Round(e.MaxY, 4))
                           End Function).ToArray()
    End Function

    Private Const Triangle As String = "POLYGON ((0 0,10 0,0 4,0 0))|name=a|n=2"
    Private Const Tall As String = "POLYGON ((20 0,22 0,22 10,20 10,20 0))|name=b|n=1"

    <Fact>
    Public Sub SubdividePolygonsCutsEqualAreaStripsAcrossTheLongerSideAndCopiesTheListedFields()
        Dim dsIn As DatasetHandle = Layer("poly.shp", wkbGeometryType.wkbPolygon, Triangle, Tall)
        ' What the wizard sends: a fixed count, no field, the fields joined with a trailing comma.
        Dim rows = Written(PolygonTools.SubdividePolygons(dsIn, P("sub.shp"), "", 2, UpdateRuleParser.ParseFieldList(dsIn, "name,", "None")))
        Assert.Equal({"a 10 0 2.9289 0 4", "a 10 2.9289 10 0 2.8284", "b 10 20 22 0 5", "b 10 20 22 5 10"}, Strips(rows))
        Assert.False(rows(0).ContainsKey("n"))
    End Sub

    <Fact>
    Public Sub SubdividePolygonsTakesTheCountFromTheFieldAndRefusesAnUnknownFieldOrNoCount()
        Dim dsIn As DatasetHandle = Layer("poly.shp", wkbGeometryType.wkbPolygon, Triangle, Tall)
        Dim oFields As New List(Of String) From {"name"}
        ' Field mode: the wizard sends the count 0; a count of 1 keeps the polygon whole.
        Assert.Equal({"a 10 0 2.9289 0 4", "a 10 2.9289 10 0 2.8284", "b 20 20 22 0 10"},
                     Strips(Written(PolygonTools.SubdividePolygons(dsIn, P("f.shp"), "n", 0, oFields))))
        Assert.Null(PolygonTools.SubdividePolygons(dsIn, P("x.shp"), "nope", 2, oFields))
        Assert.Null(PolygonTools.SubdividePolygons(dsIn, P("y.shp"), "", 0, oFields))
    End Sub

    <Fact>
    Public Sub ConnectNaturalNeighborsJoinsPointsWhoseCellsShareAnEdgeButNotCornersOfAGrid()
        Dim items As New List(Of String)
        ' A grid of unit squares, turned and far from the origin, so that its corners round apart.
        For i As Integer = 0 To 8
            items.Add(String.Format(Globalization.CultureInfo.InvariantCulture, "POINT ({0} {1})|id={2}",
                                    512345.17 + (i Mod 3) * Math.Cos(0.3) - (i \ 3) * Math.Sin(0.3), 6512345.29 + (i Mod 3) * Math.Sin(0.3) + (i \ 3) * Math.Cos(0.3), i))
        Next
        Dim dsIn As DatasetHandle = Layer("grid.shp", wkbGeometryType.wkbPoint, items.ToArray())
        Dim rows = Written(AttributeTransferTool.VoronoiDiagramToLines(dsIn, P("nn.shp"), 0))
        ' The 12 sides of the grid's cells, none of their diagonals; each from the point read first.
        Assert.Equal(Enumerable.Repeat(1.0, 12), rows.Select(Function(r) Math.Round(Geometry.CreateFromWkt(r("")).Length(), 6)))
        Assert.Equal({"0", "0", "1"}, rows.Take(3).Select(Function(r) r("id")))
    End Sub

    <Fact>
    Public Sub ConnectNaturalNeighborsKeepsFarCommonEdgesSkipsRepeatedPlacesAndDropsLinksOverTheCutOff()
        ' B bulges 0.02 off the line A-C: the cells of A and C meet some 56 units away.
        Dim dsIn As DatasetHandle = Layer("p.shp", wkbGeometryType.wkbPoint, "POINT (0 0)|id=1", "POINT (1.5 0.02)|id=2", "POINT (3 0)|id=3", "POINT (3 0)|id=4")
        Assert.Equal({"1 LINESTRING (0 0,1.5 0.02)", "1 LINESTRING (0 0,3 0)", "2 LINESTRING (1.5 0.02,3 0)"},
                     Written(AttributeTransferTool.VoronoiDiagramToLines(dsIn, P("all.shp"), 0)).Select(Function(r) r("id") & " " & r("")))
        Assert.Equal({"1", "2"}, Written(AttributeTransferTool.VoronoiDiagramToLines(dsIn, P("cut.shp"), 2)).Select(Function(r) r("id")))
        dsIn = Layer("two.shp", wkbGeometryType.wkbPoint, "POINT (0 0)|id=1", "POINT (0 0)|id=2", "POINT (3 4)|id=3")
        Assert.Equal({"1 LINESTRING (0 0,3 4)"}, Written(AttributeTransferTool.VoronoiDiagramToLines(dsIn, P("two_nn.shp"), 5)).Select(Function(r) r("id") & " " & r("")))
    End Sub

End Class
