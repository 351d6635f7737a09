' A dialog that collects a polyline input layer, an output layer and an optional force-close
' tolerance, then runs a polylines-to-polygons conversion and reports the outcome. The constructor
' loads a help page and fills the layer combo from already loaded layers of the accepted type. The
' input and result buttons open file dialogs, remember the last folders in the shared settings and
' write the chosen names into the combo and result box. Every edit, selection or checkbox change
' runs setMessage, which is the only place that enables or disables the Finish button. Finish runs
' the conversion, records or clears the result path, shows the shared result dialog and then
' closes and disposes this form.
Imports GeoCore.Tools
Imports GeoCore
Imports AlneRix
Imports App

Public Class PolylinesToPolygonsWizard

    ''' <summary>
    ''' Built once when the form is created, from the workspace directory; the constructor wraps it
    ''' between two looked-up strings to form the address given to the help browser.
    ''' </summary>
    Private helpURI As String = App.AppContext.Workspace.Info.DirectoryPath + "\Tools\Help_Dissolve_Class.html"
    ''' <summary>
    ''' Geometry types passed to LayerService.LoadLayers; the constructor adds only Polyline, so the
    ''' combo starts with polyline layers only.
    ''' </summary>
    Private validLayers As List(Of GeoType)

    Public Sub New()
        InitializeComponent()

        Dim uriString As String = StringTable.Lookup(26263) + helpURI + StringTable.Lookup(56813)
        helpBrowser.Navigate(uriString)

        validLayers = New List(Of GeoType)
        validLayers.Add(GeoType.Polyline)

        Me.labMessage.Text = ""

        fillCombo()

    End Sub

    ''' <summary>
    ''' Appends each returned layer name to the combo. The Collection is 1-based, so the loop runs
    ''' from 1 to Count. A Nothing or empty result leaves the combo unchanged, and any exception is
    ''' shown in a message box, keeping whatever items were already added.
    ''' </summary>
    Private Sub fillCombo()
        Dim layNames As New Collection

        Try

            layNames = LayerService.LoadLayers(validLayers)

            If Not layNames Is Nothing Then
                Select Case layNames.Count
                    Case Is > 0
                        Dim i As Integer
                        For i = 1 To layNames.Count
                            LayerComboBox.Items.Add(layNames(i))
                        Next
                End Select
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' If the dialog returns no item, the method exits and nothing changes. For a FileGDB item the
    ''' full file name itself is stored as the next start path; for any other type its folder is
    ''' stored, e.g. "C:\data\roads.shp" gives "C:\data".
    ''' </summary>
    Private Sub cmdInputLayer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdInputLayer.Click
        ' chooses and opens a layer

        Try

            Dim layerName As String
            Dim idx As Integer

            'Select and open layer (Postgis o local file)
            Dim fDialog As New ValbeLix
            Dim prevPath As String = AppGlobals.Settings.inputDialogPath
            fDialog.SetPath(prevPath)
            fDialog.Filter = AddressOf FileFilterIn
            fDialog.ShowDialog()
            Dim fI As GeoFileItem = fDialog.GeoFileItem
            If fI Is Nothing Then Exit Sub

            layerName = fI.FullFeatureName

            'Save the current settings
            If fI.FileType = GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = fI.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(fI.FullFileName)
            End If

            ' The new name is appended without a duplicate check, so it sits at index Count - 1;
            ' selecting it sets the combo text that setMessage validates.
            Me.LayerComboBox.Items.Add(layerName)
            idx = Me.LayerComboBox.Items.Count - 1
            LayerComboBox.SelectedIndex = idx
            setMessage()

        Catch ex As Exception
            'Select and open failed 
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Dialog predicate: true only for items whose geometry type is Polyline.
    ''' </summary>
    Private Function FileFilterIn(ByVal item As FileItem) As Boolean
        Return (item.GeoItem.GeoType = GeoType.Polyline)
    End Function

    ''' <summary>
    ''' Save-dialog predicate: true only for FileGDB or Shapefile targets.
    ''' </summary>
    Private Function FileFilterOut(ByVal item As FileItem) As Boolean
        Return (item.GeoItem.FileType = GeoFileType.FileGDB Or _
                                    item.GeoItem.FileType = GeoFileType.Shapefile)
    End Function

    ''' <summary>
    ''' A result can be chosen only after an input layer is set. For a FileGDB target the name is
    ''' the file name, a looked-up separator and the layer name; for other targets it is the file
    ''' path alone.
    ''' </summary>
    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdResult.Click
        Try

            If Me.LayerComboBox.Text = String.Empty Then
                MsgBox("Pleas select a polyline layer", MsgBoxStyle.OkOnly, "Select layer")
                Return
            End If

            Dim choice As Boolean
            Dim fDialog As New ValbeLix
            Dim prevPath As String = AppGlobals.Settings.outputDialogPath
            fDialog.SetPath(prevPath)
            fDialog.Filter = AddressOf FileFilterOut
            Dim saveItem As GeoFileItem = fDialog.Save

            'Define the new layer name
            Dim layerName As String

            If Not saveItem Is Nothing Then
                If saveItem.FileType = GeoFileType.FileGDB Then
                    'In formato DB devo prendere il nome della tabella o della view scelta
                    layerName = saveItem.FullFileName + StringTable.Lookup(5310) + saveItem.LayerName
                    AppGlobals.Settings.outputDialogPath = saveItem.FullFileName
                Else
                    layerName = saveItem.FullFileName
                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(saveItem.FullFileName)
                End If

                ' When the path fails validation, the name is kept and passed on without the
                ' existence check. When the check returns False, the user is told the layer exists
                ' and the name is cleared.
                If PathValidator.IsValidPath(layerName, False) Then
                    choice = LayerService.IsLayerFileValid(layerName)
                    If choice = False Then
                        Dim msgResult As MsgBoxResult
                        msgResult = MsgBox("Layer already exists : " & layerName)
                        layerName = String.Empty
                    End If
                End If
            Else
                ' A cancelled dialog also gives an empty name, which still goes through
                ' BuildResultPath.
                layerName = String.Empty
            End If

            'Define the label
            Dim txtLay As String = LayerService.BuildResultPath(layerName)

            Me.txtResult.Text = txtLay

            ' Called directly as well, so the Finish state is refreshed even when the result text
            ' did not change and TextChanged did not fire.
            setMessage()

        Catch ex As Exception
            Dim msg As MsgBoxResult
            msg = MsgBox(ex.Message)
            ' Clearing the result box leaves no result layer selected, so Finish stays disabled.
            Me.txtResult.Text = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Tolerance falls back to 0 for non-numeric text. setMessage allows that only while chkForce
    ''' is unchecked, because a checked box needs a positive number.
    ''' </summary>
    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFinish.Click
        'Call polylinesToPolygon
        Dim cyvovoRunner As CYVOVOOutRun = New CYVOVOOutRun(True, StringTable.Lookup(23134))
        Dim lineFC As String = LayerComboBox.Text
        Dim polygonFc As String = txtResult.Text
        Dim forceClose As Boolean = chkForce.Checked
        Dim tolerance As Double = 0
        If IsNumeric(txtTolerance.Text) Then
            tolerance = CType(txtTolerance.Text, Double)
        End If

        Dim runResult As Integer = cyvovoRunner.PolylinesToPolygons(lineFC, polygonFc, True, forceClose, tolerance)

        ' A return code of 0 is treated as success: the output path is saved; any other code
        ' clears the stored result path.
        If runResult = 0 Then
            'ok, success!
            ResultStore.SaveResultPath(polygonFc)
            App.AppContext.MainForms.ResultDialog.labRes.Text = " Polygon layer created in the Table of contents of the current project "
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = " Polygon layer not created, Check inputs and Retry "
        End If

        ' The shared result dialog opens at this form's top-left corner with the same owner. It is
        ' shown modally, and this form is closed and disposed afterwards whatever the outcome.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

        Dim msgres As DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog

        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub LayerComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LayerComboBox.SelectedIndexChanged

    End Sub

    Private Sub LayerComboBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LayerComboBox.TextChanged
        setMessage()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtResult.TextChanged
        setMessage()
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order, and the first failure sets the message, disables Finish and
    ''' stops. Only when every check passes is the message cleared and Finish enabled. The result
    ''' path is checked only for being non-blank.
    ''' </summary>
    Private Sub setMessage()

        Dim inputLayer As String = Me.LayerComboBox.Text

        If (Trim(inputLayer).Length = 0) Then
            Me.labMessage.Text = "Select a polylines layer"
            cmdFinish.Enabled = False
            Return
        End If

        Dim outputLayer As String = Me.txtResult.Text

        If Not PathValidator.IsValidPath(inputLayer, False) Then
            Me.labMessage.Text = "Invalid Polylines layer name"
            cmdFinish.Enabled = False
            Return
        End If

        If (Trim(outputLayer).Length = 0) Then
            Me.labMessage.Text = "Select a result layer"
            cmdFinish.Enabled = False
            Return
        End If

        ' Tolerance is checked only while force-close is ticked: "" asks for a value, "abc" asks
        ' for a number, "0" or "-2" is rejected as not positive, and "0.5" passes.
        If chkForce.Checked Then
            If Trim(txtTolerance.Text).Length = 0 Then
                Me.labMessage.Text = "Specify a tolerance distance"
                cmdFinish.Enabled = False
                Exit Sub
            End If
            If IsNumeric(txtTolerance.Text) Then
                Dim tolerance As Double = Convert.ToDouble(txtTolerance.Text)
                If tolerance <= 0 Then
                    Me.labMessage.Text = "Tolerance distance has to be positive"
                    cmdFinish.Enabled = False
                    Exit Sub
                End If
            Else
                Me.labMessage.Text = "Insert a number value to have a tolerance distance"
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        Me.labMessage.Text = ""
        cmdFinish.Enabled = True

    End Sub

    ''' <summary>
    ''' The tolerance group is shown only while force-close is ticked, and validation reruns because
    ''' the tolerance rule depends on the box.
    ''' </summary>
    Private Sub chkForce_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkForce.CheckedChanged
        If chkForce.Checked Then
            ToleranceGroup.Visible = True
        Else
            ToleranceGroup.Visible = False
        End If

        setMessage()
    End Sub

    Private Sub txtTolerance_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtTolerance.TextChanged
        setMessage()
    End Sub

    Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim sender_textbox As TextBox = CType(sender, TextBox)
        Dim kkc As Char = e.KeyChar
        ' The filter's return value becomes Handled, so a True result drops the typed character
        ' before it reaches the box.
        e.Handled = NativeMethods.FilterKeyChar(sender_textbox, kkc, False)
    End Sub


End Class
