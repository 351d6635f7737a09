Imports OSGeo

''' <summary>
''' What the program's tests share: the run's folder, layers written there, and the user's moves on the
''' main window's rows and on a wizard's Finish.
''' </summary>
Friend Module TestData
    ''' <summary>One folder per test run, so runs side by side never share their files.</summary>
    Friend ReadOnly Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "WelmeRioTests", Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' Adds a layer to the data source at file (in Dir; made by the driver its extension names when missing):
    ''' fields "name:Type ..." (OGR field types without OFT), a feature per item "WKT|value|..." with the values in
    ''' field order ("" leaves a value unset; no WKT, no geometry). Returns the data source's path.
    ''' </summary>
    Friend Function AddLayer(ByVal file As String, ByVal name As String, ByVal geomType As OGR.wkbGeometryType, ByVal epsg As Integer,
                             ByVal fields As String, ByVal ParamArray items() As String) As String
        Dim path As String = IO.Path.Combine(Dir, file)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        OGR.Ogr.RegisterAll()
        Dim driver As String = If(path.EndsWith(".gpkg"), "GPKG", If(path.EndsWith(".tab"), "MapInfo File", "ESRI Shapefile"))
        Dim ds As OGR.DataSource = If(IO.File.Exists(path), OGR.Ogr.Open(path, 1), OGR.Ogr.GetDriverByName(driver).CreateDataSource(path, Nothing))
        Dim srs As OSR.SpatialReference = Nothing
        If epsg > 0 Then
            srs = New OSR.SpatialReference("")
            srs.ImportFromEPSG(epsg)
        End If
        Dim lyr As OGR.Layer = ds.CreateLayer(name, srs, geomType, Nothing)
        Dim names = fields.Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(f) f.Split(":"c)).ToArray()
        For Each f In names
            lyr.CreateField(New OGR.FieldDefn(f(0), CType([Enum].Parse(GetType(OGR.FieldType), "OFT" & f(1)), OGR.FieldType)), 1)
        Next
        For Each item In items
            Dim values() As String = item.Split("|"c)
            Using f As New OGR.Feature(lyr.GetLayerDefn())
                If values(0) <> "" Then f.SetGeometry(OGR.Geometry.CreateFromWkt(values(0)))
                For i As Integer = 1 To values.Length - 1
                    If values(i) <> "" Then f.SetField(names(i - 1)(0), values(i))
                Next
                lyr.CreateFeature(f)
            End Using
        Next
        ds.Dispose()
        Return path
    End Function

    ''' <summary>The names of the main window's rows, as its band shows them.</summary>
    Friend Function RowNames(ByVal main As App.MainForm) As List(Of String)
        Return main.dgvWizards.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)).ToList()
    End Function

    ''' <summary>Opens each named row of a band with Go and returns the class names of the opened wizards.</summary>
    Friend Function OpenRows(ByVal band As Func(Of App.MainForm, Button), ByVal rows() As String) As String()
        Using main As New App.MainForm()
            main.Show()
            band(main).PerformClick()
            Dim names = RowNames(main)
            For Each row In rows
                main.dgvWizards.ClearSelection()
                main.dgvWizards.Rows(names.IndexOf(row)).Selected = True
                main.btnGo.PerformClick()
            Next
            Dim opened = main.OwnedForms.Select(Function(f) f.GetType().Name).OrderBy(Function(n) n).ToArray()
            For Each f In main.OwnedForms
                f.Close()
            Next
            Return opened
        End Using
    End Function

    ''' <summary>Clicks Finish and returns the text the wizard shows in ResultDialog (closed by a timer).</summary>
    Friend Function Finish(ByVal finishButton As Button) As String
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

    ''' <summary>Runs a click and answers the message box it shows; returns the box's title (Nothing when none showed).</summary>
    Friend Function AnswerMessage(ByVal click As Action) As String
        Dim title As String = Nothing
        Dim opened As Form() = Application.OpenForms.Cast(Of Form)().ToArray()
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   Dim box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) Not opened.Contains(f) AndAlso f.Visible AndAlso f.Modal)
                                   If box Is Nothing Then Return
                                   title = box.Text
                                   box.Close()
                               End Sub
            t.Start()
            click()
        End Using
        Return title
    End Function

    ''' <summary>
    ''' Selects the third of the four entries <paramref name="listed"/> (the list as filled, with one entry
    ''' twice), moves it down and checks that the two last entries swapped, then moves it up and checks
    ''' the list is as filled again.
    ''' </summary>
    Friend Sub AssertMovesTheSelectedCopy(ByVal list As ListBox, ByVal down As Button, ByVal up As Button, ByVal listed As String())
        list.SelectedIndex = 2
        down.PerformClick()
        Assert.Equal({listed(0), listed(1), listed(3), listed(2)}, list.Items.Cast(Of String)())
        up.PerformClick()
        Assert.Equal(listed, list.Items.Cast(Of String)())
    End Sub

    ''' <summary>
    ''' On a form whose Finish is enabled: a barrier typed that does not exist must show
    ''' <paramref name="refusal"/> and turn Finish off, and clearing it must turn Finish on again.
    ''' </summary>
    Friend Sub AssertRechecksTheBarrier(ByVal barrier As ComboBox, ByVal finish As Button, ByVal message As Label, ByVal refusal As String)
        Assert.True(finish.Enabled)
        barrier.Text = IO.Path.Combine(Dir, "none.shp")
        Assert.Equal(refusal, message.Text)
        Assert.False(finish.Enabled)
        barrier.Text = ""
        Assert.True(finish.Enabled)
    End Sub
End Module
