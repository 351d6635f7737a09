Imports DataAccess
Imports OSGeo

''' <summary>
''' The smooth, snap, partition and triangulate polygon wizards and the two network
''' builders in the program: their rows, the layers they offer, their checks, the values they hand
''' the engine, and Finish ending in the licence refusal. Data: the layers of ProximityWizardsTests and a
''' line shapefile (the network builders read shapefiles).
''' </summary>
Public Class PolygonSmoothingAndNetworkBuilderWizardsTests
    ''' <summary>
    ''' Short names for the shared line and polygon layers.
    ''' </summary>
    Private Shared ReadOnly Roads As String = ProximityWizardsTests.Roads
    Private Shared ReadOnly Parcels As String = ProximityWizardsTests.Parcels

    ''' <summary>Two lines meeting at (10 0), fields cost (real) and dir (text).</summary>
    Friend Shared Function RoadShapefile(ByVal name As String) As String
        ' Each feature is WKT, then the field values joined by |, in the order cost, dir. The
        ' first line has cost 2 and dir <FT>, the second has cost 3 and an empty dir.
        Return AddLayer(name & ".shp", name, OGR.wkbGeometryType.wkbLineString, 0, "cost:Real dir:String", "LINESTRING (0 0,10 0)|2|<FT>", "LINESTRING (10 0,10 10)|3|")
    End Function

    <Fact>
    Public Sub RowsOpenTheirWizards()
        ' The polygon tools sit in three bands, so each band is checked with its own rows.
        Assert.Equal({"SmoothPolygonsWizard", "SnapPolygonsWizard", "TriangulatePolygonsWizard"},
                     OpenRows(Function(m) m.bndPolygons, {"Smooth Polygons", "Snap Polygons", "Triangulate Polygons"}))
        Assert.Equal({"PartitionPolygonsWithPolylinesWizard"},
                     OpenRows(Function(m) m.bndGeoproc, {"Partition Polygons With Polylines"}))
        Assert.Equal({"CreateBidirectionalNetworkWizard", "CreateSingleDirectionNetworkWizard"},
                     OpenRows(Function(m) m.bndNetwork, {"Create Bidirectional Network", "Create Single Direction Network"}))
    End Sub

    <Fact>
    Public Sub PartitionOffersPolygonsToCutWithLines()
        ' PartitionPolygonsWithPolylines(polygons, lines, out): the entry takes polygons as input.
        ProximityWizardsTests.SetHostLayers()
        Using w As New PartitionPolygonsWithPolylinesWizard()
            w.Show()
            ' Only the polygon layer is offered as input and only the line layer as the cutter, so
            ' each list keeps one geometry kind.
            Assert.Equal({Parcels}, w.cmbLay.Items.Cast(Of String)())
            Assert.Equal({Roads}, w.cmbRefLay.Items.Cast(Of String)())
            w.cmbLay.Text = Parcels
            ' With the input set, the check stops at 96398 until the cutting lines are chosen.
            Assert.Equal("96398", w.labMessage.Text)
            w.cmbRefLay.Text = Roads
            w.txtResult.Text = IO.Path.Combine(Dir, "part27.shp")
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub SmoothSnapAndTriangulateCheckTheirInputs()
        Using w As New SmoothPolygonsWizard()
            w.Show()
            w.cmbLay.Text = Parcels
            w.txtResult.Text = IO.Path.Combine(Dir, "smooth27.shp")
            w.chkDensify.Checked = True
            w.txtDensify.Text = "0"
            ' The densify value is checked only after chkDensify is turned on; 0 is refused.
            Assert.Equal("Densification parameter is not valid", w.labMessage.Text)
            w.txtDensify.Text = "1"
            Assert.True(w.cmdFinish.Enabled)
            Assert.Equal("Program runtime error", Finish(w.cmdFinish))
        End Using
        Using w As New SnapPolygonsWizard()
            w.Show()
            ' A name of only a space counts as no layer.
            w.cmbLay.Text = " "
            Assert.Equal("Select the input layer", w.labMessage.Text)
            w.cmbLay.Text = Parcels
            w.txtResult.Text = IO.Path.Combine(Dir, "snap27.shp")
            w.cmbRefLay.Text = Roads
            w.txtTolerance.Text = "0"
            Assert.Equal("Enter a tolerance greater than zero", w.labMessage.Text)
            w.txtTolerance.Text = "1"
            ' Line references show the snapped-feature options, polygon references hide them.
            Assert.True(w.fraOptions.Visible)
            w.cmbRefLay.Text = Parcels
            Assert.False(w.fraOptions.Visible)
            Assert.Equal("Snapping failed; the log holds the reason", Finish(w.cmdFinish))
        End Using
        Using w As New TriangulatePolygonsWizard()
            w.Show()
            w.cmbLay.Text = IO.Path.Combine(Dir, "none27.shp")
            ' A path to a missing file is reported as bad input attributes, not as a missing
            ' layer.
            Assert.Equal("Неправильные атрибуты входного слоя", w.labMessage.Text)
            w.cmbLay.Text = Parcels
            w.txtResult.Text = IO.Path.Combine(Dir, "tri27.shp")
            Assert.StartsWith("Построение сетки триангуляции завершилось неуспешно.", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub NetworkBuildersHandTheirDefaultDirectionItemToAWorkerThatReadsItAsNoField()
        Dim shp As String = RoadShapefile("roads27")
        Using w As New CreateSingleDirectionNetworkWizard()
            w.Show()
            w.cmbLay.Text = " "
            Assert.Equal("text_select_layer", w.labMessage.Text)
            w.cmbLay.Text = shp
            ' The default direction item is listed before the layer's own fields and stays as the
            ' combo's text.
            Assert.Equal({"DirectionDefault", "cost", "dir"}, w.cmbDirField.Items.Cast(Of String)())
            w.cmbCostsField.Text = "cost"
            ' As BuildSingleDirectionalNetwork passes them: the default direction item is no field,
            ' so both lines are two-way.
            Dim net As String = IO.Path.Combine(Dir, "single27.mdb")
            ' These are the combo texts Finish would pass, handed straight to the cost worker; 0
            ' means it built the network.
            Assert.Equal(0, MiscConstants.CalculateSingleDirectionalNetworkCosts(shp, net, w.cmbCostsField.Text,
                         w.cmbFromLevelField.Text, w.cmbToLevelField.Text, w.cmbDirField.Text))
            ' Two two-way lines give 4 edges, one per direction of each line.
            Assert.Equal(4, GalneVio.NetworkStore.ReadNetwork(net).Graph.EdgeCount)
            w.txtResult.Text = IO.Path.Combine(Dir, "single27b.mdb")
            Assert.Equal("text_error", Finish(w.cmdFinish))
        End Using
        Using w As New CreateBidirectionalNetworkWizard()
            w.Show()
            w.cmbLay.Text = " "
            Assert.Equal("Enter a layer name for the line", w.labMessage.Text)
            w.cmbLay.Text = shp
            ' The bidirectional builder shows Geo_Level, which the layer does not have. The worker
            ' still returns 0 and builds two-way edges.
            Assert.Equal("Geo_Level", w.cmbDirectionField.Text)
            Dim net As String = IO.Path.Combine(Dir, "bidir27.mdb")
            Assert.Equal(0, MiscConstants.CalculateNetworkCosts(shp, net, w.cmbDirectionField.Text, "", "", "cost", "cost"))
            Assert.Equal(4, GalneVio.NetworkStore.ReadNetwork(net).Graph.EdgeCount)
            ' The direction field itself makes the first line one-way.
            Assert.Equal(0, MiscConstants.CalculateNetworkCosts(shp, net & "2", "dir", "", "", "cost", "cost"))
            ' With dir, the first line adds one edge and the second two, so 1 + 2 = 3.
            Assert.Equal(3, GalneVio.NetworkStore.ReadNetwork(net & "2").Graph.EdgeCount)
            ' Appending 3 gives a fresh file name, so Finish does not write over the networks read
            ' above.
            w.txtResult.Text = net & "3"
            Assert.Equal("Process not completed successfully", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub NetworkBuildersKeepFinishOffWithoutAnOutput()
        Dim shp As String = RoadShapefile("roads27b")
        Using w As New CreateSingleDirectionNetworkWizard()
            w.Show()
            w.cmbLay.Text = shp
            ' A valid layer alone leaves Finish off; only the output name turns it on.
            Assert.False(w.cmdFinish.Enabled)
            w.txtResult.Text = IO.Path.Combine(Dir, "single27c.mdb")
            Assert.True(w.cmdFinish.Enabled)
        End Using
        Using w As New CreateBidirectionalNetworkWizard()
            w.Show()
            w.cmbLay.Text = shp
            ' The bidirectional builder names the missing output in its message.
            Assert.Equal("Enter result folder and file name", w.labMessage.Text)
            w.txtResult.Text = IO.Path.Combine(Dir, "bidir27c.mdb")
            Assert.True(w.cmdFinish.Enabled)
        End Using
    End Sub
End Class
