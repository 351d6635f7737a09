Imports OSGeo

''' <summary>
''' The closest point, connection, Thiessen, convex hull and attribute transfer wizards in
''' the program: their rows, the layer lists they offer, their checks, and Finish reaching the
''' engine, which answers as an unregistered install.
''' </summary>
Public Class ProximityWizardsTests
    ' A GeoPackage with a point, a line and a polygon layer, each with a text field "name".
    Friend Shared ReadOnly Gpkg As String = MakeGpkg()
    ''' <summary>
    ''' The layer paths are container, backslash, layer name, built once the shared container
    ''' exists.
    ''' </summary>
    Friend Shared ReadOnly Wells As String = Gpkg & "\wells"
    Friend Shared ReadOnly Roads As String = Gpkg & "\roads"
    Friend Shared ReadOnly Parcels As String = Gpkg & "\parcels"

    ''' <summary>
    ''' Writes three layers into one GeoPackage in Dir with no reference system (code 0). The text
    ''' after the WKT fills name with the layer's own name, for example "wells", and leaves code
    ''' empty.
    ''' </summary>
    Private Shared Function MakeGpkg() As String
        For Each t In {Tuple.Create("wells", OGR.wkbGeometryType.wkbPoint, "POINT (1 1)"),
                       Tuple.Create("roads", OGR.wkbGeometryType.wkbLineString, "LINESTRING (0 0,10 0)"),
                       Tuple.Create("parcels", OGR.wkbGeometryType.wkbPolygon, "POLYGON ((0 0,4 0,4 4,0 0))")}
            AddLayer("w11.gpkg", t.Item1, t.Item2, 0, "name:String code:Integer", t.Item3 & "|" & t.Item1)
        Next
        Return IO.Path.Combine(Dir, "w11.gpkg")
    End Function

    ''' <summary>
    ''' The host layer list is shared state, and other classes load their own list. Tests that read
    ''' wizard layer lists call this first so they see exactly these three layers.
    ''' </summary>
    Friend Shared Sub SetHostLayers()
        App.ResultStore.LoadHostLayers("Wells|0|FileGDB|Point|" & Wells & "*Roads|1|FileGDB|Polyline|" & Roads &
                           "*Parcels|2|FileGDB|Polygon|" & Parcels)
    End Sub

    <Fact>
    Public Sub RowsOpenTheirWizards()
        ' Expected type names line up by position with the row names passed beside them.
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
            ' Both transfer wizards offer only the line layer as target and only the polygon layer
            ' as source.
            Assert.Equal({Roads}, w.cmbLay.Items.Cast(Of String)())
            Assert.Equal({Parcels}, w.cmbRefLay.Items.Cast(Of String)())
        End Using
        ' TransferPolylineAttributes(target, source, ...): the lines receive the attributes.
        Using w As New TransferPolylineAttributesWizard()
            Assert.Equal({Roads}, w.cmbLay.Items.Cast(Of String)())
            Assert.Equal({Parcels}, w.cmbRefLay.Items.Cast(Of String)())
        End Using
        Using w As New ConvexHullWizard()
            ' The convex hull wizard takes every geometry type, in host list order.
            Assert.Equal({Wells, Roads, Parcels}, w.cmbLay.Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub PointConnectorsAskForInputOutputAndADistanceAboveZero()
        SetHostLayers()
        Using w As New ConnectUnstructuredPointsWizard()
            w.Show()
            ' Only the point layer is offered.
            Assert.Equal({Wells}, w.LayerCombo.Items.Cast(Of String)())
            ' The checks report a missing file, a blank name, then a missing output, in turn. A
            ' zero tolerance is then refused and 2.5 accepted.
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
            ' A negative tolerance is refused as well.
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
            ' The grid lists the target layer's fields in layer order.
            Assert.Equal({"name", "code"}, w.pFlexGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)))
            w.txtResult.Text = IO.Path.Combine(Dir, "pg2pl11.shp")
            w.cmbRefLay.Text = Parcels
            Assert.True(w.cmdFinish.Enabled)
            ' A linked option (52742) on "name" needs a link field, and the linked row must link back.
            w.pFlexGrid(1, 0).Value = "52742"
            w.txtResult.Text = IO.Path.Combine(Dir, "pg2pl11b.shp")
            Assert.Equal("52819name", w.labMessage.Text)
            ' Giving name the link field code is not enough, because the code row does not yet
            ' link back.
            w.pFlexGrid(2, 0).Value = "code"
            w.txtResult.Text = IO.Path.Combine(Dir, "pg2pl11.shp")
            Assert.Equal("52819name", w.labMessage.Text)
            ' Once the code row carries the linked option and links to name, the pair is complete
            ' and Finish is enabled.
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
            ' Finish hides the wizard, clears the seeded result path and writes no output file.
            Assert.Equal("45502", Finish(w.cmdFinish))
            Assert.False(w.Visible)
        End Using
        Assert.Equal("", App.ResultStore.ResultPath)
        Assert.False(IO.File.Exists(IO.Path.Combine(Dir, "hull11.shp")))
    End Sub

    <Fact>
    Public Sub TransferGridsHoldOnlyTheFieldsOfTheLayersNowChosen()
        SetHostLayers()
        ' AddLayer returns the container path, so the layer name is appended to address the layer.
        Dim streets As String = AddLayer("other11.gpkg", "streets", OGR.wkbGeometryType.wkbLineString, 0, "kind:Integer", "LINESTRING (0 0,10 0)|1") & "\streets"
        Dim zones As String = AddLayer("other11.gpkg", "zones", OGR.wkbGeometryType.wkbPolygon, 0, "area:Real", "POLYGON ((0 0,4 0,4 4,0 0))|1.5") & "\zones"
        Using w As New TransferAttributesPg2PlWizard()
            w.Show()
            w.cmbLay.Text = Roads
            ' Switching the target rebuilds the grid from the new layer, so only kind is left of
            ' the earlier rows.
            w.cmbLay.Text = streets
            Assert.Equal({"kind"}, w.pFlexGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)))
            w.cmbRefLay.Text = Parcels
            ' Picking a source field adds one source row. Switching the source layer then empties
            ' the source grid.
            w.cmbDisFields.SelectedItem = "code"
            Assert.Equal(1, w.pFlexGridSource.Rows.Count)
            w.cmbRefLay.Text = zones
            Assert.Equal(0, w.pFlexGridSource.Rows.Count)
        End Using
    End Sub
End Class
