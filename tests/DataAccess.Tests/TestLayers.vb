Imports System.IO
Imports AlneRix
Imports DataAccess
Imports OSGeo.OGR
Imports Xunit

''' <summary>
''' Small layers for the engine's tests, written and read back through the engine's own dataset
''' helpers, and a folder per test that also holds the engine's settings, log and history.
''' </summary>
Public Module TestLayers

    ''' <summary>A new empty folder; the engine's settings, log and history go there too.</summary>
    Public Function NewFolder() As String
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "DataAccess.Tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        ' XDG_DATA_HOME is LocalApplicationData under Mono, where the engine keeps its settings.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(sDir, "settings"))
        Call New CYVOVOOutRun(False).SetTempFolder(sDir)
        Return sDir
    End Function

    ''' <summary>The engine's log written in the folder.</summary>
    Public Function ReadLog(ByVal sDir As String) As String
        Return File.ReadAllText(Path.Combine(sDir, "VelriVan.log"))
    End Function

    ''' <summary>
    ''' Writes a layer (sPath may be "x.gpkg\layer") with one feature per item: "WKT" or
    ''' "WKT|name=value|name=value". Fields come from the first item: Integer, Real or String by
    ''' the look of the value. SRS: none, or an EPSG code.
    ''' </summary>
    Public Function WriteLayer(ByVal sPath As String, ByVal eType As wkbGeometryType, ByVal iEpsg As Integer, ByVal ParamArray items() As String) As String
        Dim oSrs As OSGeo.OSR.SpatialReference = Nothing
        If iEpsg > 0 Then
            oSrs = New OSGeo.OSR.SpatialReference("")
            oSrs.ImportFromEPSG(iEpsg)
        End If
        Dim h As DatasetHandle = DatasetHandle.CreateOutput(sPath, eType, oSrs)
        If items.Length > 0 Then
            For Each sPair As String In items(0).Split("|"c).Skip(1)
                Dim kv() As String = sPair.Split("="c)
                Dim eField As FieldType = FieldType.OFTString
                If Integer.TryParse(kv(1), Nothing) Then
                    eField = FieldType.OFTInteger
                ElseIf Double.TryParse(kv(1), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Nothing) Then
                    eField = FieldType.OFTReal
                End If
                h.ActiveLayer.CreateField(New FieldDefn(kv(0), eField), 1)
            Next
        End If
        For Each sItem As String In items
            Dim parts() As String = sItem.Split("|"c)
            Using f As New Feature(h.ActiveLayer.GetLayerDefn())
                f.SetGeometry(Geometry.CreateFromWkt(parts(0)))
                For Each sPair As String In parts.Skip(1)
                    Dim kv() As String = sPair.Split("="c)
                    f.SetField(kv(0), kv(1))
                Next
                h.ActiveLayer.CreateFeature(f)
            End Using
        Next
        h.ActiveLayer.Dispose()
        h.Dataset.Dispose()
        Return sPath
    End Function

    ''' <summary>
    ''' The features a worker wrote: its handle closed as the entry points close it (layer, then
    ''' dataset), then read back.
    ''' </summary>
    Friend Function Written(ByVal h As DatasetHandle) As List(Of Dictionary(Of String, String))
        Assert.NotNull(h)
        h.ActiveLayer.Dispose()
        h.Dataset.Dispose()
        Return ReadLayer(h.OutputName)
    End Function

    ''' <summary>
    ''' The features of a layer in reading order: each a dictionary of its field values as text,
    ''' with the geometry's ISO WKT under the key "".
    ''' </summary>
    Public Function ReadLayer(ByVal sPath As String) As List(Of Dictionary(Of String, String))
        Dim rows As New List(Of Dictionary(Of String, String))
        Dim h As DatasetHandle = DatasetHandle.OpenDataset(sPath, "")
        If h Is Nothing Then Throw New IOException("cannot open " & sPath)
        Dim oDefn As FeatureDefn = h.ActiveLayer.GetLayerDefn()
        h.ActiveLayer.ResetReading()
        Dim f As Feature = h.ActiveLayer.GetNextFeature()
        While f IsNot Nothing
            Dim row As New Dictionary(Of String, String)
            For i As Integer = 0 To oDefn.GetFieldCount() - 1
                row(oDefn.GetFieldDefn(i).GetName()) = f.GetFieldAsString(i)
            Next
            Dim sWkt As String = ""
            If f.GetGeometryRef() IsNot Nothing Then f.GetGeometryRef().ExportToIsoWkt(sWkt)
            row("") = sWkt
            rows.Add(row)
            f.Dispose()
            f = h.ActiveLayer.GetNextFeature()
        End While
        h.Dataset.Dispose()
        Return rows
    End Function

    ''' <summary>The geometry of a row ReadLayer read.</summary>
    Friend Function Geom(ByVal row As Dictionary(Of String, String)) As Geometry
        Return Geometry.CreateFromWkt(row(""))
    End Function

    ''' <summary>"field field ..." of each row (see Cell).</summary>
    Friend Function Rows(ByVal rs As List(Of Dictionary(Of String, String)), ByVal ParamArray fields() As String) As String()
        Return rs.Select(Function(r) String.Join(" ", fields.Select(Function(f) Cell(r, f)))).ToArray()
    End Function

    ''' <summary>A field's value as a number, "" the geometry's WKT; "minx"/"maxx"/"miny"/"maxy"/"area" the geometry's extent and area.</summary>
    Friend Function Cell(ByVal r As Dictionary(Of String, String), ByVal f As String) As String
        If r.ContainsKey(f) Then Return If(f = "", r(f), Val(r(f)).ToString(Globalization.CultureInfo.InvariantCulture))
        Dim g As Geometry = Geom(r)
        Dim e As New OSGeo.OGR.Envelope()
        g.GetEnvelope(e)
        Dim v As Double = If(f = "minx", e.MinX, If(f = "maxx", e.MaxX, If(f = "miny", e.MinY, If(f = "maxy", e.MaxY, g.Area()))))
        Return Math.Round(v, 2).ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

End Module

''' <summary>A test class with a folder of its own (NewFolder), and its layers and networks written there.</summary>
Public MustInherit Class FolderTests
    Protected ReadOnly _dir As String = NewFolder()

    ''' <summary>A file in the folder.</summary>
    Protected Function P(ByVal sName As String) As String
        Return Path.Combine(_dir, sName)
    End Function

    ''' <summary>A layer written in the folder as WriteLayer writes it, opened as the entry points open their inputs.</summary>
    Private Protected Function Layer(ByVal sName As String, ByVal eType As wkbGeometryType, ByVal iEpsg As Integer, ByVal ParamArray items() As String) As DatasetHandle
        Return DatasetHandle.OpenDataset(WriteLayer(P(sName), eType, iEpsg, items), "")
    End Function

    ''' <summary>A layer without an SRS.</summary>
    Private Protected Function Layer(ByVal sName As String, ByVal eType As wkbGeometryType, ByVal ParamArray items() As String) As DatasetHandle
        Return Layer(sName, eType, 0, items)
    End Function

    Private Protected Function Points(ByVal sName As String, ByVal ParamArray items() As String) As DatasetHandle
        Return Layer(sName, wkbGeometryType.wkbPoint, items)
    End Function

    Private Protected Function Poly(ByVal sName As String, ByVal ParamArray items() As String) As DatasetHandle
        Return Layer(sName, wkbGeometryType.wkbPolygon, items)
    End Function

    ''' <summary>
    ''' A road network of links "x y,x y" (two-way; ">x y,x y" one way), each costing its length, written
    ''' to a network file in the folder and read back as the entry points read it.
    ''' </summary>
    Protected Function Net(ByVal ParamArray links() As String) As GalneVio.Network
        Return Net(GalneVio.NetworkType.Road, links)
    End Function

    ''' <summary>Net of the given type; on a stream network every link runs one way, downstream.</summary>
    Protected Function Net(ByVal eType As GalneVio.NetworkType, ByVal ParamArray links() As String) As GalneVio.Network
        Dim n As New GalneVio.Network(New GalneVio.NetworkParams With {.NetworkType = eType})
        For i As Integer = 0 To links.Length - 1
            Dim pts() As GalneVio.PointD = links(i).TrimStart(">"c).Split(","c).Select(Function(s) New GalneVio.PointD(Val(s.Split(" "c)(0)), Val(s.Split(" "c)(1)))).ToArray()
            Dim pl As New GalneVio.Polyline(pts, i)
            n.AddEdge(n.AddVertex(New GalneVio.NetworkVertex(pts(0))), n.AddVertex(New GalneVio.NetworkVertex(pts(pts.Length - 1))), pl.GetLength(),
                      eType = GalneVio.NetworkType.Road AndAlso Not links(i).StartsWith(">"), pl)
        Next
        Dim sFile As String = P(Path.GetRandomFileName() & ".net")
        GalneVio.NetworkStore.WriteNetwork(n, sFile)
        Return GalneVio.NetworkStore.ReadNetwork(sFile)
    End Function

End Class
