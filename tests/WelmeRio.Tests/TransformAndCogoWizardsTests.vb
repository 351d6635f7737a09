Imports OSGeo

''' <summary>
''' The rotate/scale, sort, COGO inverse, points on polylines, station lines, pie segment
''' and lines-by-direction wizards in the program: their rows (the rotate wizard's two modes), their
''' checks, and Finish reaching the engine, which answers as an unregistered install.
''' </summary>
Public Class TransformAndCogoWizardsTests
    ' A GeoPackage with a line layer and a point layer holding numeric dir, dist, ang and a text name.
    Private Shared ReadOnly Gpkg As String = MakeGpkg()
    Private Shared ReadOnly Roads As String = Gpkg & "\roads"
    Private Shared ReadOnly Wells As String = Gpkg & "\wells"

    ''' <summary>
    ''' The second AddLayer call finds cogo17.gpkg already created and opens it for update, so wells
    ''' lands next to roads. EPSG 0 leaves both without a spatial reference.
    ''' </summary>
    Private Shared Function MakeGpkg() As String
        For Each t In {Tuple.Create("roads", OGR.wkbGeometryType.wkbLineString, "LINESTRING (0 0,100 0,100 50)"),
                       Tuple.Create("wells", OGR.wkbGeometryType.wkbPoint, "POINT (5 5)")}
            ' Item3 & "|a" gives "WKT|a", so each feature sets only the first field, name, and
            ' leaves dir, dist and ang unset.
            AddLayer("cogo17.gpkg", t.Item1, t.Item2, 0, "name:String dir:Real dist:Real ang:Real", t.Item3 & "|a")
        Next
        Return IO.Path.Combine(Dir, "cogo17.gpkg")
    End Function

    <Fact>
    Public Sub RowsOpenTheirWizardsTheRotateWizardInBothModes()
        ' Two rows open separate instances of the rotate wizard. OpenRows sorts the class names,
        ' so the expected order is alphabetical, not row order.
        Assert.Equal({"RotateShapesWizard", "RotateShapesWizard", "SortShapesWizard"},
                     OpenRows(Function(m) m.bndBasic, {"Rotate Shapes - Transform", "Rotate Shapes - Scale", "Sort Shapes"}))
        Assert.Equal({"CogoInverseWizard"}, OpenRows(Function(m) m.bndMisc, {"Cogo Inverse"}))
        Assert.Equal({"PointsOnPolylinesWizard"}, OpenRows(Function(m) m.bndPolylines, {"Points On Polylines"}))
        Assert.Equal({"StationLinesWizard"}, OpenRows(Function(m) m.bndLinRef, {"Station Lines"}))
        Assert.Equal({"Points2LinesDirDistWizard", "Points2PiesWizard"},
                     OpenRows(Function(m) m.bndPoints, {"Points2 Lines Dir Dist", "Points2 Pies"}))
    End Sub

    <Fact>
    Public Sub RotateModeAsksOneValueScaleModeTwoNonZeroFactors()
        ' The constructor argument picks the mode. In Transform mode the DY box is hidden and only
        ' DX is asked for.
        Using w As New RotateShapesWizard("Transform")
            w.Show()
            Assert.False(w.txtDY.Visible)
            w.cmbLay.Text = Roads
            w.txtResult.Text = IO.Path.Combine(Dir, "rotated17.shp")
            w.txtDX.Text = ""
            Assert.Equal("NoDeltaTransXError", w.labMessage.Text)
            w.txtDX.Text = "30"
            Assert.True(w.cmdFinish.Enabled)
            ' With DX set to 30 the check passes, and the engine's refusal comes back as
            ' "ErrorStr".
            Assert.Equal("ErrorStr", Finish(w.cmdFinish))
        End Using
        Using w As New RotateShapesWizard("Scale")
            w.Show()
            Assert.True(w.txtDY.Visible)
            w.cmbLay.Text = Roads
            w.txtResult.Text = IO.Path.Combine(Dir, "scaled17.shp")
            w.txtDX.Text = "2"
            ' A single factor of 2 still gets the zero-factor message until DY is also given.
            Assert.Equal("ZeroDeltaErrors", w.labMessage.Text)
            w.txtDY.Text = "3"
            w.txtOrX.Text = ""
            ' With both factors non-zero, clearing the origin X moves the message on to the
            ' orientation check.
            Assert.Equal("NoOrientationError", w.labMessage.Text)
            ' A reference layer stands for the origin; the wizard rechecks on the next value edit.
            w.cmbRefLay.Text = Wells
            w.txtDX.Text = "4"
            ' Finish is on while the origin X is still empty, because the reference layer stands
            ' in for it.
            Assert.True(w.cmdFinish.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub CogoInverseFinishWithTheDefaultPrecisionsReachesTheEngine()
        Using w As New CogoInverseWizard()
            w.Show()
            w.cmbLay.Text = Roads
            ' A layer without an output name reports the missing result layer.
            Assert.Equal("Result Layer is not provided", w.labMessage.Text)
            w.txtResult.Text = IO.Path.Combine(Dir, "cogo17.shp")
            ' The linear precision combo starts at "Default", and Finish runs with no precision
            ' changed.
            Assert.Equal("Default", w.cmbLin.Text)
            Assert.Equal("Layer process failed.", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub StationLinesAndPointsOnPolylinesCheckTheirDistances()
        Using w As New StationLinesWizard()
            w.Show()
            w.cmbLay.Text = Roads
            w.txtResult.Text = IO.Path.Combine(Dir, "stations17.shp")
            w.txtStationDist.Text = "0"
            ' A station distance of 0 is refused with the line-length message.
            Assert.Equal("the lenght of lines is not long enough!!!", w.labMessage.Text)
            w.txtStationDist.Text = "10"
            ' opLen1 picks one of the length options. With distance 10 this enables Finish, and
            ' the engine then refuses.
            w.opLen1.PerformClick()
            Assert.True(w.cmdFinish.Enabled)
            Assert.Equal("Impossible to create the layer", Finish(w.cmdFinish))
        End Using
        Using w As New PointsOnPolylinesWizard()
            w.Show()
            w.cmbLay.Text = Roads
            w.txtResult.Text = IO.Path.Combine(Dir, "along17.shp")
            w.txtStationDist.Text = "1.5"
            ' On the same roads layer, this wizard refuses a distance of 1.5 with "79783" but
            ' accepts 0.5.
            Assert.Equal("79783", w.labMessage.Text)
            w.txtStationDist.Text = "0.5"
            Assert.True(w.cmdFinish.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub PieAndLineWizardsOfferNumericFieldsAndNeedThemPicked()
        Using w As New Points2PiesWizard()
            w.Show()
            ' This wizard names its layer and angle combos LayerCombo and AngleCombo instead of
            ' cmbLay.
            w.LayerCombo.Text = Wells
            ' Only the three Real fields are offered; the String field name is left out.
            Assert.Equal({"dir", "dist", "ang"}, w.cmbDir.Items.Cast(Of String)())
            w.txtResult.Text = IO.Path.Combine(Dir, "pies17.shp")
            w.cmbDir.SelectedItem = "dir"
            w.cmbDist.SelectedItem = "dist"
            ' With direction and distance picked but no angle field, the check reports the missing
            ' field.
            Assert.Equal("Поле Области земель не выбрано", w.labMessage.Text)
            w.AngleCombo.SelectedItem = "ang"
            ' Once all three fields are picked, Finish reaches the engine, which answers "res_er".
            Assert.Equal("res_er", Finish(w.cmdFinish))
        End Using
        Using w As New Points2LinesDirDistWizard()
            w.Show()
            w.cmbLay.Text = Wells
            w.txtResult.Text = IO.Path.Combine(Dir, "lines17.shp")
            w.cmbDir.SelectedItem = "dir"
            ' With only the direction field picked, "77649" shows until distance is picked too.
            Assert.Equal("77649", w.labMessage.Text)
            w.cmbDist.SelectedItem = "dist"
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub NumbersBeingTypedBlockFinishWithoutACrash()
        ' A scale factor just begun with a sign is no number yet.
        Using w As New RotateShapesWizard("Scale")
            w.Show()
            w.cmbLay.Text = Roads
            w.txtResult.Text = IO.Path.Combine(Dir, "scaled17b.shp")
            w.txtDY.Text = "3"
            ' "-" is the start of a negative number but does not convert. The check treats it like
            ' a zero factor and blocks Finish instead of throwing.
            w.txtDX.Text = "-"
            Assert.Equal("ZeroDeltaErrors", w.labMessage.Text)
            Assert.False(w.cmdFinish.Enabled)
        End Using
        ' Finish converts the tolerance, so an empty one must block it.
        Using w As New PointsOnPolylinesWizard()
            w.Show()
            w.cmbLay.Text = Roads
            w.txtResult.Text = IO.Path.Combine(Dir, "along17b.shp")
            w.txtStationDist.Text = "0.5"
            Assert.True(w.cmdFinish.Enabled)
            ' The tolerance is checked again on every edit, so clearing it after Finish was on
            ' turns Finish off.
            w.txtTolerance.Text = ""
            Assert.False(w.cmdFinish.Enabled)
        End Using
    End Sub
End Class
