Imports DataAccess
Imports OSGeo

''' <summary>
''' The contour gap, split, snap, Z and line characteristics and flip wizards in the
''' program: their rows, their checks, the words they hand the engine, and Finish ending in the
''' licence refusal.
''' </summary>
Public Class PolylineSplitAndSnapWizardsTests
    ' Lines (metres, fields len, code, name, fr, to), the same in degrees, and multipoints.
    Friend Shared ReadOnly Gpkg As String = MakeGpkg()
    ''' <summary>
    ''' A layer inside a container is addressed as the container path, a backslash, then the layer
    ''' name; the same form is used for the other two layers.
    ''' </summary>
    Friend Shared ReadOnly Lines As String = Gpkg & "\lines"
    Friend Shared ReadOnly GeoLines As String = Gpkg & "\geolines"
    Private Shared ReadOnly MPoints As String = Gpkg & "\mpoints"

    ''' <summary>
    ''' Writes three layers into one GeoPackage in Dir, each holding one feature and the same five
    ''' fields. The feature text is the WKT, then the field values split by "|" in field order, so
    ''' "|30|||0|300" gives len 30, empty code and name, fr 0 and to 300. Item2 is the EPSG code:
    ''' 3857 for metres, 4326 for degrees. The metre line runs 30 units from x 0 to x 30, which
    ''' matches its len.
    ''' </summary>
    Private Shared Function MakeGpkg() As String
        For Each t In {Tuple.Create("lines", 3857, OGR.wkbGeometryType.wkbLineString, "LINESTRING (0 0,10 0,20 0,30 0)"),
                       Tuple.Create("geolines", 4326, OGR.wkbGeometryType.wkbLineString, "LINESTRING (0 0,1 1)"),
                       Tuple.Create("mpoints", 3857, OGR.wkbGeometryType.wkbMultiPoint, "MULTIPOINT (5 0,15 0)")}
            AddLayer("w21.gpkg", t.Item1, t.Item3, t.Item2, "len:Real code:Integer name:String fr:Real to:Real", t.Item4 & "|30|||0|300")
        Next
        ' The container path relies on AddLayer having written w21.gpkg into Dir.
        Return IO.Path.Combine(Dir, "w21.gpkg")
    End Function

    ''' <summary>The lines of an output layer as WKT and the values of the named (numeric) fields.</summary>
    Friend Shared Function Rows(ByVal h As DatasetHandle, ParamArray fields() As String) As String()
        Dim result As New List(Of String)
        Dim lyr As OGR.Layer = h.ActiveLayer
        ' Restarts the read so every feature is returned even if the layer was read before.
        lyr.ResetReading()
        Dim f As OGR.Feature = lyr.GetNextFeature()
        While f IsNot Nothing
            Dim wkt As String = ""
            f.GetGeometryRef().ExportToWkt(wkt)
            ' Values go through Double.ToString(), so a text field reads as 0 and the number
            ' format follows the current culture.
            result.Add(String.Join(" ", {wkt}.Concat(fields.Select(Function(n) f.GetFieldAsDouble(n).ToString()))))
            f = lyr.GetNextFeature()
        End While
        Return result.ToArray()
    End Function

    ''' <summary>
    ''' Deletes the shapefile and its .shx, .dbf and .prj side files under the name. A name reused
    ''' by an earlier run then starts fresh. File.Delete does not throw when a file is absent.
    ''' </summary>
    Private Shared Function Out(ByVal name As String) As String
        Dim path As String = IO.Path.Combine(Dir, name)
        For Each ext In {".shp", ".shx", ".dbf", ".prj"}
            IO.File.Delete(IO.Path.ChangeExtension(path, ext))
        Next
        Return path
    End Function

    <Fact>
    Public Sub RowsOpenTheirWizards()
        ' Expected type names line up by position with the row names passed beside them.
        Assert.Equal({"CleanContoursWizard", "FlipPolylinesWizard", "PolylineCharacteristicsWizard", "SnapPolylineWizard",
                      "SplitPolylineBasicWizard", "SplitPolylineWizard", "ZCharsWizard"},
                     OpenRows(Function(m) m.bndPolylines, {"Clean Contours", "Flip Polylines", "Polyline Characteristics",
                                             "Snap Polyline", "Split Polyline Basic", "Split Polyline", "Z Chars"}))
    End Sub

    <Fact>
    Public Sub CleanContoursAsksForTheElevationFieldAndFinishReachesTheEngine()
        ' Seeded so the final assertion shows Finish cleared the result path.
        App.ResultStore.ResultPath = "earlier"
        Using w As New CleanContoursWizard()
            w.Show()
            w.cmbLay.Text = Lines
            ' A layer alone leaves this message; setting the output then moves it to the next
            ' missing input.
            Assert.Equal("45796", w.labMessage.Text)
            w.txtResult.Text = Out("contours21.shp")
            Assert.Equal("101978", w.labMessage.Text)
            ' Mono raises no TextChanged for a pick from a drop-down list.
            w.cmbField.SelectedItem = "len"
            ' Picking the elevation field is what enables Finish.
            Assert.True(w.cmdFinish.Enabled)
            ' The tolerance is set before Finish so the run gets past the wizard's checks.
            w.txtTolerance.Text = "1"
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
        Assert.Equal("", App.ResultStore.ResultPath)
    End Sub

    <Fact>
    Public Sub SplitWithLayerAsksForAToleranceOnlyForPointReferences()
        ' The tolerance box shows only for a point-type reference, so a line reference needs no
        ' tolerance to enable Finish.
        Using w As New SplitPolylineWizard()
            w.Show()
            w.cmbLay.Text = Lines
            w.txtResult.Text = Out("split21.shp")
            w.cmbRefLay.Text = GeoLines
            Assert.False(w.txtTol.Visible)
            Assert.True(w.cmdFinish.Enabled)
            ' A multipoint reference (GetLayerGeoType: "Multipoint") shows the tolerance and checks it.
            w.cmbRefLay.Text = MPoints
            ' The zero is typed before the visibility check, so the box is already shown and
            ' validated when the assertions run.
            w.txtTol.Text = "0"
            Assert.True(w.txtTol.Visible)
            Assert.Equal("The tolerance must be a positive number", w.labMessage.Text)
            Assert.False(w.cmdFinish.Enabled)
            ' A positive tolerance clears the message and enables Finish again.
            w.txtTol.Text = "2"
            Assert.True(w.cmdFinish.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub SplitBasicListsNumericFieldsAndItsWordsAreTheEnginesCriteriaAndRules()
        Using w As New SplitPolylineBasicWizard()
            w.Show()
            w.LayerComboBox.Text = Lines
            ' Only numeric fields get a row, so the text field name is absent. The Integer field
            ' code defaults to New value, and the Real fields to Not used.
            Assert.Equal({"len=Not used", "code=New value", "fr=Not used", "to=Not used"},
                         w.pFlexGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(0).Value & "=" & r.Cells(1).Value))
            w.txtResult.Text = Out("splitbasic21.shp")
            ' The segments criterion needs a tolerance, so it raises the message until one is
            ' typed.
            w.opSegments.Checked = True
            Assert.Equal("The tolerance must be a positive number", w.labMessage.Text)
            w.txtTol.Text = "2"
            Assert.True(w.cmdFinish.Enabled)
        End Using
        ' What Finish sends for len shared by length (Change) and fr-to as a pair (Copy), per criterion.
        Dim h As DatasetHandle = DatasetHandle.OpenDataset(Lines, "")
        ' Builds the same ";"-separated rule text the wizard sends: len is shared, fr is copied
        ' paired with to, and code gets a new value. "|" is the separator passed to the parser.
        Dim rules = UpdateRuleParser.ParseUpdateRules(h, "len=" & CommonData.Change & ";fr=" & CommonData.Copy & "=to;code=" & CommonData.NewValue & ";", "|")
        ' Traced: the 30-unit line comes back as a 20-unit and a 10-unit piece. len 30 is shared
        ' by length as 20 and 10. The fr-to pair 0–300 is interpolated along the line, so the cut
        ' at x 20 takes 200: the first piece runs 0 to 200 and the second 200 to 300.
        Assert.Equal({"LINESTRING (0 0,10 0,20 0) 20 0 200", "LINESTRING (20 0,30 0) 10 200 300"},
                     Rows(DistanceSelectors.SplitPolylines(h, Out("seg21.shp"), CYVOVOConst.CritSegments, 2, rules), "len", "fr", "to"))
        ' The other criteria are only checked to return a result for the value 15, not for their
        ' geometry.
        For Each crit In {CYVOVOConst.CritNodes, CYVOVOConst.CritVertices, CYVOVOConst.CritLengthEq, CYVOVOConst.CritLengthGT}
            Assert.NotNull(DistanceSelectors.SplitPolylines(h, Out("crit21" & crit & ".shp"), crit, 15, rules))
        Next
    End Sub

    <Fact>
    Public Sub SnapHidesTheVertexOptionsForAGeographicReference()
        Using w As New SnapPolylineWizard()
            w.Show()
            w.cmbLay.Text = Lines
            w.txtResult.Text = Out("snap21.shp")
            ' The tolerance is set so that Finish depends only on the reference layer.
            w.txtTolerance.Text = "1"
            w.cmbRefLay.Text = GeoLines
            Assert.True(w.cmdFinish.Enabled)
            ' The degree-based reference hides the vertex options, and the metre-based lines layer
            ' shows them again.
            Assert.False(w.fraOptions.Visible)
            w.cmbRefLay.Text = Lines
            Assert.True(w.fraOptions.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub FlipPositionsAreTheEnginesStartPositions()
        ' Two lines drawn in opposite directions start at the same end once flipped to a known position.
        Dim sIn As String = AddLayer("flipin21.shp", "flipin21", OGR.wkbGeometryType.wkbLineString, 0, "", "LINESTRING (0 0,10 5)", "LINESTRING (10 5,0 0)")
        Dim h As DatasetHandle = DatasetHandle.OpenDataset(sIn, "")
        ' For each of the eight positions, both features must come out identical. This holds only
        ' if each line is flipped to start at the end that position picks.
        For Each pos In {Core.GeoConst.mit_US, Core.GeoConst.mit_LS, Core.GeoConst.mit_UE, Core.GeoConst.mit_LE,
                         Core.GeoConst.mit_E, Core.GeoConst.mit_W, Core.GeoConst.mit_S, Core.GeoConst.mit_N}
            ' No field names are passed, so each row is the bare WKT and the two lines compare
            ' point by point.
            Dim lines = Rows(DistanceSelectors.FlipPolylinesBasedOnPoint(h, Out("flip21" & pos & ".shp"), pos))
            Assert.Equal(lines(0), lines(1))
        Next
    End Sub

    <Fact>
    Public Sub CharacteristicsAndFlipFinishEndsInTheLicenceRefusal()
        Using w As New ZCharsWizard()
            w.Show()
            ' A blank name, a missing file and a usable layer each give a different message, in
            ' that order.
            w.cmbLay.Text = " "
            Assert.Equal("str00374", w.labMessage.Text)
            w.cmbLay.Text = IO.Path.Combine(Dir, "none.shp")
            Assert.Equal("str00373", w.labMessage.Text)
            w.cmbLay.Text = Lines
            Assert.Equal("str00375", w.labMessage.Text)
            w.txtResult.Text = Out("zchars21.shp")
            ' Finish returns its own message here, not the one the other wizards in this class
            ' give.
            Assert.Equal("str00271", Finish(w.cmdFinish))
        End Using
        Using w As New PolylineCharacteristicsWizard()
            w.Show()
            w.cmbLay.Text = Lines
            w.txtResult.Text = Out("chars21.shp")
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
        Using w As New FlipPolylinesWizard()
            w.Show()
            w.cmbLay.Text = Lines
            ' Without an output the layer alone leaves this message.
            Assert.Equal("Result layer is not defined", w.labMessage.Text)
            w.txtResult.Text = Out("flip21.shp")
            ' With this start option chosen, Finish reports the execution error text.
            w.opStart3.Checked = True
            Assert.Equal("Error occured while execution", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub SplitBasicWithdrawsFinishFromACopyRowWithoutItsPair()
        Using w As New SplitPolylineBasicWizard()
            w.Show()
            w.LayerComboBox.Text = Lines
            w.txtResult.Text = Out("splitbasic21b.shp")
            ' Finish is enabled with the default rows before any row is changed.
            Assert.True(w.cmdFinish.Enabled)
            ' The grid indexer takes (column, row). Column 1 of row 2 is the option cell of fr,
            ' the third numeric field after len and code.
            w.pFlexGrid(1, 2).Value = CommonData.Copy
            ' A new output name raises TextChanged, which reruns the checks after the grid edit.
            w.txtResult.Text = Out("splitbasic21c.shp")
            ' The message is the paired-field text followed by the field name, fr.
            Assert.Equal(CommonData.FieldMustBePaired & "fr", w.labMessage.Text)
            Assert.False(w.cmdFinish.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub FlipOutputPickerSaysAnExistingLayerItCannotWriteIsNotOverwrittenAndKeepsANewName()
        ' GML layers open for reading only.
        Dim ds As OGR.DataSource = OGR.Ogr.GetDriverByName("GML").CreateDataSource(IO.Path.Combine(Dir, "flipped21.gml"), Nothing)
        Dim lyr As OGR.Layer = ds.CreateLayer("flipped21", Nothing, OGR.wkbGeometryType.wkbLineString, Nothing)
        Using f As New OGR.Feature(lyr.GetLayerDefn())
            f.SetGeometry(OGR.Geometry.CreateFromWkt("LINESTRING (0 0,1 1)"))
            lyr.CreateFeature(f)
        End Using
        ' Disposing the data source writes the GML file to disk before the dialog looks for it.
        ds.Dispose()
        ' Saves the name in Dir in the output dialog and returns the text of the message box that follows.
        Dim pick = Function(w As FlipPolylinesWizard, name As String) As String
                       App.AppGlobals.Settings.outputDialogPath = Dir
                       Dim message As String = Nothing
                       Using t As New Timer With {.Interval = 50}
                           AddHandler t.Tick,
                               Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible).ToList()
                                       Dim dlg = TryCast(f, GeoCore.Tools.ValbeLix)
                                       ' A trailing "/" is trimmed so the folder path can match
                                       ' Dir exactly.
                                       If dlg IsNot Nothing AndAlso dlg.CurrentFolderItem IsNot Nothing AndAlso dlg.CurrentFolderItem.FullPath.TrimEnd("/"c) = Dir Then
                                           dlg.Controls.Find("tbFileName", True)(0).Text = name
                                           dlg.DialogResult = DialogResult.OK
                                       ElseIf f.GetType().Name = "MessageBoxForm" Then
                                           message = CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
                                           f.Close()
                                       End If
                                   Next
                               End Sub
                           t.Start()
                           w.cmdResult.PerformClick()
                       End Using
                       Return message
                   End Function
        ' The dialog path is part of the saved settings, so it is restored in Finally. A later
        ' start expects it empty.
        Dim before As String = App.AppGlobals.Settings.outputDialogPath
        Try
            Using w As New FlipPolylinesWizard()
                w.Show()
                w.cmbLay.Text = Lines
                ' The existing read-only layer is refused and the output box stays empty, while a
                ' new shapefile name is accepted with no message and is written as Dir plus the
                ' name.
                Assert.StartsWith("Output layer already exists and cannot be overwritten: ", pick(w, "flipped21.gml"))
                Assert.Equal("", w.txtResult.Text)
                Assert.Null(pick(w, "flipnew21.shp"))
                Assert.Equal(IO.Path.Combine(Dir, "flipnew21.shp"), w.txtResult.Text)
            End Using
        Finally
            App.AppGlobals.Settings.outputDialogPath = before
        End Try
    End Sub
End Class
