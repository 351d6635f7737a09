Imports OSGeo

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program's start: the main window, the host's layer list, the BufferWizard's checks, the
''' saved window settings, and the App services they rest on.
''' </summary>
Public Class ProgramTests
    ' A GeoPackage (a container) holding a polygon layer "parcels" with a text and a real field.
    Private Shared ReadOnly Gpkg As String = AddLayer("city.gpkg", "parcels", OGR.wkbGeometryType.wkbPolygon, 32633, "name:String width:Real",
                                                      "POLYGON ((0 0,10 0,10 10,0 10,0 0))|a|2.5")
    ''' <summary>
    ''' Addresses the layer as container path, backslash, layer name.
    ''' </summary>
    Private Shared ReadOnly Parcels As String = Gpkg & "\parcels"

    <Fact>
    Public Sub MainWindowOpensWithItsBandsAndEveryWizardRow()
        ' Each band click replaces the grid rows, so summing after every click counts all rows: 13
        ' bands and 166 rows in all.
        Using main As New App.MainForm()
            main.Show()
            Dim bands = main.pnlWizards.Controls.OfType(Of Button)().ToList()
            Assert.Equal(13, bands.Count)
            Dim rows As Integer = 0
            For Each band In bands
                band.PerformClick()
                rows += main.dgvWizards.Rows.Count
            Next
            Assert.Equal(166, rows)
            ' After the loop, clicking a band again still shows that band's rows.
            main.bndConvert.PerformClick()
            Assert.Contains("Points To Polylines ZM - Points To Polygons", RowNames(main))
            main.bndGeoproc.PerformClick()
            Assert.Contains("Buffer", RowNames(main))
        End Using
    End Sub

    <Fact>
    Public Sub HostArgumentBecomesTheLayerListAWizardShowsFilteredByGeometry()
        ' Entries are split by "*" and their parts by "|": name, index, kind, geometry type and
        ' path. The Table entry is left out of the buffer wizard's list, and the other three keep
        ' their order.
        App.ResultStore.LoadHostLayers("Parcels|0|FileGDB|Polygon|" & Parcels & "*Wells|1|Shapefile|Point|/data/wells.shp*" &
                           "Tab|2|Table|Table|/data/t.dbf*Roads|3|Shapefile|Polyline|/data/roads.shp")
        Using wizard As New BufferWizard()
            Assert.Equal({Parcels, "/data/wells.shp", "/data/roads.shp"}, wizard.cmbLay.Items.Cast(Of String)())
        End Using
        ' Filtering by Polygon keeps only the parcels path from the host list loaded above.
        Dim polygons = App.LayerService.LoadLayers(New List(Of GeoCore.GeoType) From {GeoCore.GeoType.Polygon})
        Assert.Equal({Parcels}, polygons.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub BufferWizardKeepsFinishDisabledWithoutAnOutput()
        Using wizard As New BufferWizard()
            wizard.Show()
            wizard.cmbLay.Text = Parcels
            ' Both fields are offered for distance. The units come from the layer's projected
            ' reference system (EPSG 32633), given in metres.
            Assert.Equal({"name", "width"}, wizard.cmbDisFields.Items.Cast(Of String)())
            Assert.Equal("metre", wizard.lblUnits.Text)
            Assert.False(wizard.cmdFinish.Enabled)
            ' With no output the message is non-empty and Finish stays off, until an output is
            ' typed.
            Assert.NotEqual("", wizard.labMessage.Text)
            wizard.txtResult.Text = IO.Path.Combine(Dir, "out.shp")
            Assert.True(wizard.cmdFinish.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub BufferDissolveListMovesTheSelectedCopyOfAFieldPickedTwice()
        Using wizard As New BufferWizard()
            wizard.Show()
            ' Dissolve is ticked before the layer is set, and each pick from the combo appends to
            ' the list, so picking each field twice leaves duplicates in the order picked.
            wizard.chkDissolve.Checked = True
            wizard.cmbLay.Text = Parcels
            For Each f In {"name", "width", "name", "width"}
                wizard.cmbDisFields.SelectedItem = f
            Next
            AssertMovesTheSelectedCopy(wizard.DissolveList, wizard.MoveDownButton, wizard.MoveUpButton, {"name", "width", "name", "width"})
        End Using
    End Sub

    <Fact>
    Public Sub WindowSettingsSavedOnDeactivationComeBackOnTheNextStart()
        Using main As New App.MainForm()
            main.Show()
            main.Bounds = New Rectangle(20, 10, 500, 700)
            main.bndFields.PerformClick()
            ' OnDeactivate is invoked through reflection because the form is not really
            ' deactivated under test. That call is what saves the bounds and the Fields band the
            ' next start reads back.
            GetType(Form).GetMethod("OnDeactivate", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(main, {EventArgs.Empty})
        End Using
        Using main As New App.MainForm()
            main.Show()
            Assert.Equal(New Rectangle(20, 10, 500, 700), main.Bounds)
            Assert.Equal("Copy Fields", RowNames(main).First())
            ' The dialog path is empty on a fresh start, which the flip output test relies on
            ' restoring.
            Assert.Equal("", App.AppGlobals.Settings.outputDialogPath)
        End Using
    End Sub

    <Fact>
    Public Sub LayerPathsOpenAsFileOrContainerAndLayer()
        ' A layer path opens with either slash, and the container alone is valid too. An unknown
        ' layer in the container, or a missing file, is not.
        Assert.True(App.PathValidator.IsValidPath(Parcels, "1586"))
        Assert.True(App.PathValidator.IsValidPath(Gpkg & "/parcels"))
        Assert.True(App.PathValidator.IsValidPath(Gpkg))
        Assert.False(App.PathValidator.IsValidPath(Gpkg & "\roads"))
        Assert.False(App.PathValidator.IsValidPath(IO.Path.Combine(Dir, "none.shp")))
        Assert.Equal("Polygon", App.LayerService.GetLayerGeoType(Parcels))
        Assert.Equal("parcels", App.LayerService.GetLayerName(Parcels))
        Assert.Equal(Gpkg, App.LayerService.GetDatasetFromLayer(Parcels))
        ' Traced: the parcel's extent is 10 by 10, and 10 / 10000 gives 0.001.
        Assert.Equal(0.001, App.LayerService.GetDefaultFuzzyTolerance(Parcels), 9)
    End Sub

    <Fact>
    Public Sub FieldListsFilterByTypeAndHiddenFiltersListAll()
        ' The Numeric filter keeps width only, while the looked-up filter text lists both fields.
        Assert.Equal({"width"}, App.FieldService.GetFieldNamesList(Parcels, "Numeric", False))
        Assert.Equal({"name", "width"}, App.FieldService.GetFieldNamesList(Parcels, App.StringTable.Lookup(8196), False))
        Assert.Null(App.FieldService.GetFieldNamesList(Gpkg & "\roads", "", False))
        Dim width, precision As Integer
        ' The upper-case WIDTH still finds the field width.
        Assert.Equal("Real", App.FieldService.GetFieldTypeName(Parcels, "WIDTH", width, precision))
        Assert.False(App.FieldService.CheckFieldExistence(Parcels, "area"))
    End Sub

    <Fact>
    Public Sub NumberBoxesDropKeysThatMakeNoNumber()
        ' With "1.5" and the caret at the end, True means the key is dropped: a second point and a
        ' letter are dropped and a digit is kept. At the start, a minus is dropped unless the last
        ' argument is True. The integer filter drops a point.
        Using box As New TextBox With {.Text = "1.5"}
            box.SelectionStart = 3
            Assert.True(App.NativeMethods.FilterKeyChar(box, "."c, False))
            Assert.True(App.NativeMethods.FilterKeyChar(box, "x"c, False))
            Assert.False(App.NativeMethods.FilterKeyChar(box, "7"c, False))
            box.SelectionStart = 0
            Assert.True(App.NativeMethods.FilterKeyChar(box, "-"c, False))
            Assert.False(App.NativeMethods.FilterKeyChar(box, "-"c, True))
            Assert.True(App.NativeMethods.FilterIntegerKeyChar(box, "."c))
        End Using
    End Sub
End Class
