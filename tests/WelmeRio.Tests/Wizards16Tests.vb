Imports OSGeo

''' <summary>
''' Issue 16: the KML export, MapInfo/DXF import, shapefile to zip, new file geodatabase, select and
''' export, project and move wizards in the program: their rows, their checks, and Finish reaching
''' the engine (the zip and the new geodatabase are made for real: their entries ask no licence).
''' </summary>
Public Class Wizards16Tests
    Private Shared ReadOnly Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "WelmeRioTests", "w16")
    ' A shapefile of one line, no coordinate system; a GeoPackage layer of one point in UTM 33N.
    Private Shared ReadOnly Roads As String = MakeData()
    Private Shared ReadOnly Wells As String = IO.Path.Combine(Dir, "wells16.gpkg") & "\wells"

    Private Shared Function MakeData() As String
        If IO.Directory.Exists(Dir) Then IO.Directory.Delete(Dir, True)
        IO.Directory.CreateDirectory(Dir)
        OGR.Ogr.RegisterAll()
        Dim shp As String = IO.Path.Combine(Dir, "roads16.shp")
        Dim ds As OGR.DataSource = OGR.Ogr.GetDriverByName("ESRI Shapefile").CreateDataSource(shp, Nothing)
        Dim lyr As OGR.Layer = ds.CreateLayer("roads16", Nothing, OGR.wkbGeometryType.wkbLineString, Nothing)
        lyr.CreateField(New OGR.FieldDefn("name", OGR.FieldType.OFTString), 1)
        Dim f As New OGR.Feature(lyr.GetLayerDefn())
        f.SetField("name", "a")
        f.SetGeometry(OGR.Geometry.CreateFromWkt("LINESTRING (0 0,10 0)"))
        lyr.CreateFeature(f)
        ds.Dispose()
        Dim srs As New OSR.SpatialReference("")
        srs.ImportFromEPSG(32633)
        ds = OGR.Ogr.GetDriverByName("GPKG").CreateDataSource(IO.Path.Combine(Dir, "wells16.gpkg"), Nothing)
        lyr = ds.CreateLayer("wells", srs, OGR.wkbGeometryType.wkbPoint, Nothing)
        f = New OGR.Feature(lyr.GetLayerDefn())
        f.SetGeometry(OGR.Geometry.CreateFromWkt("POINT (5 5)"))
        lyr.CreateFeature(f)
        ds.Dispose()
        Return shp
    End Function

    <Fact>
    Public Sub RowsOpenTheirWizards()
        Assert.Equal({"ExportToGoogleWizard", "ImportDXFWizard", "ImportMapInfoWizard", "NewFileGDBWizard", "ShapefileToZipWizard"},
                     Wizards8Tests.OpenRows(Function(m) m.bndInout, {"Export To Google", "Import DXF", "Import Map Info", "New File GDB", "Shapefile To Zip"}))
        Assert.Equal({"MoveShapesWizard", "ProjectLayerWizard"}, Wizards8Tests.OpenRows(Function(m) m.bndBasic, {"Move Shapes", "Project Layer"}))
        Assert.Equal({"SelectAndExportWizard"}, Wizards8Tests.OpenRows(Function(m) m.bndGeoproc, {"Select And Export"}))
    End Sub

    <Fact>
    Public Sub NewFileGdbRefusesAFolderInsideAGeodatabaseOrAnExistingOneAndFinishMakesIt()
        Using w As New NewFileGDBWizard()
            w.Show()
            w.txtResult.Text = IO.Path.Combine(Dir, "old.gdb")
            Assert.Equal("The source folder is contained in file gdb", w.labMessage.Text)
            w.txtResult.Text = Dir
            w.txtOutName.Text = "city16.GDB.old"
            Assert.True(w.cmdFinish.Enabled)
            Assert.Equal("Completed", Wizards8Tests.Finish(w.cmdFinish))
        End Using
        Assert.True(IO.Directory.Exists(IO.Path.Combine(Dir, "city16.gdb")))
        Using w As New NewFileGDBWizard()
            w.Show()
            w.txtResult.Text = Dir
            w.txtOutName.Text = "city16"
            Assert.StartsWith("Not outGDB Folder", w.labMessage.Text)
            Assert.False(w.cmdFinish.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ShapefileToZipFinishZipsTheShapefileParts()
        Dim zip As String = IO.Path.Combine(Dir, "roads16.zip")
        Using w As New ShapefileToZipWizard()
            w.Show()
            w.cmbLay.Text = IO.Path.Combine(Dir, "none.shp")
            Assert.Equal("Проверьте путь ко входному слою", w.labMessage.Text)
            w.cmbLay.Text = Roads
            Assert.Equal("Укажите путь выходного файла zip", w.labMessage.Text)
            w.txtResult.Text = zip
            Assert.Equal("19852", Wizards8Tests.Finish(w.cmdFinish))
        End Using
        Using archive = IO.Compression.ZipFile.OpenRead(zip)
            Assert.Equal({"roads16.dbf", "roads16.shp", "roads16.shx"}, archive.Entries.Select(Function(e) e.Name).OrderBy(Function(n) n))
        End Using
    End Sub

    <Fact>
    Public Sub ProjectLayerNeedsACoordinateSystemOnBothLayersThenReachesTheEngine()
        Using w As New ProjectLayerWizard()
            w.Show()
            w.cmbLay.Text = Roads
            w.txtResult.Text = IO.Path.Combine(Dir, "projected16.shp")
            w.cmbRefLay.Text = Wells
            Assert.Equal("The layer has no coordinate system: " & Roads, w.labMessage.Text)
            w.cmbLay.Text = Wells
            Assert.True(w.cmdFinish.Enabled)
            Assert.Equal("_outWrongOperation", Wizards8Tests.Finish(w.cmdFinish))
        End Using
        Assert.False(IO.File.Exists(IO.Path.Combine(Dir, "projected16.shp")))
    End Sub

    <Fact>
    Public Sub ExportToGoogleNeedsALabelFieldOffersNoGeometryZForAFlatLayerAndReachesTheEngine()
        Using w As New ExportToGoogleWizard()
            w.Show()
            w.cmbLay.Text = Roads
            Assert.False(w.opZ.Enabled)
            w.txtResult.Text = IO.Path.Combine(Dir, "roads16.kml")
            Assert.Equal("69268", w.labMessage.Text)
            w.cmbLabelField.SelectedItem = "name"
            Assert.True(w.cmdFinish.Enabled)
            Assert.Equal("45502", Wizards8Tests.Finish(w.cmdFinish))
        End Using
        Assert.False(IO.File.Exists(IO.Path.Combine(Dir, "roads16.kml")))
    End Sub
End Class
