Imports GeoCore
Imports GeoCore.Tools
Imports App

Imports AlneRix

''' <summary>
''' Wizard form for the spider diagram run. Finish is enabled only after checkFinish passes every
''' check, and checkFinish runs again whenever a layer name, the output name or the tolerance
''' changes.
''' </summary>
Public Class SpiderDiagramWizard

    ''' <summary>
    ''' Field initializers run before the constructor body, so App.AppContext.Workspace must already
    ''' be available when this form is created.
    ''' </summary>
    Private _helpFileName As String = App.AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)
    Dim _acceptedGeoTypeSource As List(Of GeoType)
    Dim _acceptedGeoTypeRefer As List(Of GeoType)

    ''' <summary>
    ''' InitializeComponent must come first because helpBrowser and labMessage are used below. Both
    ''' accepted type lists must also be built before the combos are filled, since they are passed
    ''' to LoadLayers.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        'click on hyperlink to get help in the Help Tab
        Dim helpFile As String = StringTable.Lookup(26263) & Me._helpFileName & StringTable.Lookup(51159)
        Me.helpBrowser.Navigate(helpFile)

        'define accepted source layer(s) for centroid point
        Me._acceptedGeoTypeSource = New List(Of GeoType)
        ' Keep this list in step with AcceptGeoTypePoint, which filters the file dialog for the
        ' same layer.
        Me._acceptedGeoTypeSource.Add(GeoType.Point)

        'accepted reference layers geometries
        Me._acceptedGeoTypeRefer = New List(Of GeoType)
        ' Keep this list in step with AcceptReferGeoType, which filters the reference file dialog.
        Me._acceptedGeoTypeRefer.Add(GeoType.Point)
        Me._acceptedGeoTypeRefer.Add(GeoType.Polyline)
        Me._acceptedGeoTypeRefer.Add(GeoType.Polygon)
        Me._acceptedGeoTypeRefer.Add(GeoType.Polygon)

        'start with blank message label
        Me.labMessage.Text = ""

        Me.fillCombInLay()
        Me.fillCombRefLayer()

    End Sub

    ''' <summary>
    ''' Fills cmbLay with the loaded layers of the accepted source types. When LoadLayers returns
    ''' Nothing or throws, the combo stays as it is and nothing is reported.
    ''' </summary>
    Private Sub fillCombInLay()
        Dim layNames As New Collection

        Try
            ' fill 
            layNames = LayerService.LoadLayers(Me._acceptedGeoTypeSource)

            If layNames Is Nothing Then Exit Sub

            If layNames.Count > 0 Then
                ' The VB Collection is 1-based, so the loop runs from 1 to Count inclusive.
                For i = 1 To layNames.Count
                    Me.cmbLay.Items.Add(layNames.Item(i))
                Next
            End If

        Catch exp As Exception
            Exit Sub
        End Try
    End Sub

    Private Sub fillCombRefLayer()
        Dim layNames As New Collection

        Try
            ' fill 
            layNames = LayerService.LoadLayers(Me._acceptedGeoTypeRefer)

            If layNames Is Nothing Then Exit Sub

            If layNames.Count > 0 Then
                For i = 1 To layNames.Count
                    Me.cmbRefLay.Items.Add(layNames.Item(i))
                Next
            End If

        Catch exp As Exception
            Exit Sub
        End Try
    End Sub


    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click

        Try
            Dim selectLayerName As String
            Dim selectedItem As GeoCore.GeoFileItem

            'get input dialog path
            Dim tmpInDialog = New ValbeLix()
            Dim inpPath As String = AppGlobals.Settings.inputDialogPath
            tmpInDialog.SetPath(inpPath)

            'filter the layers in the dialog bay accepting only GeoTypePoint
            Dim accepted As Predicate(Of FileItem) = AddressOf AcceptGeoTypePoint

            'assign filter to the openFDialog
            tmpInDialog.Filter = accepted

            'open
            tmpInDialog.ShowDialog()

            'get selected feature name based on geofiletype
            selectedItem = tmpInDialog.GeoFileItem

            ' A cancelled dialog returns no item. The combo and the saved dialog path then stay
            ' unchanged.
            If selectedItem Is Nothing Then Exit Sub

            selectLayerName = selectedItem.FullFeatureName

            ' For a Vector item the full file name itself is kept as the next start path. For
            ' every other type only its folder is kept.
            If selectedItem.FileType = GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = selectedItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(selectedItem.FullFileName)
            End If

            'fill layers combo in combo
            Me.cmbLay.Items.Add(selectLayerName)
            ' The new name was appended last, so Count - 1 selects it. Picking the same layer
            ' twice adds a second entry.
            Dim itemsCount As Integer = Me.cmbLay.Items.Count() - 1

            ' Changing the selection changes the combo text, which also raises cmbLay_TextChanged
            ' and so runs checkFinish.
            Me.cmbLay.SelectedIndex = itemsCount

            'check if Ok for finish
            Me.checkFinish()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub


    ' only the items with GeoType.Point are filtered - for source layer
    Private Function AcceptGeoTypePoint(ByVal fileItem As Tools.FileItem) As Boolean

        Return (fileItem.GeoItem.GeoType = GeoCore.GeoType.Point)

    End Function

    ' only files with FileType as GeoFileType.FileGDB or GeoFileType.Shapefile are filtered - for output layer
    Private Function AcceptGeoFileTypeVector(ByVal fileItem As Tools.FileItem) As Boolean

        Return (fileItem.GeoItem.FileType = GeoCore.GeoFileType.FileGDB) Or (fileItem.GeoItem.FileType = GeoCore.GeoFileType.Shapefile)

    End Function


    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click

        Try
            'check and fill target layer
            If Me.cmbLay.Text = String.Empty Then
                MsgBox(StringTable.Lookup(45380), , StringTable.Lookup(10131))
                Exit Sub
            End If

            Dim resFullFileName As String

            'get output dialog path
            Dim tmpOutDialog = New ValbeLix()
            Dim outPath As String = AppGlobals.Settings.outputDialogPath
            tmpOutDialog.SetPath(outPath)

            'filter layers in the save dialog accepting only vector file types
            Dim accepted As Predicate(Of FileItem) = AddressOf Me.AcceptGeoFileTypeVector
            tmpOutDialog.Filter = accepted

            'call Save method
            Dim selectedItem As GeoCore.GeoFileItem = tmpOutDialog.Save()

            Dim outFullFileName As String

            ' When the save dialog returns nothing, the name is blanked and that empty name still
            ' goes through BuildResultPath below.
            If selectedItem IsNot Nothing Then

                'get the output layer name based on the geofiletype
                If selectedItem.FileType = GeoFileType.FileGDB Then
                    outFullFileName = selectedItem.FullFeatureName
                    'assign the output path to the output dialog path
                    AppGlobals.Settings.outputDialogPath = selectedItem.FullFileName
                Else
                    outFullFileName = selectedItem.FullFileName
                    'assign the output path to the output dialog path
                    AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(selectedItem.FullFileName)
                End If


                ' check if name is valid
                Dim isValidName As Boolean = PathValidator.IsValidPath(outFullFileName, StringTable.Lookup(1586))
                ' The layer file check runs only for a name that passes IsValidPath. A file that
                ' fails the check blanks the name.
                If isValidName Then
                    Dim isValidFile As Boolean = LayerService.IsLayerFileValid(outFullFileName)
                    If Not isValidFile Then
                        MsgBox(StringTable.Lookup(45431) & outFullFileName)
                        outFullFileName = String.Empty
                    End If
                End If

            Else
                outFullFileName = String.Empty
            End If

            ' get unique FullName in case it already exists in the project
            resFullFileName = LayerService.BuildResultPath(outFullFileName)

            'fill outputlayer
            Me.txtResult.Text = resFullFileName

            'check if Ok for finish
            Me.checkFinish()


        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the output raises txtResult_TextChanged, and an empty output keeps Finish
            ' disabled.
            Me.txtResult.Text = String.Empty
        End Try

    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click

        Dim _cyvoVoOutRun As New AlneRix.CYVOVOOutRun(True)

        'use here JSON interface (constructor)
        _cyvoVoOutRun = New AlneRix.CYVOVOOutRun(True, StringTable.Lookup(23134))

        'define parameters for the function in CYVOVOAlgo
        Dim _pInLayName As String = Me.cmbLay.Text
        Dim _referLayName As String = Me.cmbRefLay.Text
        Dim _pOutLayName As String = Me.txtResult.Text
        Dim _errMsg As String = ""
        Dim _toleranceDist As Double
        Dim _keepSourceSref As Boolean

        'check the existence of input and reference layers
        If (Not InputValidator.CheckLayerSelection(_pInLayName, _errMsg, _referLayName)) Then

            'write results of a test on the existence of the layers
            App.AppContext.MainForms.ResultDialog.labRes.Text = _errMsg

            'Show to the user the form of results
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            ' The shared ResultDialog opens at the wizard's top-left corner. It takes the wizard's
            ' owner because the wizard closes right after it.
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

            Dim res As DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog()

            Me.Close()

            'exit from the tool 
            Exit Sub

        End If

        Try

            ' checkFinish has already required a numeric tolerance above zero before Finish could
            ' be enabled.
            _toleranceDist = Convert.ToDouble(Me.txtTolerance.Text)
            _keepSourceSref = Me.chkKeepSourceSref.Checked

            'call CYVOVOAlgo function
            Dim rc As Integer = _cyvoVoOutRun.SpiderDiagram(_pInLayName, _referLayName, _pOutLayName, _toleranceDist, _keepSourceSref)

            ' A return code of 0 is the only one treated as success. Only then is the output path
            ' stored; any other code clears ResultStore.ResultPath.
            If rc = 0 Then

                'If the result is OK store the output layer path
                ResultStore.SaveResultPath(_pOutLayName)

                'write results of processing
                App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)

            Else

                'reset the result path cause it is not deleted
                ResultStore.ResultPath = ""

                'write results of processing
                App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)

            End If

            'Show to the user the the form of results
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

            Dim res As DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog()

            Me.Close()

            'exit from the tool 
            Exit Sub

        Catch exp As Exception
            MsgBox(exp.Message)
        End Try

    End Sub


    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click

        Me.Close()

    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged

        'check if Ok for finish
        Me.checkFinish()

    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged

        'check if Ok for finish
        Me.checkFinish()

    End Sub


    ' check if everything is OK to enable the finish button
    Private Sub checkFinish()

        'check input layer
        Dim inLayName As String = Me.cmbLay.Text

        ' The checks run in a fixed order and stop at the first failure. That order decides which
        ' message the user sees, and every failure disables Finish.
        If Trim(inLayName).Length = 0 Then
            Me.labMessage.Text = StringTable.Lookup(45692)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        'check validity of In layer Name
        If Not PathValidator.IsValidPath(inLayName, StringTable.Lookup(1586)) Then
            Me.labMessage.Text = "Unvalid name for input layer. Adjust value..."
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        'check outResult is empty and in case show it
        Dim outResult As String = Me.txtResult.Text

        If Trim(outResult).Length = 0 Then
            Me.labMessage.Text = StringTable.Lookup(45796)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        'check reference layer
        Dim refLayName As String = Me.cmbRefLay.Text

        ' The units label is updated only once both layer names pass. Because this happens before
        ' the tolerance check, the units show even while the tolerance is still invalid.
        If Trim(cmbRefLay.Text).Length = 0 Then
            Me.labMessage.Text = "First select a reference layer..."
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        'check validity of reference layer Name
        If Not PathValidator.IsValidPath(refLayName, StringTable.Lookup(1586)) Then
            Me.labMessage.Text = "Unvalid name for reference layer. Adjust value..."
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        'check Units
        If chkKeepSourceSref.Checked Then
            ' Units come from the input layer when the computation keeps the source SRS, and from
            ' the reference layer otherwise.
            Me.lblUnits.Text = LayerService.GetLayerSrefLinearUnits(inLayName)
        Else
            Me.lblUnits.Text = LayerService.GetLayerSrefLinearUnits(refLayName)
        End If

        'check distance tolerance
        If IsNumeric(Trim(Me.txtTolerance.Text)) Then
            Dim valNum As Double = Convert.ToDouble(Trim(Me.txtTolerance.Text))
            ' Zero and negative values are rejected. For example, "0" and "-5" keep Finish
            ' disabled, while "2.5" passes.
            If valNum <= 0 Then
                Me.labMessage.Text = StringTable.Lookup(47655)
                Me.cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            Me.labMessage.Text = StringTable.Lookup(47655)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        'Remove message label and enable the finish button
        Me.labMessage.Text = ""
        ' This point is reached only when every check above has passed.
        Me.cmdFinish.Enabled = True


    End Sub

    Private Sub cmdRefLayer_Click(sender As Object, e As EventArgs) Handles cmdRefLayer.Click

        Try
            Dim selectLayerName As String
            Dim selectedItem As GeoCore.GeoFileItem

            'get input dialog path
            Dim tmpInDialog = New ValbeLix()
            Dim inpPath As String = AppGlobals.Settings.inputDialogPath
            tmpInDialog.SetPath(inpPath)

            'filter the layers in the dialog accepting only reference geometry types
            Dim accepted As Predicate(Of FileItem) = AddressOf AcceptReferGeoType
            tmpInDialog.Filter = accepted

            'open
            tmpInDialog.ShowDialog()

            'get selected feature name based on geofiletype
            selectedItem = tmpInDialog.GeoFileItem

            If selectedItem Is Nothing Then Exit Sub

            selectLayerName = selectedItem.FullFeatureName

            If selectedItem.FileType = GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = selectedItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(selectedItem.FullFileName)
            End If

            Me.cmbRefLay.Items.Add(selectLayerName)
            Dim itemsCount As Integer = Me.cmbRefLay.Items.Count() - 1

            Me.cmbRefLay.SelectedIndex = itemsCount

            'check if Ok for finish
            Me.checkFinish()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Function AcceptReferGeoType(ByVal fileItem As Tools.FileItem) As Boolean

        ' This accepts the same four types as _acceptedGeoTypeRefer.
        Return (fileItem.GeoItem.GeoType = GeoCore.GeoType.Point Or fileItem.GeoItem.GeoType = GeoCore.GeoType.Polyline Or _
                fileItem.GeoItem.GeoType = GeoCore.GeoType.Polygon Or fileItem.GeoItem.GeoType = GeoCore.GeoType.Polygon)

    End Function

    Private Sub cmbRefLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRefLay.SelectedIndexChanged


    End Sub


    Private Sub cmbRefLay_TextChanged(sender As Object, e As EventArgs) Handles cmbRefLay.TextChanged

        'check if Ok for finish
        Me.checkFinish()

    End Sub

    Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress

        Dim pTxt As System.Windows.Forms.TextBox = CType(sender, TextBox)
        Dim pChar As Char = e.KeyChar
        ' Setting Handled to True drops the typed character, so the return value of FilterKeyChar
        ' decides whether the key reaches the box.
        e.Handled = NativeMethods.FilterKeyChar(pTxt, pChar, False)

    End Sub

    Private Sub txtTolerance_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged

        'check if Ok for finish
        Me.checkFinish()

    End Sub

    ''' <summary>
    ''' This repeats only the units step of checkFinish and never touches Finish or labMessage. It
    ''' does nothing while either layer name is empty or invalid.
    ''' </summary>
    Private Sub chkKeepSourceSref_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkKeepSourceSref.CheckedChanged

        Try

            'check srs units
            If Trim(cmbLay.Text).Length = 0 Or Trim(cmbRefLay.Text).Length = 0 Then

                Exit Sub

            Else

                'verify if the input variables in Form allow to go further
                Dim inLayName As String = Me.cmbLay.Text
                Dim referLayName As String = Me.cmbRefLay.Text

                'check validity of In layer Name
                If Not PathValidator.IsValidPath(inLayName, StringTable.Lookup(1586)) Then
                    Exit Sub
                End If

                'check validity of reference layer Name
                If Not PathValidator.IsValidPath(referLayName, StringTable.Lookup(1586)) Then
                    Exit Sub
                End If

                'then use inputLayerString validity
                If Me.chkKeepSourceSref.Checked Then

                    Me.lblUnits.Text = LayerService.GetLayerSrefLinearUnits(inLayName)

                Else

                    Me.lblUnits.Text = LayerService.GetLayerSrefLinearUnits(referLayName)

                End If

            End If

        Catch exp As Exception
        End Try

    End Sub

End Class
