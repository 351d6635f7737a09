Imports OSGeo

''' <summary>
''' The inscribed circle, deepest point, equal-area circle, envelope, bounding circle,
''' convex polygon, bounding rectangle and copy fields wizards in the program: their rows, their
''' checks, and Finish reaching the engine, which answers as an unregistered install.
''' </summary>
Public Class BoundingShapeWizardsTests
    ' A GeoPackage with two polygon layers: parcels (name) and zones (code, area).
    Private Shared ReadOnly Gpkg As String = MakeGpkg()
    ''' <summary>
    ''' Layers inside the GeoPackage are addressed as "file\layer".
    ''' </summary>
    Private Shared ReadOnly Parcels As String = Gpkg & "\parcels"
    Private Shared ReadOnly Zones As String = Gpkg & "\zones"

    Private Shared Function MakeGpkg() As String
        ' Both layers go into the same file, each holding the same 10 by 10 square; the second
        ' call's return is kept as the file's path.
        AddLayer("shapes18.gpkg", "parcels", OGR.wkbGeometryType.wkbPolygon, 0, "name:String", "POLYGON ((0 0,10 0,10 10,0 10,0 0))")
        Return AddLayer("shapes18.gpkg", "zones", OGR.wkbGeometryType.wkbPolygon, 0, "code:String area:String", "POLYGON ((0 0,10 0,10 10,0 10,0 0))")
    End Function

    <Fact>
    Public Sub RowsOpenTheirWizards()
        Assert.Equal({"FeaturesToBoundingCirclesWizard", "FeaturesToBoundingRectanglesWizard", "FeaturesToConvexPolygonsWizard", "FeaturesToEnvelopesWizard"},
                     OpenRows(Function(m) m.bndConvert, {"Features To Bounding Circles", "Features To Bounding Rectangles", "Features To Convex Polygons", "Features To Envelopes"}))
        ' These names are compared after an ordinal sort, so only which wizards open counts here,
        ' not their order.
        Assert.Equal({"PolygonToDeepestPointWizard", "PolygonToMaxInscribedWizard", "PolygonsToEACirclesWizard"},
                     OpenRows(Function(m) m.bndPolygons, {"Polygon To Deepest Point", "Polygon To Max Inscribed", "Polygons To EA Circles"}).OrderBy(Function(n) n, StringComparer.Ordinal))
        Assert.Equal({"CopyFieldsWizard"}, OpenRows(Function(m) m.bndFields, {"Copy Fields"}))
    End Sub

    <Fact>
    Public Sub CopyFieldsOffersTheOtherLayersAndTheReferenceFieldsAndNeedsOnePicked()
        ' The host's layer list, in the "name|index|kind|geometry|path" form joined by "*" that
        ' the add-in sends.
        App.ResultStore.LoadHostLayers("Parcels|0|GeoPackage|Polygon|" & Parcels & "*Zones|1|GeoPackage|Polygon|" & Zones)
        Using w As New CopyFieldsWizard()
            w.Show()
            w.cmbLay.Text = Parcels
            ' The chosen input layer is left out of the reference choices.
            Assert.Equal({Zones}, w.cmbRefLay.Items.Cast(Of String)())
            w.txtResult.Text = IO.Path.Combine(Dir, "copied18.shp")
            ' Before a field is picked, the message holds this code.
            Assert.Equal("51974", w.labMessage.Text)
            w.cmbRefLay.Text = Zones
            ' The reference layer's fields appear in the order they were written.
            Assert.Equal({"code", "area"}, w.lstFields.Items.Cast(Of String)())
            w.lstFields.SelectedItems.Add("area")
            ' One picked field is enough to enable Finish.
            Assert.True(w.cmdFinish.Enabled)
            ' Finish reaches the engine and returns its answer; the circles wizard below gets the
            ' same code.
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub BoundingShapeWizardsFinishReachesTheEngine()
        Using w As New FeaturesToBoundingCirclesWizard()
            w.Show()
            w.cmbLay.Text = Parcels
            w.txtResult.Text = IO.Path.Combine(Dir, "circles18.shp")
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
        Using w As New FeaturesToBoundingRectanglesWizard()
            w.Show()
            w.cmbLay.Text = Parcels
            ' Without an output file the wizard says so; once one is given, Finish reports an
            ' error.
            Assert.Equal("GW_MUST_ENTER_OUTPUT_FILE", w.labMessage.Text)
            w.txtResult.Text = IO.Path.Combine(Dir, "rectangles18.shp")
            Assert.Equal("ETG_WAS_ERROR", Finish(w.cmdFinish))
        End Using
        Using w As New FeaturesToEnvelopesWizard()
            w.Show()
            w.cmbLay.Text = IO.Path.Combine(Dir, "none.shp")
            ' A path with no dataset behind it is refused as input.
            Assert.Equal("Input data is not a valid feature class", w.labMessage.Text)
            w.cmbLay.Text = Parcels
            w.txtResult.Text = IO.Path.Combine(Dir, "envelopes18.shp")
            Assert.Equal("Features to Envelopes wizard is not run!", Finish(w.cmdFinish))
        End Using
        ' The envelopes wizard did not run, so no output file was written.
        Assert.False(IO.File.Exists(IO.Path.Combine(Dir, "envelopes18.shp")))
    End Sub

    <Fact>
    Public Sub EnvelopesWithAnEmptyToleranceSayItAndStayOpen()
        Using w As New FeaturesToEnvelopesWizard()
            w.Show()
            w.cmbLay.Text = Parcels
            w.txtResult.Text = IO.Path.Combine(Dir, "envelopes18t.shp")
            w.txtTolerance.Text = ""
            ' With an empty tolerance, Finish raises an error message and the wizard stays open.
            Assert.Equal("Execution error!", AnswerMessage(AddressOf w.cmdFinish.PerformClick))
            Assert.True(w.Visible)
        End Using
    End Sub
End Class
