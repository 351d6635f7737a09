Imports OSGeo

''' <summary>
''' The KML export, MapInfo/DXF import, shapefile to zip, new file geodatabase, select and
''' export, project and move wizards in the program: their rows, their checks, and Finish reaching
''' the engine (the zip and the new geodatabase are made for real: their entries ask no licence).
''' </summary>
Public Class ConversionAndProjectionWizardsTests
    ' A shapefile of one line, no coordinate system; a GeoPackage layer of one point in UTM 33N.
    Private Shared ReadOnly Roads As String = AddLayer("roads16.shp", "roads16", OGR.wkbGeometryType.wkbLineString, 0, "name:String", "LINESTRING (0 0,10 0)|a")
    ''' <summary>
    ''' A GeoPackage layer is named as the file path, a backslash and the layer name. With EPSG
    ''' 32633 it has a coordinate system, while Roads, made with 0, has none; the projection test
    ''' depends on that difference.
    ''' </summary>
    Private Shared ReadOnly Wells As String = AddLayer("wells16.gpkg", "wells", OGR.wkbGeometryType.wkbPoint, 32633, "", "POINT (5 5)") & "\wells"

    <Fact>
    Public Sub RowsOpenTheirWizards()
        Assert.Equal({"ExportToGoogleWizard", "ImportDXFWizard", "ImportMapInfoWizard", "NewFileGDBWizard", "ShapefileToZipWizard"},
                     OpenRows(Function(m) m.bndInout, {"Export To Google", "Import DXF", "Import Map Info", "New File GDB", "Shapefile To Zip"}))
        Assert.Equal({"MoveShapesWizard", "ProjectLayerWizard"}, OpenRows(Function(m) m.bndBasic, {"Move Shapes", "Project Layer"}))
        Assert.Equal({"BufferWizard", "SelectAndExportWizard"}, OpenRows(Function(m) m.bndGeoproc, {"Buffer", "Select And Export"}))
    End Sub

    <Fact>
    Public Sub NewFileGdbRefusesAFolderInsideAGeodatabaseOrAnExistingOneAndFinishMakesIt()
        Using w As New NewFileGDBWizard()
            w.Show()
            ' A result path ending in .gdb counts as a folder inside a geodatabase and is refused.
            w.txtResult.Text = IO.Path.Combine(Dir, "old.gdb")
            Assert.Equal("The source folder is contained in file gdb", w.labMessage.Text)
            w.txtResult.Text = Dir
            ' The name typed as city16.GDB.old leads to a folder that is found below as
            ' city16.gdb, because Finish really creates it.
            w.txtOutName.Text = "city16.GDB.old"
            Assert.True(w.cmdFinish.Enabled)
            Assert.Equal("Completed", Finish(w.cmdFinish))
        End Using
        Assert.True(IO.Directory.Exists(IO.Path.Combine(Dir, "city16.gdb")))
        Using w As New NewFileGDBWizard()
            w.Show()
            w.txtResult.Text = Dir
            ' The same name is refused now because the first block's Finish made that folder, so
            ' the two blocks must run in this order.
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
            ' A missing input file is caught first. Once a real layer is picked, the missing zip
            ' path is the check that remains.
            w.cmbLay.Text = IO.Path.Combine(Dir, "none.shp")
            Assert.Equal("Проверьте путь ко входному слою", w.labMessage.Text)
            w.cmbLay.Text = Roads
            Assert.Equal("Укажите путь выходного файла zip", w.labMessage.Text)
            w.txtResult.Text = zip
            ' Finish returns 19852 and really writes the zip, which is opened next.
            Assert.Equal("19852", Finish(w.cmdFinish))
        End Using
        Using archive = IO.Compression.ZipFile.OpenRead(zip)
            ' The entry names are sorted so the check does not depend on the order the parts were
            ' written. The archive must hold exactly these three parts.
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
            ' Roads has no coordinate system, so the message names it even though the reference
            ' layer has one.
            Assert.Equal("The layer has no coordinate system: " & Roads, w.labMessage.Text)
            ' With Wells on both sides, a coordinate system is present for both layers and Finish
            ' turns on.
            w.cmbLay.Text = Wells
            Assert.True(w.cmdFinish.Enabled)
            Assert.Equal("_outWrongOperation", Finish(w.cmdFinish))
        End Using
        ' The engine answered _outWrongOperation and left no projected shapefile behind.
        Assert.False(IO.File.Exists(IO.Path.Combine(Dir, "projected16.shp")))
    End Sub

    <Fact>
    Public Sub ExportToGoogleNeedsALabelFieldOffersNoGeometryZForAFlatLayerAndReachesTheEngine()
        Using w As New ExportToGoogleWizard()
            w.Show()
            w.cmbLay.Text = Roads
            ' Roads holds a two-dimensional line, so the option to write Z is off.
            Assert.False(w.opZ.Enabled)
            w.txtResult.Text = IO.Path.Combine(Dir, "roads16.kml")
            ' Message 69268 holds Finish back until a label field is picked.
            Assert.Equal("69268", w.labMessage.Text)
            w.cmbLabelField.SelectedItem = "name"
            Assert.True(w.cmdFinish.Enabled)
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
        ' Finish returned 45502 without writing the KML file.
        Assert.False(IO.File.Exists(IO.Path.Combine(Dir, "roads16.kml")))
    End Sub

    <Fact>
    Public Sub ExportToGoogleWithAnEmptyPrecisionStillReachesTheEngine()
        Using w As New ExportToGoogleWizard()
            w.Show()
            w.cmbLay.Text = Roads
            w.txtResult.Text = IO.Path.Combine(Dir, "roads16p.kml")
            w.cmbLabelField.SelectedItem = "name"
            ' An empty precision box does not block Finish.
            w.txtPrec.Text = ""
            Assert.True(w.cmdFinish.Enabled)
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
    End Sub
End Class
