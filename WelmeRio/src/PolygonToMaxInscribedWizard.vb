''' <summary>
''' A wizard form that collects a polygon input layer and an output location, then runs the
''' polygons-to-max-inscribed-circles operation and reports the outcome in the shared result dialog.
''' The input combo is filled at construction from layers loaded for the polygon type list, or by
''' browsing. The output comes from a save dialog and is checked before being shown. Each change to
''' the input or output text reruns checkFinishEnable, which enables Finish only when both are
''' usable. Finish validates the selection, runs the operation, records the output on success, and
''' then closes and disposes the form.
''' </summary>
Public Class PolygonToMaxInscribedWizard

    ''' <summary>
    ''' Folder of the wizard help pages, built from the workspace directory when the form instance
    ''' is created.
    ''' </summary>
    Private defaultDir As String = App.AppContext.Workspace.Info.DirectoryPath & "\wizards"

    ''' <summary>
    ''' Geometry type list handed to LoadLayers; New fills it with Polygon alone.
    ''' </summary>
    Private routines As List(Of GeoCore.GeoType)


    Public Sub New()

        ' Initializes the components in the component designer (if any).
        InitializeComponent()

        ' add help page
        Dim fileName As String = "file:///" & defaultDir & "\polygon_to_inscribed_circle.htm"
        ' Shows the local help page in the embedded browser through a file URL built from
        ' defaultDir.
        helpBrowser.Navigate(fileName)

        ' Default values
        routines = New List(Of GeoCore.GeoType)
        routines.Add(GeoCore.GeoType.Polygon)
        labMessage.Text = ""

        ' Must run after routines is set, because it passes routines to LoadLayers.
        fillInputLayersCmb()

    End Sub


    ''' <summary>
    ''' Adds loaded layer names to the input combo; a Nothing or empty result leaves the combo
    ''' unchanged.
    ''' </summary>
    Private Sub fillInputLayersCmb()

        Dim listLayers As New Microsoft.VisualBasic.Collection
        Try
            ' The returned Collection is 1-based, hence the loop from 1 to Count. Errors are
            ' shown in a message box, leaving any items already added.
            listLayers = App.LayerService.LoadLayers(routines)
            If listLayers Is Nothing Then Exit Sub
            If listLayers.Count <= 0 Then Exit Sub
            Dim i As Integer
            For i = 1 To listLayers.Count
                cmbLay.Items.Add(listLayers(i))
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Browses for a polygon layer, remembers where the browse ended, then adds the chosen feature
    ''' name to the combo and selects it.
    ''' </summary>
    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim er As String

            Dim dlg As New GeoCore.Tools.ValbeLix
            dlg.SetPath(App.AppGlobals.Settings.inputDialogPath)

            dlg.Filter = New Predicate(Of GeoCore.Tools.FileItem)(AddressOf FilterFunction)

            dlg.ShowDialog()
            Dim geoFileItem As GeoCore.GeoFileItem = dlg.GeoFileItem
            ' A cancelled dialog yields Nothing, so the combo and the saved path stay unchanged.
            If geoFileItem Is Nothing Then Return
            er = geoFileItem.FullFeatureName
            ' A shapefile stores its full file name as the next start path; other types store the
            ' containing directory.
            If geoFileItem.FileType = GeoCore.GeoFileType.Shapefile Then
                App.AppGlobals.Settings.inputDialogPath = geoFileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(geoFileItem.FullFileName)
            End If
            ' Add to the list
            Dim id = cmbLay.Items.Add(er)
            Dim count = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = count


            checkFinishEnable()

        Catch ex As Exception
            MsgBox(ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Browse filter that keeps items whose geometry type is Polygon.
    ''' </summary>
    Private Function FilterFunction(ByVal itm As GeoCore.Tools.FileItem) As Boolean
        'filter
        Return If(itm.GeoItem.GeoType = GeoCore.GeoType.Polygon, True, False)
    End Function

    ''' <summary>
    ''' Save filter that keeps shapefile and file geodatabase items.
    ''' </summary>
    Private Function FilterFilesFunction(ByVal itm As GeoCore.Tools.FileItem) As Boolean
        'filter
        Return If(itm.GeoItem.FileType = GeoCore.GeoFileType.Shapefile Or itm.GeoItem.FileType = GeoCore.GeoFileType.FileGDB, True, False)
    End Function

    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try

            ' The output is chosen only after an input exists; otherwise a message is shown and
            ' nothing changes.
            If cmbLay.Text = System.String.Empty Then
                MsgBox(App.StringTable.Lookup(45380), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
                Exit Sub
            End If
            Dim er As String
            Dim fn As Boolean
            Dim gt As Boolean

            Dim dlg As New GeoCore.Tools.ValbeLix
            dlg.SetPath(App.AppGlobals.Settings.outputDialogPath)

            dlg.Filter = New Predicate(Of GeoCore.Tools.FileItem)(AddressOf FilterFilesFunction)

            ' Save returns Nothing on cancel; er then becomes empty and is still passed to
            ' BuildResultPath.
            Dim geoFileItem = dlg.Save
            If geoFileItem IsNot Nothing Then
                If geoFileItem.FileType = GeoCore.GeoFileType.FileGDB Then
                    ' A geodatabase output joins the file name and layer name with a separator from
                    ' the string table. Other types use the file name alone.
                    er = geoFileItem.FullFileName + App.StringTable.Lookup(5310) + geoFileItem.LayerName
                    App.AppGlobals.Settings.outputDialogPath = geoFileItem.FullFileName
                Else
                    er = geoFileItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(geoFileItem.FullFileName)
                End If

                ' When IsValidPath fails, er is kept as it is; only a failed layer-file check
                ' clears it.
                fn = App.PathValidator.IsValidPath(er, App.StringTable.Lookup(1586))
                If fn = True Then
                    gt = App.LayerService.IsLayerFileValid(er)
                    If gt = False Then
                        MsgBox(App.StringTable.Lookup(45431) & er)
                        er = System.String.Empty
                    End If
                End If
            Else
                er = String.Empty
            End If

            ' Setting txtResult raises its TextChanged handler, which rechecks the Finish button.
            Dim shortName As String = App.LayerService.BuildResultPath(er)
            txtResult.Text = shortName

            checkFinishEnable()

        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the output on error disables Finish through the TextChanged handler.
            txtResult.Text = System.String.Empty

        End Try

    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        Dim outRun As New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))

        Dim inputLayer As String = cmbLay.Text
        Dim outputLayer As String = txtResult.Text
        Dim mes As String = ""
        ' A failed selection check shows its message in the result dialog and ends the wizard
        ' without running the operation.
        Dim rez = App.InputValidator.CheckLayerSelection(inputLayer, mes, "")
        If rez = False Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = mes
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Owner
            Dim dlgres = App.AppContext.MainForms.ResultDialog.ShowDialog
            Close()
            Dispose()
            Exit Sub
        End If

        ' A return of 0 counts as success: the output path is saved and the success text shown;
        ' any other value clears ResultPath and shows the failure text.
        Dim i = outRun.PolygonsToMaxInscribedCircles(inputLayer, outputLayer)
        If i = 0 Then
            App.ResultStore.SaveResultPath(outputLayer) ' add layer
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
        End If

        ' The result dialog opens at this form's top-left corner and takes this form's owner.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Owner
        Dim dlgres2 = App.AppContext.MainForms.ResultDialog.ShowDialog
        ' The form is closed and disposed after the modal dialog returns, so this instance cannot
        ' be reopened.
        Close()
        Dispose()
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        ' Closes without the explicit Dispose done by Finish.
        Close()
    End Sub


    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        checkFinishEnable()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        checkFinishEnable()
    End Sub

    ''' <summary>
    ''' Checks in order and stops at the first failure, which sets its message and disables Finish.
    ''' For example, an input of "  " trims to length 0 and shows message 45692. The output is only
    ''' checked for being non-blank.
    ''' </summary>
    Private Sub checkFinishEnable()
        Dim il As String = cmbLay.Text
        If Trim(il).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If Not App.PathValidator.IsValidPath(il, App.StringTable.Lookup(1586)) Then
            labMessage.Text = App.StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim ol As String = txtResult.Text
        If Trim(ol).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub
End Class
