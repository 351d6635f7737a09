Imports OSGeo

''' <summary>
''' Issue 11: the closest point, connection, Thiessen, convex hull and attribute transfer wizards in
''' the program: their rows, the layer lists they offer, their checks, and Finish reaching the
''' engine, which answers as an unregistered install.
''' </summary>
Public Class Wizards11Tests
    Private Shared ReadOnly Dir As String = ProgramTests.Dir
    ' A GeoPackage with a point, a line and a polygon layer, each with a text field "name".
    Friend Shared ReadOnly Gpkg As String = MakeGpkg()
    Friend Shared ReadOnly Wells As String = Gpkg & "\wells"
    Friend Shared ReadOnly Roads As String = Gpkg & "\roads"
    Friend Shared ReadOnly Parcels As String = Gpkg & "\parcels"

    Private Shared Function MakeGpkg() As String
        IO.Directory.CreateDirectory(Dir)
        Dim path As String = IO.Path.Combine(Dir, "w11.gpkg")
        If IO.File.Exists(path) Then IO.File.Delete(path)
        OGR.Ogr.RegisterAll()
        Dim ds As OGR.DataSource = OGR.Ogr.GetDriverByName("GPKG").CreateDataSource(path, Nothing)
        For Each t In {Tuple.Create("wells", OGR.wkbGeometryType.wkbPoint, "POINT (1 1)"),
                       Tuple.Create("roads", OGR.wkbGeometryType.wkbLineString, "LINESTRING (0 0,10 0)"),
                       Tuple.Create("parcels", OGR.wkbGeometryType.wkbPolygon, "POLYGON ((0 0,4 0,4 4,0 0))")}
            Dim lyr As OGR.Layer = ds.CreateLayer(t.Item1, Nothing, t.Item2, Nothing)
            lyr.CreateField(New OGR.FieldDefn("name", OGR.FieldType.OFTString), 1)
            lyr.CreateField(New OGR.FieldDefn("code", OGR.FieldType.OFTInteger), 1)
            Dim f As New OGR.Feature(lyr.GetLayerDefn())
            f.SetField("name", t.Item1)
            f.SetGeometry(OGR.Geometry.CreateFromWkt(t.Item3))
            lyr.CreateFeature(f)
        Next
        ds.Dispose()
        Return path
    End Function

    Friend Shared Sub SetHostLayers()
        App.ResultStore.ri("Wells|0|FileGDB|Point|" & Wells & "*Roads|1|FileGDB|Polyline|" & Roads &
                           "*Parcels|2|FileGDB|Polygon|" & Parcels)
    End Sub

    ''' <summary>Clicks Finish and returns the text the wizard shows in ResultDialog (closed by a timer).</summary>
    Friend Shared Function Finish(ByVal finishButton As Button) As String
        Dim text As String = Nothing
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   Dim d = App.AppContext.MainForms.ResultDialog
                                   If d.Visible Then text = d.labRes.Text : d.Close()
                               End Sub
            t.Start()
            finishButton.PerformClick()
        End Using
        Return text
    End Function

    ''' <summary>Opens each named row of a band and returns the class names of the wizards shown.</summary>
    Friend Shared Function OpenRows(ByVal band As Func(Of App.MainForm, Button), ByVal rows As String()) As String()
        Using main As New App.MainForm()
            main.Show()
            band(main).PerformClick()
            Dim names = main.dgvWizards.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)).ToList()
            For Each row In rows
                main.dgvWizards.ClearSelection()
                main.dgvWizards.Rows(names.IndexOf(row)).Selected = True
                main.btnGo.PerformClick()
            Next
            Dim shown = main.OwnedForms.Select(Function(f) f.GetType().Name).OrderBy(Function(n) n).ToArray()
            For Each f In main.OwnedForms
                f.Close()
            Next
            Return shown
        End Using
    End Function

    <Fact>
    Public Sub RowsOpenTheirWizards()
        Assert.Equal({"BuildThiessenWizard", "ConnectToClosestPointsWizard", "ConnectUnstructuredPointsWizard", "ConvexHullWizard", "FindClosestPointsWizard"},
                     OpenRows(Function(m) m.bndPoints, {"Build Thiessen", "Connect To Closest Points", "Connect Unstructured Points", "Convex Hull", "Find Closest Points"}))
        Assert.Equal({"TransferAttributesPg2PlWizard", "TransferPolylineAttributesWizard"},
                     OpenRows(Function(m) m.bndFields, {"Transfer Attributes Pg2 Pl", "Transfer Polyline Attributes"}))
    End Sub

    <Fact>
    Public Sub AttributeTransfersTakeLinesAsTargetAndPolygonsAsSource()
        SetHostLayers()
        ' TransferAttributesPolygonsToPolylines(target lines, source polygons, ...) gets (cmbLay, cmbRefLay).
        Using w As New TransferAttributesPg2PlWizard()
            Assert.Equal({Roads}, w.cmbLay.Items.Cast(Of String)())
            Assert.Equal({Parcels}, w.cmbRefLay.Items.Cast(Of String)())
        End Using
        ' TransferPolylineAttributes(target, source, ...): the lines receive the attributes.
        Using w As New TransferPolylineAttributesWizard()
            Assert.Equal({Roads}, w.cmbLay.Items.Cast(Of String)())
            Assert.Equal({Parcels}, w.cmbRefLay.Items.Cast(Of String)())
        End Using
        Using w As New ConvexHullWizard()
            Assert.Equal({Wells, Roads, Parcels}, w.cmbLay.Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub PointConnectorsAskForInputOutputAndADistanceAboveZero()
        SetHostLayers()
        Using w As New ConnectUnstructuredPointsWizard()
            w.Show()
            Assert.Equal({Wells}, w.LayerCombo.Items.Cast(Of String)())
            w.LayerCombo.Text = IO.Path.Combine(Dir, "none.shp")
            Assert.Equal("Input layer cannot be used", w.labMessage.Text)
            w.LayerCombo.Text = " "
            Assert.Equal("Input layer not set", w.labMessage.Text)
            w.LayerCombo.Text = Wells
            Assert.Equal("Output layer not set", w.labMessage.Text)
            w.txtResult.Text = IO.Path.Combine(Dir, "chains11.shp")
            w.txtTolerance.Text = "0"
            Assert.Equal("Tolerance must be >0.", w.labMessage.Text)
            Assert.False(w.cmdFinish.Enabled)
            w.txtTolerance.Text = "2.5"
            Assert.True(w.cmdFinish.Enabled)
        End Using
        Using w As New FindClosestPointsWizard()
            w.Show()
            w.cmbLay.Text = Wells
            w.txtResult.Text = IO.Path.Combine(Dir, "closest11.shp")
            w.txtTolerance.Text = "-1"
            Assert.Equal("45845", w.labMessage.Text)
            w.txtTolerance.Text = "3"
            Assert.True(w.cmdFinish.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub LinkedTransferOptionsMustLinkBothWays()
        SetHostLayers()
        Using w As New TransferAttributesPg2PlWizard()
            w.Show()
            w.cmbLay.Text = Roads
            Assert.Equal({"name", "code"}, w.pFlexGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)))
            w.txtResult.Text = IO.Path.Combine(Dir, "pg2pl11.shp")
            w.cmbRefLay.Text = Parcels
            Assert.True(w.cmdFinish.Enabled)
            ' A linked option (52742) on "name" needs a link field, and the linked row must link back.
            w.pFlexGrid(1, 0).Value = "52742"
            w.txtResult.Text = IO.Path.Combine(Dir, "pg2pl11b.shp")
            Assert.Equal("52819name", w.labMessage.Text)
            w.pFlexGrid(2, 0).Value = "code"
            w.txtResult.Text = IO.Path.Combine(Dir, "pg2pl11.shp")
            Assert.Equal("52819name", w.labMessage.Text)
            w.pFlexGrid(1, 1).Value = "52742"
            w.pFlexGrid(2, 1).Value = "name"
            w.txtResult.Text = IO.Path.Combine(Dir, "pg2pl11b.shp")
            Assert.True(w.cmdFinish.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ConvexHullFinishReachesTheEngineWhichRefusesTheUnregisteredInstall()
        App.ResultStore.ResultPath = "earlier"
        Using w As New ConvexHullWizard()
            w.Show()
            w.cmbLay.Text = Parcels
            w.txtResult.Text = IO.Path.Combine(Dir, "hull11.shp")
            Assert.True(w.cmdFinish.Enabled)
            Assert.Equal("45502", Finish(w.cmdFinish))
            Assert.False(w.Visible)
        End Using
        Assert.Equal("", App.ResultStore.ResultPath)
        Assert.False(IO.File.Exists(IO.Path.Combine(Dir, "hull11.shp")))
    End Sub
End Class
