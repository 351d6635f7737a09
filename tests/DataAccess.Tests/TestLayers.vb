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

    ''' <summary>Writes a layer as WriteLayer does (no SRS) and opens it as the entry points open their inputs.</summary>
    Friend Function OpenLayer(ByVal sPath As String, ByVal eType As wkbGeometryType, ByVal ParamArray items() As String) As DatasetHandle
        Return DatasetHandle.OpenDataset(WriteLayer(sPath, eType, 0, items), "")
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

    ''' <summary>
    ''' A network of links "x y,x y" (two-way; ">x y,x y" one way), each costing its length, written
    ''' to a network file in sDir and read back as the entry points read it.
    ''' </summary>
    Friend Function NetworkOf(ByVal sDir As String, ByVal ParamArray links() As String) As GalneVio.Network
        Dim n As New GalneVio.Network()
        For i As Integer = 0 To links.Length - 1
            Dim pts() As GalneVio.PointD = links(i).TrimStart(">"c).Split(","c).Select(Function(p) New GalneVio.PointD(Val(p.Split(" "c)(0)), Val(p.Split(" "c)(1)))).ToArray()
            Dim pl As New GalneVio.Polyline(pts, i)
            n.AddEdge(n.AddVertex(New GalneVio.NetworkVertex(pts(0))), n.AddVertex(New GalneVio.NetworkVertex(pts(pts.Length - 1))), pl.GetLength(), Not links(i).StartsWith(">"), pl)
        Next
        Dim sFile As String = Path.Combine(sDir, Path.GetRandomFileName() & ".net")
        GalneVio.NetworkStore.WriteNetwork(n, sFile)
        Return GalneVio.NetworkStore.ReadNetwork(sFile)
    End Function

End Module
