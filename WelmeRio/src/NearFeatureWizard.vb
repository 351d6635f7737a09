' Runs a wizard form that collects an input layer, a reference layer, an output path and a
' tolerance, passes them to a near-feature operation, and reports the outcome in a shared result
' dialog. Both layer combo boxes are prefilled from LayerService using the same four geometry
' types. The user can add more layers by browsing with a file dialog, whose last folder is
' remembered in AppGlobals.Settings. Text changes in the two layer boxes, the output box and the
' tolerance box all call CheckGuiSettings, which is the only code that enables the Finish button.
' Finish checks the selection again, runs the operation, stores or clears the result path and
' closes the form.
Imports System.IO
Imports System.ComponentModel
Imports GeoCore
Imports GeoCore.Tools
Imports App

Public Class NearFeatureWizard

#Region "Private variables"
    ''' <summary>
    ''' Built for each form instance by appending a looked-up string to the workspace directory
    ''' path; the constructor wraps it in two more looked-up strings to form the address it gives
    ''' helpBrowser.
    ''' </summary>
    Private currentHelpPath As String = App.AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)
    ''' <summary>
    ''' Geometry types allowed for the input layer list; FillCmbLayers passes it to
    ''' LayerService.LoadLayers.
    ''' </summary>
    Dim inputTypeList As List(Of GeoType)
    ''' <summary>
    ''' Geometry types allowed for the reference layer list; FillCmbRefLayers passes it to
    ''' LayerService.LoadLayers.
    ''' </summary>
    Dim refTypeList As List(Of GeoType)
#End Region

#Region "Constructors"
    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim toGo As String = StringTable.Lookup(26263) & currentHelpPath & StringTable.Lookup(51266)
        helpBrowser.Navigate(toGo)
        ' Both type lists are built before FillCmbLayers and FillCmbRefLayers run, because each
        ' fill reads its list; both hold the same four types, so the two combo boxes start with
        ' the same layers.
        inputTypeList = New List(Of GeoType)
        inputTypeList.Add(GeoType.Point)
        inputTypeList.Add(GeoType.Multipoint)
        inputTypeList.Add(GeoType.Polyline)
        inputTypeList.Add(GeoType.Polygon)

        refTypeList = New List(Of GeoType)
        refTypeList.Add(GeoType.Point)
        refTypeList.Add(GeoType.Multipoint)
        refTypeList.Add(GeoType.Polyline)
        refTypeList.Add(GeoType.Polygon)

        labMessage.Text = ""

        FillCmbLayers()
        FillCmbRefLayers()
    End Sub
#End Region

#Region "Components"
    ''' <summary>
    ''' Any exception while loading is shown in a message box, and the list may be empty or partly
    ''' filled.
    ''' </summary>
    Private Sub FillCmbLayers()
        Dim layerList As New Collection
        Try
            layerList = LayerService.LoadLayers(inputTypeList)
            If Not layerList Is Nothing Then
                If layerList.Count > 0 Then
                    ' A VB Collection is 1-based, so the loop runs from 1 to Count inclusive and
                    ' appends the layers after any items already in the box, in the order
                    ' LayerService returns them.
                    For i As Integer = 1 To layerList.Count
                        cmbLay.Items.Add(layerList(i))
                    Next
                Else
                    ' No layers are loaded, do nothing.
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Works like FillCmbLayers but reads refTypeList and fills cmbRefLay; an exception is shown in
    ''' a message box and can leave the list partly filled.
    ''' </summary>
    Private Sub FillCmbRefLayers()
        Dim layerList As New Collection
        Try
            layerList = LayerService.LoadLayers(refTypeList)
            If Not layerList Is Nothing Then
                If layerList.Count > 0 Then
                    For i As Integer = 1 To layerList.Count
                        cmbRefLay.Items.Add(layerList(i))
                    Next
                Else
                    ' No layers are loaded, do nothing.
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region

#Region "Button events"
    ''' <summary>
    ''' Lets the user browse for an input layer that is not in the preloaded list; if the dialog
    ''' yields no GeoFileItem, the method returns and nothing changes.
    ''' </summary>
    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim outputFullName As String

            Dim outputGeoFileItem As GeoFileItem
            Dim eDialog As New ValbeLix
            Dim oPath As String = AppGlobals.Settings.inputDialogPath
            eDialog.SetPath(oPath)
            eDialog.Filter = AddressOf SelectGeoTypesIDialog
            eDialog.ShowDialog()
            outputGeoFileItem = eDialog.GeoFileItem

            If outputGeoFileItem Is Nothing Then
                Exit Sub
            End If

            outputFullName = outputGeoFileItem.FullFeatureName
            ' A shapefile is remembered by its file name, any other type by its containing folder;
            ' for example, a FullFileName of C:\data\x.gdb stores C:\data.
            If outputGeoFileItem.FileType = GeoFileType.Shapefile Then
                ' Shapefile
                AppGlobals.Settings.inputDialogPath = outputGeoFileItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(outputGeoFileItem.FullFileName)
            End If

            ' Update list
            cmbLay.Items.Add(outputFullName)
            ' Count - 1 is the index of the item just added; with two preloaded layers, the new
            ' one sits at index 2, and selecting it makes it cmbLay.Text.
            Dim itemCount As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = itemCount
            CheckGuiSettings()
        Catch oEx As Exception
            MsgBox(oEx.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Browse filter for the input dialog: it accepts only items whose geometry is point,
    ''' multipoint, polyline or polygon, the same set as inputTypeList.
    ''' </summary>
    Private Function SelectGeoTypesIDialog(ByVal item As FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoType.Point Or
               item.GeoItem.GeoType = GeoType.Multipoint Or
               item.GeoItem.GeoType = GeoType.Polyline Or
               item.GeoItem.GeoType = GeoType.Polygon
    End Function
    ''' <summary>
    ''' Save filter used by cmdResult_Click: it accepts only Shapefile or FileGDB items, whatever
    ''' their geometry type.
    ''' </summary>
    Private Function SelectGeoFilesIDialog(item As FileItem) As Boolean
        Return item.GeoItem.FileType = GeoFileType.Shapefile Or
               item.GeoItem.FileType = GeoFileType.FileGDB
    End Function

    ''' <summary>
    ''' Chooses the output location; if no input layer is chosen yet, a message is shown and neither
    ''' the output box nor the settings change.
    ''' </summary>
    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            ' Check input layer is provided
            If cmbLay.Text = String.Empty Then
                Dim answer = MsgBox(StringTable.Lookup(45380), , StringTable.Lookup(10131))
                Exit Sub
            End If

            ' Access to file dialog
            Dim outName As String
            Dim outputGeoFileItem As GeoFileItem
            Dim eDialog As New ValbeLix
            Dim oPath As String = AppGlobals.Settings.outputDialogPath
            eDialog.SetPath(oPath)
            eDialog.Filter = AddressOf SelectGeoFilesIDialog
            ' Save returns Nothing when the user picks nothing; the name then becomes empty and is
            ' still passed to BuildResultPath.
            outputGeoFileItem = eDialog.Save
            Dim outputFullName As String
            If Not outputGeoFileItem Is Nothing Then
                ' A shapefile target is named by its feature name and remembered by file name; any
                ' other type is named and remembered by its file path and folder.
                If outputGeoFileItem.FileType = GeoFileType.Shapefile Then
                    ' Shapefile
                    outputFullName = outputGeoFileItem.FullFeatureName
                    AppGlobals.Settings.outputDialogPath = outputGeoFileItem.FullFileName
                Else
                    outputFullName = outputGeoFileItem.FullFileName
                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(outputGeoFileItem.FullFileName)
                End If
                ' IsLayerFileValid is asked only about names that pass IsValidPath, and a failed
                ' answer clears the name after telling the user; a name that fails IsValidPath is
                ' kept as it is.
                If PathValidator.IsValidPath(outputFullName, StringTable.Lookup(1586)) Then
                    Dim isUserFile As Boolean = LayerService.IsLayerFileValid(outputFullName)
                    If Not isUserFile Then
                        Dim answer = MsgBox(StringTable.Lookup(45431) & outputFullName)
                        outputFullName = String.Empty
                    End If
                End If
            Else
                outputFullName = String.Empty
            End If
            ' txtResult gets whatever BuildResultPath makes of the name, including the empty case,
            ' and CheckGuiSettings then decides whether Finish is enabled.
            outName = LayerService.BuildResultPath(outputFullName)
            txtResult.Text = outName
            CheckGuiSettings()
        Catch ex As Exception
            Dim answer = MsgBox(ex.Message)
            ' Clearing the output box means the next CheckGuiSettings sees no output name and
            ' keeps Finish disabled.
            txtResult.Text = String.Empty
        End Try
    End Sub
    ''' <summary>
    ''' Runs the operation with the values currently on the form; if InputValidator rejects the
    ''' layer pair, its message is shown in the shared ResultDialog and the wizard closes without
    ''' running anything.
    ''' </summary>
    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        Dim geoHelper As New AlneRix.CYVOVOOutRun(True, StringTable.Lookup(23134))
        Dim inputName As String = cmbLay.Text
        Dim referenceName As String = cmbRefLay.Text
        Dim outputName As String = txtResult.Text
        Dim msg As String = ""

        If Not InputValidator.CheckLayerSelection(inputName, msg, referenceName) Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = msg
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            MyBase.Dispose()
            Exit Sub
        End If

        ' Finish is enabled only after CheckGuiSettings has seen a numeric tolerance above zero;
        ' for example, 0.5 passes, while 0 or -1 keeps the button off.
        Dim Tolerance As Double = Convert.ToDouble(txtTolerance.Text)
        Dim KeepSR As Boolean = chkKeepSourceSref.Checked

        Dim ok As Integer
        ' A return value of 0 is treated as success and any other value as failure.
        Dim compOut As Integer = geoHelper.NearFeature(inputName, referenceName, outputName, Tolerance, KeepSR)

        ' On success the output path is saved through ResultStore; on failure ResultPath is set to
        ' an empty string, so it holds no output path from this run.
        If compOut = 0 Then
            ResultStore.SaveResultPath(outputName)
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If

        ' The dialog is placed at this form's top-left corner and given the same owner, then shown
        ' modally; the wizard closes only after the dialog returns.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

        ok = App.AppContext.MainForms.ResultDialog.ShowDialog
        Me.Close()
        MyBase.Dispose()

    End Sub
    ''' <summary>
    ''' Closes without running the operation or touching ResultStore.
    ''' </summary>
    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
#End Region

#Region "Text box events"
    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        CheckGuiSettings()
    End Sub
    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        CheckGuiSettings()
    End Sub
    ''' <summary>
    ''' Checks the form in a fixed order and stops at the first problem, showing its message in
    ''' labMessage and disabling Finish: input layer blank or invalid, then output blank, then
    ''' reference layer blank or invalid, then tolerance. Finish is enabled and the message cleared
    ''' only when every check passes.
    ''' </summary>
    Private Sub CheckGuiSettings()
        Dim layName As String = cmbLay.Text
        If Trim(layName).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        Else
            If Not PathValidator.IsValidPath(layName, StringTable.Lookup(1586)) Then
                labMessage.Text = StringTable.Lookup(45737)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        ' The output name is only checked for being non-blank here, while both layer names must
        ' also pass IsValidPath.
        Dim resName As String = txtResult.Text
        If Trim(resName).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim refLayName As String = cmbRefLay.Text
        If Trim(cmbRefLay.Text).Length = 0 Then
            labMessage.Text = StringTable.Lookup(51033)
            cmdFinish.Enabled = False
            Exit Sub
        Else
            If Not PathValidator.IsValidPath(refLayName, StringTable.Lookup(1586)) Then
                labMessage.Text = StringTable.Lookup(51092)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        ' lblUnits shows the linear units of the spatial reference that applies: the input layer's
        ' when its reference is kept, otherwise the reference layer's. This runs before the
        ' tolerance check, so the units appear even when the tolerance is rejected.
        If chkKeepSourceSref.Checked Then
            lblUnits.Text = LayerService.GetLayerSrefLinearUnits(layName)
        Else
            lblUnits.Text = LayerService.GetLayerSrefLinearUnits(refLayName)
        End If

        ' A non-numeric value and a value of zero or less produce the same message; for example, "
        ' 2.5 " is accepted after trimming, while "0" and "abc" are not.
        If IsNumeric(Trim(txtTolerance.Text)) Then
            Dim tolVal As Double = Convert.ToDouble(Trim(txtTolerance.Text))
            If tolVal <= 0 Then
                labMessage.Text = StringTable.Lookup(47655)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            labMessage.Text = StringTable.Lookup(47655)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True

    End Sub

    ''' <summary>
    ''' Same flow as cmdInputLayer_Click but fills cmbRefLay; both buttons read and write
    ''' inputDialogPath, so browsing for one layer moves the start folder for the other.
    ''' </summary>
    Private Sub cmdRefLayer_Click(sender As Object, e As EventArgs) Handles cmdRefLayer.Click
        Try
            Dim outputFullName As String

            Dim outputGeoFileItem As GeoFileItem
            Dim eDialog As New ValbeLix
            Dim oPath As String = AppGlobals.Settings.inputDialogPath
            eDialog.SetPath(oPath)
            eDialog.Filter = AddressOf SelectGeoTypesRefDialog
            eDialog.ShowDialog()
            outputGeoFileItem = eDialog.GeoFileItem

            If outputGeoFileItem Is Nothing Then
                Exit Sub
            End If

            outputFullName = outputGeoFileItem.FullFeatureName
            If outputGeoFileItem.FileType = GeoFileType.Shapefile Then
                ' Shapefile
                AppGlobals.Settings.inputDialogPath = outputGeoFileItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(outputGeoFileItem.FullFileName)
            End If

            ' Update list
            cmbRefLay.Items.Add(outputFullName)
            Dim itemCount As Integer = cmbRefLay.Items.Count - 1
            cmbRefLay.SelectedIndex = itemCount
            CheckGuiSettings()
        Catch oEx As Exception
            MsgBox(oEx.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Accepts the same four geometry types as SelectGeoTypesIDialog, matching refTypeList.
    ''' </summary>
    Private Function SelectGeoTypesRefDialog(ByVal item As FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoType.Point Or
               item.GeoItem.GeoType = GeoType.Multipoint Or
               item.GeoItem.GeoType = GeoType.Polyline Or
               item.GeoItem.GeoType = GeoType.Polygon
    End Function
    Private Sub cmbRefLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRefLay.SelectedIndexChanged

    End Sub

    Private Sub cmbRefLay_TextChanged(sender As Object, e As EventArgs) Handles cmbRefLay.TextChanged
        CheckGuiSettings()
    End Sub

    ''' <summary>
    ''' Each key press goes to NativeMethods.FilterKeyChar; when it returns True the key is marked
    ''' handled and the character does not reach the box.
    ''' </summary>
    Private Sub txtTolerance_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim tbox As TextBox = CType(sender, TextBox)
        Dim c As Char = e.KeyChar
        e.Handled = NativeMethods.FilterKeyChar(tbox, c, False)
    End Sub

    Private Sub txtTolerance_TextChanged(sender As Object, e As EventArgs) Handles txtTolerance.TextChanged
        CheckGuiSettings()
    End Sub

    ''' <summary>
    ''' Updates only lblUnits when the checkbox changes, and only when both layer names are
    ''' non-blank and pass IsValidPath; it does not call CheckGuiSettings, and an exception leaves
    ''' the label with its previous text.
    ''' </summary>
    Private Sub chkKeepSourceSref_CheckedChanged(sender As Object, e As EventArgs) Handles chkKeepSourceSref.CheckedChanged
        Try
            If Trim(cmbLay.Text).Length = 0 Or Trim(cmbRefLay.Text).Length = 0 Then
                Exit Sub
            Else
                Dim layName As String = cmbLay.Text
                Dim refLayName As String = cmbRefLay.Text
                If PathValidator.IsValidPath(layName, StringTable.Lookup(1586)) Then
                    If PathValidator.IsValidPath(refLayName, StringTable.Lookup(1586)) Then
                        If chkKeepSourceSref.Checked Then
                            lblUnits.Text = LayerService.GetLayerSrefLinearUnits(layName)
                        Else
                            lblUnits.Text = LayerService.GetLayerSrefLinearUnits(refLayName)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
