''' <summary>
''' Wizard form for a COGO inverse run. The input layer comes from cmbLay and the output layer from
''' a save dialog. enableFinish decides whether Finish is allowed, and cmdFinish_Click turns the
''' radio and combo choices into strings and numbers for CogoInverse, then reports the outcome in
''' the shared ResultDialog.
''' </summary>
Public Class CogoInverseWizard
    Private htmlHelpFile As String = App.AppContext.Workspace.Info.DirectoryPath & "\gisTools.NET\Help\CogoInverseWizard.html"
    ''' <summary>
    ''' Geometry types handed to LayerService.LoadLayers when the input combo is filled; the
    ''' constructor fills it before PopulateInputLayerList runs.
    ''' </summary>
    Private layTypeList As List(Of GeoCore.GeoType)
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' Set the HTML help file path.
        Dim htmlLink As String = "file://" & htmlHelpFile & App.StringTable.Lookup(77412)
        ' The help page URL is the local help file path with a string-table entry appended, and it
        ' loads once when the form is built.
        helpBrowser.Navigate(htmlLink)

        'intialize the layTypeList
        layTypeList = New List(Of GeoCore.GeoType)
        ' This list must be filled before the PopulateInputLayerList call at the end of the
        ' constructor, which reads it.
        layTypeList.Add(GeoCore.GeoType.Polyline)
        layTypeList.Add(GeoCore.GeoType.Polyline)

        'Add items to the option controls
        Dim lineIndex As Int32 = cmbLin.Items.Add("Default")
        lineIndex = cmbLin.Items.Add("2")
        lineIndex = cmbLin.Items.Add("4")
        cmbLin.Items.Add("8")
        lineIndex = cmbLin.Items.Add("16")
        ' The "Default" text set here is the exact string cmdFinish_Click compares against, so
        ' renaming the item means changing that test too.
        cmbLin.Text = "Default"

        cmbAng.Items.Add("Default")
        lineIndex = cmbAng.Items.Add("2")
        lineIndex = cmbAng.Items.Add("4")
        cmbAng.Items.Add("8")
        lineIndex = cmbAng.Items.Add("16")
        cmbAng.Text = "Default"

        'Initialize status string
        labMessage.Text = ""

        'Populate the input layer list
        PopulateInputLayerList()
    End Sub

    ''' <summary>
    ''' Browses for an input layer, appends its full feature name to cmbLay, selects it, and stores
    ''' the browse folder so the next dialog starts there.
    ''' </summary>
    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        ' Initialize file item
        Dim cInFileItem As GeoCore.GeoFileItem

        Try
            ' Open dialog to get layer name(s).
            Dim eDlg As New GeoCore.Tools.ValbeLix
            Dim initialPath As String = App.AppGlobals.Settings.inputDialogPath
            eDlg.SetPath(initialPath)
            eDlg.Filter = AddressOf geoLayerTypeFilter
            eDlg.ShowDialog()
            cInFileItem = eDlg.GeoFileItem

            'Check dialog results
            If cInFileItem Is Nothing Then
                ' Cancel was pressed or no layer was selected.
                Exit Sub
            End If

            ' Update input layer name.
            Dim lFullName As String = cInFileItem.FullFeatureName
            ' For a file geodatabase the FullFileName itself is stored; otherwise its folder is
            ' stored, so C:\data\roads.shp stores C:\data.
            App.AppGlobals.Settings.inputDialogPath = If(cInFileItem.FileType = GeoCore.GeoFileType.FileGDB, cInFileItem.FullFileName, System.IO.Path.GetDirectoryName(cInFileItem.FullFileName))

            Dim ind As Int32 = cmbLay.Items.Add(lFullName)
            ' The new item is always last, so Count - 1 selects it; changing the selection updates
            ' Text, which raises cmbLay_TextChanged before the explicit enableFinish below.
            Dim inputLayerIndex As Int32 = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = inputLayerIndex

            enableFinish()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Filter for the input browse dialog, accepting items whose geometry type is Polyline.
    ''' </summary>
    Private Function geoLayerTypeFilter(ByVal fItem As GeoCore.Tools.FileItem) As Boolean
        Return fItem.GeoItem.GeoType = GeoCore.GeoType.Polyline Or fItem.GeoItem.GeoType = GeoCore.GeoType.Polyline
    End Function
    ''' <summary>
    ''' Filter for the save dialog, accepting only file geodatabase or shapefile items.
    ''' </summary>
    Private Function saveFileFilter(ByVal fItem As GeoCore.Tools.FileItem) As Boolean
        Return fItem.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or fItem.GeoItem.FileType = GeoCore.GeoFileType.Shapefile
    End Function

    ''' <summary>
    ''' Chooses the output layer, which needs an input layer first, and writes the path built by
    ''' BuildResultPath into txtResult; that assignment raises txtResult_TextChanged, which re-runs
    ''' enableFinish.
    ''' </summary>
    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            'Error check for empty input layer parameters.
            If cmbLay.Text = String.Empty Then
                MsgBox("Input Layer parameters are empty.", vbOKOnly, "Script Error")
                Exit Sub
            End If

            ' Open a file dialog for file input layer
            Dim pDlg As New GeoCore.Tools.ValbeLix
            Dim initialPath As String = App.AppGlobals.Settings.outputDialogPath
            pDlg.SetPath(initialPath)
            pDlg.Filter = AddressOf saveFileFilter

            Dim outItem As GeoCore.GeoFileItem = pDlg.Save()

            'Initilize fullname layer path and validity indicators
            Dim layerFullName As String
            Dim layerValid As Boolean
            Dim pathValid As Boolean
            If Not outItem Is Nothing Then
                ' A geodatabase output is addressed as the container path plus layer name, so
                ' C:\work.gdb with layer out gives C:\work.gdb\out; a shapefile uses its file name
                ' as is.
                layerFullName = If(outItem.FileType = GeoCore.GeoFileType.FileGDB, outItem.FullFileName & "\" & outItem.LayerName, outItem.FullFileName)
                App.AppGlobals.Settings.outputDialogPath = If(outItem.FileType = GeoCore.GeoFileType.FileGDB, outItem.FullFileName, System.IO.Path.GetDirectoryName(outItem.FullFileName))
                pathValid = App.PathValidator.IsValidPath(layerFullName, App.StringTable.Lookup(1586))
                ' When the path check fails, the built name is kept and still passed to
                ' BuildResultPath; only a failed IsLayerFileValid clears it.
                If pathValid Then
                    layerValid = App.LayerService.IsLayerFileValid(layerFullName)
                    If Not layerValid Then
                        MsgBox("Shapefile already exists for layer : " & layerFullName)
                        layerFullName = String.Empty
                    End If
                End If
            Else
                layerFullName = String.Empty
            End If

            ' Update output path field.
            Dim resultPath As String = App.LayerService.BuildResultPath(layerFullName)
            txtResult.Text = resultPath
            enableFinish()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the output box after an error makes enableFinish, through TextChanged,
            ' disable Finish.
            txtResult.Text = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Runs the inverse with the current choices. A failed input check shows the result dialog with
    ''' whatever text emptyString holds after CheckLayerSelection, then closes the wizard without
    ''' running anything.
    ''' </summary>
    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        'Initialize dot progress reporter
        Dim outRun = New AlneRix.CYVOVOOutRun(True, "created")

        'Set the layer name variables from dialog from text
        Dim layerFullName As String = cmbLay.Text
        Dim layResultName As String = txtResult.Text
        Dim emptyString As String = ""

        'Check the input layer selection.
        If Not App.InputValidator.CheckLayerSelection(layerFullName, emptyString, "") Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = emptyString
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If

        'Set direction
        Dim direction As String
        ' Maps the direction radio buttons to the strings CogoInverse receives, with East as the
        ' fallback when none of opType0–opType2 is checked.
        If opType0.Checked Then
            direction = "North"
        ElseIf opType1.Checked Then
            direction = "West"
        ElseIf opType2.Checked Then
            direction = "South"
        Else
            direction = "East"
        End If

        'Set units
        Dim units As String
        ' Maps the unit radio buttons in the same way, falling back to Mils when opUnit0–opUnit3
        ' are all unchecked.
        If opUnit0.Checked Then
            units = "Normal"
        ElseIf opUnit1.Checked Then
            units = "Quadrant"
        ElseIf opUnit2.Checked Then
            units = "Degree"
        ElseIf opUnit3.Checked Then
            units = "Grad"
        Else
            units = "Mils"
        End If

        'Set line and arc density
        Dim linDensity As Integer = If(cmbLin.Text = "Default", 2, CInt(cmbLin.Text)) ' "Default": the entry's own 2
        ' Same rule as the line density: "Default" becomes 2, and a picked "8" becomes 8 through
        ' CInt.
        Dim angDensity As Integer = If(cmbAng.Text = "Default", 2, CInt(cmbAng.Text))

        'Create fields options
        Dim addInverseXY As Boolean = chkXY.Checked
        Dim addZM As Boolean = chkZM.Checked

        'Run the inverse on the input layer and write the result layer
        Dim result = outRun.CogoInverse(layerFullName, layResultName, addInverseXY, addZM, direction, units, linDensity, angDensity)

        'update Message output
        If result = 0 Then
            App.ResultStore.SaveResultPath(layResultName)
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Layer created successfully."
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Layer process failed."
        End If
        ' The result dialog opens modally at the wizard's top-left corner with the wizard's owner,
        ' so Close and Dispose run only after the user dismisses it.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()
    End Sub


    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Editing the combo text directly re-runs the Finish checks, just as selecting a list item
    ''' does.
    ''' </summary>
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        enableFinish()
    End Sub

    ''' <summary>
    ''' Every change to the output box, including changes made in code, re-checks whether Finish may
    ''' be enabled.
    ''' </summary>
    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        enableFinish()
    End Sub

    ''' <summary>
    ''' Checks three conditions in order and stops at the first failure, so only one message ever
    ''' shows: blank input and blank output together report just "Input Layer is not provided".
    ''' </summary>
    Private Sub enableFinish()
        'Check for empty input layer text box
        Dim lFullName As String = cmbLay.Text
        Dim trimed As String = Trim(lFullName)
        If trimed.Length = 0 Then
            labMessage.Text = "Input Layer is not provided"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        'Check if the input layer path is valid.
        If Not App.PathValidator.IsValidPath(lFullName, App.StringTable.Lookup(1586)) Then
            labMessage.Text = "Layer provided does not exist"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' Check if the text box is empty for output layer.
        Dim result As String = txtResult.Text
        Dim trimResult As String = Trim(result)
        If trimResult.Length = 0 Then
            labMessage.Text = "Result Layer is not provided"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' Enable finish.
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

    Private Sub CogoInverseWizard_TextChanged(sender As Object, e As EventArgs)
        enableFinish()
    End Sub

    ''' <summary>
    ''' Fills cmbLay with the layers returned for layTypeList; a Nothing or empty collection leaves
    ''' the combo unchanged, and errors are shown rather than raised.
    ''' </summary>
    Private Sub PopulateInputLayerList()
        ' Populate list box with the available input layers
        Dim inLayers As Collection = New Collection
        Try
            ' Update input layer name.
            inLayers = App.LayerService.LoadLayers(layTypeList)
            If inLayers Is Nothing Then Exit Sub
            If inLayers.Count > 0 Then
                Dim inLayCount As Int32 = inLayers.Count
                ' VB Collection indexes start at 1, so the loop runs 1 to Count rather than 0 to
                ' Count - 1.
                For indx1 As Int32 = 1 To inLayCount
                    cmbLay.Items.Add(inLayers(indx1))
                Next
            End If


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub OppVertBuffer_CheckedChanged(sender As Object, e As EventArgs) Handles opType0.CheckedChanged

    End Sub

    ''' <summary>
    ''' One handler for all four direction buttons shows the checked button's Tag in labDirType,
    ''' with opType3 as the fallback; each Tag must be set, since ToString is called on it.
    ''' </summary>
    Private Sub opType0_Click(sender As Object, e As EventArgs) Handles opType0.Click, opType1.Click, opType2.Click, opType3.Click
        If opType0.Checked Then
            labDirType.Text = opType0.Tag.ToString
        ElseIf opType1.Checked Then
            labDirType.Text = opType1.Tag.ToString
        ElseIf opType2.Checked Then
            labDirType.Text = opType2.Tag.ToString
        Else
            labDirType.Text = opType3.Tag.ToString
        End If
    End Sub


End Class
