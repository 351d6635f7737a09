' A form that collects a polygon input layer, a polygon reference layer and an output location,
' then runs a symmetrical difference through eT.SymmetricalDifference and reports the outcome in
' the shared result dialog. The constructor fills both combos with polygon layers from LoadLayers,
' and the browse buttons append layers picked in a file dialog. Every edit to the input, reference
' or result fields re-runs CheckPath, and CheckPath is what enables Finish once all the checks
' pass. Finish validates the selection again, runs the operation, records or clears the result
' path, and closes the form.
Imports GeoCore

Public Class SymmetricalDifferenceWizard

    ''' <summary>
    ''' Field initializers run before the constructor body, so this value is ready when the help URL
    ''' is built at construction.
    ''' </summary>
    Dim filesPath As String = App.AppContext.Workspace.Info.DirectoryPath & App.StringTable.Lookup(44614)


    ''' <summary>
    ''' These geometry-type lists are passed to LoadLayers, and each holds only Polygon, so each
    ''' combo starts with polygon layers only.
    ''' </summary>
    Dim lstGeoItemType As List(Of GeoType)
    Dim lstGeoItemRefType As List(Of GeoType)

    ''' <summary>
    ''' Reset to empty in the constructor and overwritten by CheckPath whenever the input path
    ''' passes its first two checks.
    ''' </summary>
    Dim _pathResult As String

    Sub New()

        InitializeComponent()

        Dim url As String = App.StringTable.Lookup(26263) & filesPath & App.StringTable.Lookup(88563)
        helpBrowser.Navigate(url)

        lstGeoItemType = New List(Of GeoType)

        lstGeoItemType.Add(GeoType.Polygon)

        lstGeoItemRefType = New List(Of GeoType)

        lstGeoItemRefType.Add(GeoType.Polygon)
        labMessage.Text = ""

        _pathResult = String.Empty

        ' The combos are filled only after both type lists exist, because the fill methods pass
        ' these lists to LoadLayers.
        FillLayerCombo()
        FillLayerRefCombo()

    End Sub

    ' riempe il combo con gli shapefile aperti
    Private Sub FillLayerCombo()

        Dim shpList = New Collection

        ' A failure while loading layers is shown in a message box, and the combo keeps whatever
        ' items were added before it.
        Try

            shpList = App.LayerService.LoadLayers(lstGeoItemType)

            If shpList IsNot Nothing Then

                If shpList.Count > 0 Then

                    Dim cont1 As Integer = shpList.Count

                    ' Collection indexes start at 1, so the loop runs from 1 to Count inclusive.
                    For n As Integer = 1 To cont1

                        Dim indx = cmbLay.Items.Add(shpList.Item(n))

                    Next

                End If

            End If


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same steps as FillLayerCombo, but it uses the reference type list and fills cmbRefLay.
    ''' </summary>
    Private Sub FillLayerRefCombo()

        Dim shpList = New Collection

        Try

            shpList = App.LayerService.LoadLayers(lstGeoItemRefType)

            If shpList IsNot Nothing Then

                If shpList.Count > 0 Then

                    Dim cont1 As Integer = shpList.Count

                    For n As Integer = 1 To cont1

                        Dim indx = cmbRefLay.Items.Add(shpList.Item(n))

                    Next

                End If

            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ' pulsante per l'input layer
    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Dim fLayerIn As String

        Try
            Dim efd As New GeoCore.Tools.ValbeLix

            Dim subDir As String = App.AppGlobals.Settings.inputDialogPath

            ' FilterPolyLayer limits the dialog to items whose geometry is Polygon.
            Dim filtro As New Predicate(Of GeoCore.Tools.FileItem)(AddressOf FilterPolyLayer)

            efd.SetPath(subDir)
            efd.Filter = filtro

            Dim res = efd.ShowDialog()

            Dim objectItem = efd.GeoFileItem

            If (objectItem Is Nothing) Then
                Exit Sub
            End If

            fLayerIn = objectItem.FullFeatureName

            ' For a shapefile the full file name is kept as the next dialog start path; for other
            ' formats only its directory is kept.
            If (objectItem.FileType = GeoFileType.Shapefile) Then
                App.AppGlobals.Settings.inputDialogPath = objectItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(objectItem.FullFileName)
            End If

            ' The picked layer is appended even if it is already listed. Selecting the new last
            ' item changes the text, which clears the reference combo through cmbLay_TextChanged.
            cmbLay.Items.Add(fLayerIn)

            Dim sIndx As Int32 = cmbLay.Items.Count - 1

            cmbLay.SelectedIndex = sIndx

            CheckPath()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function FilterPolyLayer(fileItem As GeoCore.Tools.FileItem) As Boolean
        Return fileItem.GeoItem.GeoType = GeoType.Polygon
    End Function

    Private Function FilterOutputLayer(fileItem As GeoCore.Tools.FileItem) As Boolean
        ' Output targets may be shapefiles or GeoPackages.
        Return fileItem.GeoItem.FileType = GeoFileType.Shapefile Or fileItem.GeoItem.FileType = GeoFileType.GeoPackage
    End Function

    ' pulsante per il risultato
    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click

        Dim resultLayer As String

        Try

            ' The output can only be chosen after an input layer has been named.
            If (cmbLay.Text = String.Empty) Then
                MsgBox(App.StringTable.Lookup(45380), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
                Exit Sub
            End If

            Dim efd As New GeoCore.Tools.ValbeLix

            Dim subDir As String = App.AppGlobals.Settings.outputDialogPath

            efd.SetPath(subDir)

            Dim filtro As New Predicate(Of GeoCore.Tools.FileItem)(AddressOf FilterOutputLayer)
            efd.Filter = filtro

            ' Save returns Nothing when no target is chosen; that case clears the result below.
            Dim geoFileItem = efd.Save()

            If (geoFileItem IsNot Nothing) Then

                ' A shapefile result uses the feature name, and any other format uses the
                ' container file name.
                If (geoFileItem.FileType = GeoFileType.Shapefile) Then
                    resultLayer = geoFileItem.FullFeatureName
                    App.AppGlobals.Settings.outputDialogPath = geoFileItem.FullFileName
                Else
                    resultLayer = geoFileItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(geoFileItem.FullFileName)
                End If

                Dim fileExists As Boolean = False

                ' The layer-file check runs only when the path passes the .shp check. If that
                ' check fails, the user gets a message and the result is cleared.
                Dim res As Boolean = App.PathValidator.IsValidPath(resultLayer, ".shp")

                Dim resOras As Boolean = False
                Dim layOk As Boolean = True

                If (res) Then

                    fileExists = App.LayerService.IsLayerFileValid(resultLayer)

                    If Not fileExists Then
                        MsgBox(App.StringTable.Lookup(45431) & resultLayer)
                        resultLayer = String.Empty
                    End If

                End If


            Else
                resultLayer = String.Empty
            End If

            ' This runs even when resultLayer is empty. Writing txtResult fires
            ' txtResult_TextChanged, so CheckPath runs once from there and once from the next
            ' line.
            Dim layName As String = App.LayerService.BuildResultPath(resultLayer)
            txtResult.Text = layName

            CheckPath()

        Catch ex As Exception
            MsgBox(ex.Message)
            ' After an error the result box is emptied, which makes CheckPath disable Finish.
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click

        Dim eT As New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))

        Dim layIn As String = cmbLay.Text
        Dim layRef As String = cmbRefLay.Text
        Dim layOut As String = txtResult.Text
        Dim rspV As String = ""

        ' On failure, CheckLayerSelection returns False and fills rspV with the text shown to the
        ' user.
        Dim res As Boolean = App.InputValidator.CheckLayerSelection(layIn, rspV, layRef)

        If Not res Then

            ' The shared result dialog is placed over the wizard and owned by the wizard's owner.
            ' The wizard then closes without running the operation.
            App.AppContext.MainForms.ResultDialog.labRes.Text = rspV
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

            App.AppContext.MainForms.ResultDialog.ShowDialog()

            Me.Close()
            Me.Dispose()
            Exit Sub

        End If

        Dim allAttr As Boolean = chkAllAtt.Checked
        Dim bForce As Boolean = chkForce.Checked

        ' A return of 0 is treated as success; any other value is treated as failure.
        Dim rsp As Int32 = eT.SymmetricalDifference(layIn, layRef, layOut, allAttr, bForce)

        If rsp = 0 Then
            ' On success the output path is stored; on failure the stored result path is cleared
            ' so no stale path remains.
            App.ResultStore.SaveResultPath(layOut)

            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)

        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)

        End If

        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

        App.AppContext.MainForms.ResultDialog.ShowDialog()

        ' The form is closed and disposed after the modal result dialog returns.
        Me.Close()
        Me.Dispose()
        Exit Sub

    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        ' Changing the input clears the reference choice. That fires cmbRefLay_TextChanged, so
        ' CheckPath runs there and again on the next line.
        cmbRefLay.Text = ""
        CheckPath()
    End Sub


    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        CheckPath()
    End Sub


    ''' <summary>
    ''' The checks run in a fixed order: input not blank, input passes the .shp check, output not
    ''' blank, reference not blank, reference passes the .shp check. The first failure writes its
    ''' message and disables Finish. For example, with a valid input, an output set and the
    ''' reference blank, the user sees the reference message. The output path itself is only checked
    ''' for being blank here.
    ''' </summary>
    Private Sub CheckPath()
        Dim intPath As String = cmbLay.Text


        Dim trimLayIntPath As String = Trim(intPath)

        If trimLayIntPath.Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' Emptiness is tested on the trimmed text, but the validator receives the untrimmed text.
        Dim res As Boolean = App.PathValidator.IsValidPath(intPath, ".shp")

        If Not res Then
            labMessage.Text = App.StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' The dataset is computed before the output and reference checks, so it is updated even
        ' when a later check fails.
        _pathResult = App.LayerService.GetDatasetFromLayer(intPath)

        Dim outLay As String = txtResult.Text

        Dim trimLayOutPath As String = Trim(outLay)

        If trimLayOutPath.Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If


        Dim refLay As String = cmbRefLay.Text
        Dim trimRefLayPath As String = Trim(cmbRefLay.Text)

        If trimRefLayPath.Length = 0 Then
            labMessage.Text = "Enter a valid Reference layer path."
            cmdFinish.Enabled = False
            Exit Sub
        End If

        res = App.PathValidator.IsValidPath(refLay, ".shp")

        If Not res Then
            labMessage.Text = "Invalid Reference Layer Type."
            cmdFinish.Enabled = False
            Exit Sub
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True

    End Sub

    ' pulsante per il layer di riferimento
    Private Sub cmdRefLayer_Click(sender As Object, e As EventArgs) Handles cmdRefLayer.Click
        Dim fLayerRef As String

        Try
            Dim efd As New GeoCore.Tools.ValbeLix

            Dim subDir As String = App.AppGlobals.Settings.inputDialogPath

            ' The reference picker uses the same polygon filter and the same remembered start
            ' folder as the input picker, so either picker moves the folder for both.
            Dim filtro As New Predicate(Of GeoCore.Tools.FileItem)(AddressOf FilterRefPolyLayer)

            efd.SetPath(subDir)
            efd.Filter = filtro

            efd.ShowDialog()

            Dim objectItem = efd.GeoFileItem

            If (objectItem Is Nothing) Then
                Exit Sub
            End If

            fLayerRef = objectItem.FullFeatureName

            If (objectItem.FileType = GeoFileType.Shapefile) Then
                App.AppGlobals.Settings.inputDialogPath = objectItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(objectItem.FullFileName)
            End If

            ' Appending and selecting the entry fires cmbRefLay_TextChanged, so CheckPath runs
            ' there and again from the explicit call below.
            cmbRefLay.Items.Add(fLayerRef)
            Dim sIndx As Int32 = cmbRefLay.Items.Count - 1

            cmbRefLay.SelectedIndex = sIndx

            CheckPath()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function FilterRefPolyLayer(fileItem As GeoCore.Tools.FileItem) As Boolean
        ' Same test as FilterPolyLayer, kept as a separate predicate for the reference dialog.
        Return fileItem.GeoItem.GeoType = GeoType.Polygon
    End Function

    Private Sub cmbRefLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRefLay.SelectedIndexChanged

    End Sub

    Private Sub cmbRefLay_TextChanged(sender As Object, e As EventArgs) Handles cmbRefLay.TextChanged
        ' Any change to the reference text, including the clear done by cmbLay_TextChanged,
        ' re-checks whether Finish can be enabled.
        CheckPath()
    End Sub

End Class
