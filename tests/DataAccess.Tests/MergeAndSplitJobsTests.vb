Imports System.IO
Imports DataAccess
Imports OSGeo.OGR
Imports Xunit

''' <summary>
''' Workers of CYVOVOOutRun.6, called as their entry points call them behind the
''' licence gate: transfer attributes, merge, split by location and attributes, batch clip and
''' erase, symmetrical difference and advanced merge.
''' </summary>
Public Class MergeAndSplitJobsTests
    Inherits FolderTests

    ''' <summary>
    ''' SquareA and SquareB share the edge x 10. SquareMid spans x 5..15, half over each, so every
    ''' overlap below is 5 by 10 = 50.
    ''' </summary>
    Private Const SquareA As String = "POLYGON((0 0,10 0,10 10,0 10,0 0))"
    Private Const SquareB As String = "POLYGON((10 0,20 0,20 10,10 10,10 0))"
    Private Const SquareMid As String = "POLYGON((5 0,15 0,15 10,5 10,5 0))"

    ''' <summary>Closes a worker's output as its entry point does and reads it back.</summary>
    Private Shared Function Area(ByVal row As Dictionary(Of String, String)) As Double
        ' Area of the geometry stored as WKT under the empty key.
        Return Geometry.CreateFromWkt(row("")).Area()
    End Function

    ''' <summary>The clip square, and a.shp (name=a) half inside it.</summary>
    Private Function ClipSquareAndHalfInside() As DatasetHandle
        ' SquareMid against the clip square SquareA, so 50 of its 100 lies inside.
        Poly("a.shp", SquareMid & "|name=a")
        Return Poly("clip.shp", SquareA)
    End Function

    ''' <summary>"name area" of the single feature of a layer.</summary>
    Private Function NameAndArea(ByVal sName As String) As String
        ' Single throws unless the layer has exactly one feature.
        Dim row = ReadLayer(P(sName)).Single()
        Return row("name") & " " & CStr(Area(row))
    End Function

    <Fact>
    Public Sub TransferAttributesTakesTheMostOverlappingSourcePolygon()
        Dim src As DatasetHandle = Poly("src.shp", SquareA & "|landuse=forest|code=1", SquareB & "|landuse=field|code=2")
        Dim tgt As DatasetHandle = Poly("tgt.shp", "POLYGON((1 1,12 1,12 9,1 9,1 1))|name=t1", "POLYGON((30 0,40 0,40 9,30 0))|name=t2")
        ' LANDUSE is matched to the field landuse regardless of case, and code has no rule text
        ' after it.
        Dim dic As Dictionary(Of String, String) = UpdateRuleParser.ParseUpdateRules(src, "LANDUSE=ValueEqual;code;", ";")
        ' t1 (1..12 by 1..9) overlaps SquareA by 9 * 8 = 72 and SquareB by 2 * 8 = 16, so it takes
        ' forest and 1. t2 touches no source and gets empty values.
        Dim rows = Written(DuplicateRemovalTool.CTransferAttributes(src, tgt, P("out.shp"), dic, True))
        Assert.Equal(2, rows.Count)
        Assert.Equal({"t1", "forest", "1"}, {rows(0)("name"), rows(0)("landuse"), rows(0)("code")})
        Assert.Equal({"t2", "", ""}, {rows(1)("name"), rows(1)("landuse"), rows(1)("code")})
    End Sub

    <Fact>
    Public Sub TransferRulesCopyKeepOrFillValues()
        Dim src As DatasetHandle = Poly("src.shp", SquareA & "|landuse=forest", SquareB & "|landuse=")
        ' The targets are an empty-landuse triangle and an old-landuse triangle inside SquareA,
        ' and an old-landuse triangle inside SquareB, whose source value is empty.
        Dim tgt As DatasetHandle = Poly("tgt.shp", "POLYGON((1 1,9 1,9 9,1 1))|landuse=", "POLYGON((1 1,9 9,1 9,1 1))|landuse=old", "POLYGON((11 1,19 1,19 9,11 1))|landuse=old")
        ' ValueEqual copies the source value even when it is empty. NullNot copies only a
        ' non-empty source value, so the third target keeps old. NullEqual fills only empty
        ' targets, so the second keeps old as well.
        For Each kv In {({"ValueEqual", "forest forest "}), ({"NullNot", "forest forest old"}), ({"NullEqual", "forest old old"})}
            Dim dic As New Dictionary(Of String, String) From {{"landuse", kv(0)}}
            Dim rows = Written(DuplicateRemovalTool.CTransferAttributes(src, tgt, P(kv(0) & ".shp"), dic, True))
            Assert.Equal(kv(1), String.Join(" ", rows.Select(Function(r) r("landuse"))))
        Next
    End Sub

    <Fact>
    Public Sub MergeMultiAppendsEveryListedDatasetIntoTheBaseSchema()
        Dim base As DatasetHandle = Poly("base.shp", SquareA & "|name=a")
        Poly("m1.shp", SquareB & "|name=b|extra=5")
        Poly("m2.shp", SquareMid & "|name=c")
        ' The trailing separator adds no third dataset to the merge.
        Dim names = UpdateRuleParser.SplitList(P("m1.shp") & ";" & P("m2.shp") & ";", ";")
        Dim rows = Written(DuplicateRemovalTool.CMergeMulti(base, names, P("out.shp"), "", vbNewLine & "---" & vbNewLine))
        Assert.Equal({"a", "b", "c"}, rows.Select(Function(r) r("name")))
        ' Merged features take the base layer's fields, so m1's extra field is not written.
        Assert.False(rows(1).ContainsKey("extra"))
    End Sub

    <Fact>
    Public Sub MergeMultiRefusesAMissingOrOtherKindOfDatasetBeforeWriting()
        Dim base As DatasetHandle = Poly("base.shp", SquareA & "|name=a")
        WriteLayer(P("lines.shp"), wkbGeometryType.wkbLineString, 0, "LINESTRING(0 0,1 1)")
        For Each sBad In {P("lines.shp"), P("missing.shp")}
            ' A line layer against a polygon base, or a file that does not exist, gives Nothing
            ' and creates no output.
            Assert.Null(DuplicateRemovalTool.CMergeMulti(base, New List(Of String) From {sBad}, P("out.shp"), "", ""))
            Assert.False(File.Exists(P("out.shp")))
        Next
    End Sub

    <Fact>
    Public Sub SplitByLocationCutsTheInputByEachZoneValue()
        Dim lines As DatasetHandle = Layer("lines.shp", wkbGeometryType.wkbLineString,
            "LINESTRING(0 5,20 5)|id=1", "LINESTRING(1 1,5 1)|id=2", "LINESTRING(30 1,35 1)|id=3")
        Dim zones As DatasetHandle = Poly("zones.shp", SquareA & "|zone=A", SquareB & "|zone=B")
        Directory.CreateDirectory(P("out"))
        ' Each output is named from the prefix and a zone value, giving p_A and p_B.
        Assert.True(DuplicateRemovalTool.CSplitByLocation(lines, zones, P("out"), "zone", "p_"))
        Dim rowsA = ReadLayer(P("out/p_A.shp"))
        Assert.Equal({"1", "2"}, rowsA.Select(Function(r) r("id")))
        Assert.Equal("LINESTRING (0 5,10 5)", rowsA(0)(""))
        Assert.Equal("LINESTRING (10 5,20 5)", ReadLayer(P("out/p_B.shp")).Single()(""))
    End Sub

    <Fact>
    Public Sub SplitsWriteNothingForAnUnknownFieldOrAnExistingOutput()
        Dim zones As DatasetHandle = Poly("zones.shp", SquareA & "|zone=A", SquareB & "|zone=B")
        Directory.CreateDirectory(P("out"))
        ' An unknown zone field makes both splits fail.
        Assert.False(DuplicateRemovalTool.CSplitByLocation(zones, zones, P("out"), "nofield", ""))
        Assert.False(DuplicateRemovalTool.CSplitByAttributes(zones, P("out"), "nofield", ""))
        Poly("out/B.shp", SquareB)
        ' With out/B.shp already present, both splits return False and neither writes A.shp, so
        ' every output name is checked before the first one is written.
        Assert.False(DuplicateRemovalTool.CSplitByAttributes(zones, P("out"), "zone", ""))
        Assert.False(DuplicateRemovalTool.CSplitByLocation(zones, zones, P("out"), "zone", ""))
        Assert.False(File.Exists(P("out/A.shp")))
    End Sub

    <Fact>
    Public Sub SplitByAttributesWritesALayerPerValueIntoTheGeodatabase()
        ' A layer inside a file geodatabase, where two features share the kind a/1.
        Dim pts As DatasetHandle = Layer("ws.gdb\pts", wkbGeometryType.wkbPoint,
            "POINT(1 1)|kind=a/1", "POINT(2 2)|kind=b", "POINT(3 3)|kind=a/1")
        Assert.True(DuplicateRemovalTool.CSplitByAttributes(pts, P("ws.gdb"), "kind", "k_"))
        pts.Dataset.Dispose()
        ' The slash in a/1 becomes an underscore in the layer name k_a_1, and both a/1 points go
        ' there.
        Assert.Equal({"POINT (1 1)", "POINT (3 3)"}, ReadLayer(P("ws.gdb\k_a_1")).Select(Function(r) r("")))
        Assert.Equal("b", ReadLayer(P("ws.gdb\k_b")).Single()("kind"))
    End Sub

    <Fact>
    Public Sub BatchClipCutsEveryListedDatasetToTheClipPolygons()
        Dim clip As DatasetHandle = ClipSquareAndHalfInside()
        WriteLayer(P("b.shp"), wkbGeometryType.wkbLineString, 0, "LINESTRING(-5 5,15 5)|name=b")
        Dim names = UpdateRuleParser.SplitList(P("a.shp") & ";" & P("b.shp"), ";")
        ' Output names join the output prefix, the dataset prefix and the input name, as in
        ' CLIP_x_a. True clips, while the erase test passes False.
        Assert.True(DuplicateRemovalTool.CBatchClip(clip, names, _dir, "x_", "CLIP_", True))
        Assert.Equal("a 50", NameAndArea("CLIP_x_a.shp"))
        ' The line from -5 to 15 at y 5 is cut to 0..10.
        Assert.Equal("LINESTRING (0 5,10 5)", ReadLayer(P("CLIP_x_b.shp")).Single()(""))
    End Sub

    <Fact>
    Public Sub BatchClipForcedMultiPartWritesThePointsInsideAndGoesOnToTheNextLayer()
        Dim clip As DatasetHandle = ClipSquareAndHalfInside()
        Points("pts.shp", "POINT(1 1)|name=in", "POINT(15 5)|name=out")
        Assert.True(DuplicateRemovalTool.CBatchClip(clip, New List(Of String) From {P("pts.shp"), P("a.shp")}, _dir, "", "CLIP_", True))
        ' Only the point inside the clip square is written, and the run still goes on to a.shp.
        Assert.Equal("in", ReadLayer(P("CLIP_pts.shp")).Single()("name"))
        Assert.Equal("a 50", NameAndArea("CLIP_a.shp"))
    End Sub

    <Fact>
    Public Sub BatchEraseKeepsWhatTheClipPolygonsDoNotCoverAndReportsAMissingInput()
        Dim clip As DatasetHandle = ClipSquareAndHalfInside()
        Dim names As New List(Of String) From {P("missing.shp"), P("a.shp")}
        ' The missing first name makes the result False, but a.shp is still erased: SquareMid
        ' minus SquareA leaves 10..15, area 50.
        Assert.False(DuplicateRemovalTool.CBatchClip(clip, names, _dir, "", "ERASE_", False))
        Assert.Equal("a 50", NameAndArea("ERASE_a.shp"))
        ' A second run does not overwrite its earlier output.
        Dim stamp As DateTime = File.GetLastWriteTimeUtc(P("ERASE_a.shp"))
        Assert.False(DuplicateRemovalTool.CBatchClip(clip, New List(Of String) From {P("a.shp")}, _dir, "", "ERASE_", False))
        Assert.Equal(stamp, File.GetLastWriteTimeUtc(P("ERASE_a.shp")))
    End Sub

    <Fact>
    Public Sub SymmetricalDifferenceKeepsWhatOnlyOneInputCovers()
        Dim pIn As DatasetHandle = Poly("in.shp", SquareA & "|name=a")
        Dim pMerge As DatasetHandle = Poly("merge.shp", SquareMid & "|kind=b")
        ' SquareA minus SquareMid leaves 0..5 with name a, and SquareMid minus SquareA leaves
        ' 10..15 with kind b; each has area 50.
        Dim rows = Written(DuplicateRemovalTool.CSymmetricalDifference(pIn, pMerge, P("out.gpkg\sd"), True, vbCrLf, "---" & vbCrLf, True))
        Assert.Equal({"a|", "|b"}, rows.Select(Function(r) r("name") & "|" & r("kind")))
        Assert.All(rows, Sub(r) Assert.Equal(50.0, Area(r)))
        Assert.StartsWith("MULTIPOLYGON", rows(0)(""))
        rows = Written(DuplicateRemovalTool.CSymmetricalDifference(pIn, pMerge, P("out.gpkg\sd2"), False, vbCrLf, "---" & vbCrLf, False))
        ' With both flags False, the merge layer's fields are left out and the geometry is written
        ' as a plain polygon.
        Assert.False(rows(0).ContainsKey("kind"))
        Assert.StartsWith("POLYGON", rows(0)(""))
    End Sub

    <Fact>
    Public Sub AdvancedMergeNewWritesTheSharedAreaAsAFeatureOfItsOwn()
        Dim pIn As DatasetHandle = Poly("in.shp", SquareA & "|name=a")
        Dim pMerge As DatasetHandle = Poly("merge.shp", SquareMid & "|kind=b")
        ' Priority 2 writes the shared 5..10 strip as a third feature carrying both names, so a
        ' alone, b alone and the strip each have area 50.
        Dim rows = Written(DuplicateRemovalTool.CAdvancedMerge(pIn, pMerge, P("out.shp"), 2, True, True))
        Assert.Equal({"|b 50", "a| 50", "a|b 50"}, rows.Select(Function(r) r("name") & "|" & r("kind") & " " & CStr(Area(r))).OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub AdvancedMergePrioritiesSettleTheSharedArea()
        Dim pIn As DatasetHandle = Poly("in.shp", SquareA & "|name=a")
        Dim pMerge As DatasetHandle = Poly("merge.shp", SquareMid & "|name=b")
        ' Priority -1 drops the shared strip from both layers. 0 leaves it with the input, so a
        ' keeps 100, and 1 leaves it with the merge layer, so b keeps 100.
        For Each kv In {({"-1", "a 50|b 50"}), ({"0", "a 100|b 50"}), ({"1", "a 50|b 100"})}
            Dim sOut As String = "out" & kv(0) & ".shp"
            Dim rows = Written(DuplicateRemovalTool.CAdvancedMerge(pIn, pMerge, P(sOut), CShort(kv(0)), False, False))
            Assert.Equal(kv(1), String.Join("|", rows.Select(Function(r) r("name") & " " & CStr(Area(r))).OrderBy(Function(s) s)))
        Next
        ' A priority of 5 is refused, giving Nothing and no file.
        Assert.Null(DuplicateRemovalTool.CAdvancedMerge(pIn, pMerge, P("out5.shp"), 5, False, False))
        Assert.False(File.Exists(P("out5.shp")))
    End Sub

End Class
