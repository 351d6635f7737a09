Imports System.IO
Imports AlneRix
Imports DataAccess
Imports OSGeo.OGR
Imports Xunit

' The engine keeps its settings, log and history in process-wide places, so the tests run one
' at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The engine's entry points as the wizards call them, and the shared dataset helpers the workers
''' use. Each test gets its own folder, which also holds the engine's settings, log and history.
''' </summary>
Public Class EngineTests
    Inherits FolderTests

    Private Function Log() As String
        Return ReadLog(_dir)
    End Function

    ''' <summary>
    ''' One 10 by 10 square polygon; the returned path serves as input and, in one test, as an
    ''' output name that already exists.
    ''' </summary>
    Private Function WriteSquare(ByVal sName As String) As String
        Return WriteLayer(P(sName), wkbGeometryType.wkbPolygon, 0, "POLYGON((0 0,10 0,10 10,0 10,0 0))")
    End Function

    <Fact>
    Public Sub WizardCallIsRefusedByTheLicenceAndWritesNothing()
        Dim sIn As String = WriteSquare("squares.shp")
        Dim sOut As String = P("squaresZ.shp")
        ' The licence gate stops this call. It returns 1, logs the licence error with the entry
        ' point's name, and leaves no output file.
        Dim ret As Integer = New CYVOVOOutRun(True, "23134").ShapeToShapeZ(sIn, sOut, "", False)
        Assert.Equal(1, ret)
        Assert.Contains("ERROR: Fixed license not found.  ShapeToShapeZ", Log())
        Assert.False(File.Exists(sOut))
    End Sub

    <Fact>
    Public Sub ExistingOutputIsRefusedBeforeTheTool()
        Dim sIn As String = WriteSquare("squares.shp")
        Dim sOut As String = WriteSquare("points.shp")
        ' The write time taken now lets a later assertion show that the refused call left the
        ' existing file untouched.
        Dim stamp As DateTime = File.GetLastWriteTimeUtc(sOut)
        Assert.Equal(1, New CYVOVOOutRun(True, "").PolygonsToPoints(sIn, sOut, "Centroids"))
        Assert.Contains("Invalid output dataset name.", Log())
        ' The absence of any licence message shows that the output-name check ran before the
        ' licence gate.
        Assert.DoesNotContain("Fixed license", Log())
        Assert.Equal(stamp, File.GetLastWriteTimeUtc(sOut))
    End Sub

    <Fact>
    Public Sub OpensShapefilesAndGeoPackageLayersAndAnswersExistence()
        Dim sShp As String = WriteSquare("squares.shp")
        Dim sGpkg As String = P("data.gpkg")
        ' A path of the form container\layer addresses one layer inside a GeoPackage. The same
        ' form is opened and tested for existence below.
        WriteSquare("data.gpkg\squares")

        Dim h As DatasetHandle = DatasetHandle.OpenDataset(sShp, "")
        ' Passing 1 forces the driver to count features even where counting is slow, so the single
        ' square gives 1.
        Assert.Equal(1L, h.ActiveLayer.GetFeatureCount(1))
        Assert.Equal("Polygon", DatasetKind.GetGeometryType(h))
        h.Dataset.Dispose()
        h = DatasetHandle.OpenDataset(sGpkg & "\squares", "")
        Assert.Equal("squares", h.ActiveLayer.GetName())
        ' The square spans x 0 to 10, so the extent is 10 wide.
        Assert.Equal(10.0, h.GetExtent().Width())
        h.Dataset.Dispose()

        ' A missing file and a missing layer in an existing GeoPackage both give Nothing rather
        ' than an exception.
        Assert.Null(DatasetHandle.OpenDataset(P("missing.shp"), ""))
        Assert.Null(DatasetHandle.OpenDataset(sGpkg & "\missing", ""))
        Assert.True(DatasetHandle.OutputExists(sShp))
        Assert.True(DatasetHandle.OutputExists(sGpkg & "\squares"))
        Assert.False(DatasetHandle.OutputExists(sGpkg & "\missing"))
        Assert.True(DatasetHandle.OutputExists(""))
    End Sub

    <Fact>
    Public Sub EntryPointsCloseTheirInputs()
        Dim sIn As String = WriteSquare("squares.shp")
        Dim sRef As String = WriteSquare("other.shp")
        Dim run As New CYVOVOOutRun(True, "")
        ' Return values are not checked here. The test only asks whether any of these calls leaves
        ' the input or reference files open.
        run.OrderFields(sIn, P("o12.shp"), "")
        run.PointIntersection(sIn, sRef, P("o12b.shp"))
        run.MultipointsToPolylines(sIn, P("o16.shp"))
        run.SubdividePolygons(sIn, P("o24.shp"), 2)
        run.TransferPolylineAttributes(sIn, sRef, P("o4.shp"), 1.0, "")
        run.AdvancedMerge(sIn, sRef, P("o6.shp"), "x")
        ' The files the engine process still holds open, as /proc lists them.
        Dim psi As New Diagnostics.ProcessStartInfo("ls", "-l /proc/" & Diagnostics.Process.GetCurrentProcess().Id & "/fd") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Dim sOpen As String
        ' ls -l prints the target of each link, so a file still held open shows up by its path.
        ' /proc exists only on Linux.
        Using ls As Diagnostics.Process = Diagnostics.Process.Start(psi)
            sOpen = ls.StandardOutput.ReadToEnd()
            ls.WaitForExit()
        End Using
        ' The name prefix ending in a dot matches every part of the shapefile (.shp, .shx, .dbf
        ' and the rest), not only the main file.
        Assert.DoesNotContain(P("squares."), sOpen)
        Assert.DoesNotContain(P("other."), sOpen)
    End Sub

    <Fact>
    Public Sub RunRecordsAreListedByTheResultsDialog()
        ' Two records are written, one marked successful and one failed. The second has a name
        ' containing a space.
        GeneralConstants.WriteTransactionLogEntry("ConvexHull", "in.shp", "out.shp", CStr(True), "", "")
        GeneralConstants.WriteTransactionLogEntry("Buffer Polygons", "a.gpkg\x", "b.shp", CStr(False), "", "c.shp")
        Dim sHistory As String = P("CYVOVO_History.xml")
        Using frm As New GarteMex.EtHistoryViewForm(sHistory)
            ' The form must hold exactly one TreeView, or Single() fails the test.
            Dim tree As TreeView = frm.Controls.OfType(Of TreeView)().Single()
            Assert.Equal(2, tree.Nodes.Count)
            ' The fifth child of the first record is its output line.
            Assert.Equal("Output: out.shp", tree.Nodes(0).Nodes(4).Text)
            ' A run name that is no XML name is stored encoded and shown as written.
            Assert.Equal("Buffer Polygons", tree.Nodes(1).Text)
        End Using
    End Sub

End Class
