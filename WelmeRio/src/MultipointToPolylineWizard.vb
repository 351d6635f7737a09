' Collects a multipoint input layer and an output destination, then converts the multipoints to
' polylines and reports the outcome. The constructor points the embedded help browser at a help
' page, limits layer loading to multipoint geometry and fills the layer combo box. Both browse
' buttons open a file dialog narrowed by a predicate, save the chosen folder or geodatabase in
' application settings, and fill the combo box or the result text box. Every change to either
' field runs checkRunning, which alone enables the finish button. Finishing runs the conversion,
' records the result path on success and shows the shared result dialog where this form sits.
Imports System.IO

Public Class MultipointToPolylineWizard

    ''' <summary>
    ''' Field initializers run before the constructor body, so this folder is ready when New builds
    ''' the help link.
    ''' </summary>
    Dim helpDir As String = App.AppContext.Workspace.Info.DirectoryPath & App.StringTable.Lookup(44614)
    ''' <summary>
    ''' Geometry filter handed to LoadLayers; it holds only Multipoint, so only multipoint layers
    ''' are offered.
    ''' </summary>
    Private listGeoTypes As List(Of GeoCore.GeoType)

    Public Sub New()

        ' Этот вызов является обязательным для конструктора форм Windows Form.
        InitializeComponent()

        Dim helpLink As String = App.StringTable.Lookup(26263) & helpDir & App.StringTable.Lookup(58560)
        helpBrowser.Navigate(helpLink)

        ' Must be filled before fillComponentsByLayerFromGDB runs, because that method passes it
        ' to LoadLayers.
        listGeoTypes = New List(Of GeoCore.GeoType)
        listGeoTypes.Add(GeoCore.GeoType.Multipoint)

        labMessage.Text = ""

        fillComponentsByLayerFromGDB()

    End Sub



    '-------------------------------------------------------------------   
    Private Sub fillComponentsByLayerFromGDB()
        Dim coll As New Collection
        ' Any exception while loading is shown in a message box, and the dialog still opens with
        ' whatever layers were added before the failure.
        Try

            coll = App.LayerService.LoadLayers(listGeoTypes)

            If coll IsNot Nothing Then
                ' A VB Collection is 1-based, so the loop runs from 1 to Count, and an empty
                ' collection adds nothing.
                Select Case coll.Count
                    Case > 0
                        For i = 1 To coll.Count
                            cmbLay.Items.Add(coll(i))
                        Next i
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    '-------------------------------------------------------------------

    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click

        Try
            Dim dlg As New GeoCore.Tools.ValbeLix

            Dim dlgPath As String = App.AppGlobals.Settings.inputDialogPath
            dlg.SetPath(dlgPath)

            ' The dialog lists only items whose geometry type is Multipoint.
            Dim filt As Predicate(Of GeoCore.Tools.FileItem) = AddressOf fres1_2
            dlg.Filter = filt

            Dim res As DialogResult = dlg.ShowDialog
            Dim geoItem As GeoCore.GeoFileItem = dlg.GeoFileItem

            ' Nothing chosen leaves the combo box and the saved start path untouched.
            If geoItem Is Nothing Then Return

            Dim layName As String = geoItem.FullFeatureName

            ' A file geodatabase keeps its full name as the next start path, while other files
            ' keep only their parent directory.
            If geoItem.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = geoItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(geoItem.FullFileName)
            End If

            ' The name is appended even if already listed, then selected, so cmbLay.Text changes
            ' and TextChanged also calls checkRunning.
            cmbLay.Items.Add(layName)

            Dim pos As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = pos

            checkRunning()

        Catch ex As Exception
            Dim res As MsgBoxResult = MsgBox(ex.Message)

        End Try
    End Sub

    '-----------------------------------------------------
    Private Function fres1_2(f As GeoCore.Tools.FileItem) As Boolean
        Return f.GeoItem.GeoType = GeoCore.GeoType.Multipoint
    End Function

    '-----------------------------------------------------
    Private Function fres2(f As GeoCore.Tools.FileItem) As Boolean
        ' Only file geodatabase or DXF targets are offered; Or evaluates both comparisons, which
        ' gives the same result here.
        Return f.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or f.GeoItem.FileType = GeoCore.GeoFileType.DXF
    End Function

    '-----------------------------------------------------
    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            ' Without an input layer the output dialog is never opened.
            If cmbLay.Text = String.Empty Then
                MsgBox(App.StringTable.Lookup(45380), , App.StringTable.Lookup(10131))
                Exit Sub
            End If

            Dim result As String

            Dim dlg As New GeoCore.Tools.ValbeLix

            Dim dlgPath As String = App.AppGlobals.Settings.outputDialogPath
            dlg.SetPath(dlgPath)

            Dim filt As Predicate(Of GeoCore.Tools.FileItem) = AddressOf fres2
            dlg.Filter = filt

            Dim geoItem As GeoCore.GeoFileItem = dlg.Save


            If geoItem IsNot Nothing Then

                If geoItem.FileType = GeoCore.GeoFileType.FileGDB Then
                    ' For a geodatabase the result joins the container path and the layer name
                    ' with a separator taken from the string table.
                    result = geoItem.FullFileName & App.StringTable.Lookup(5310) & geoItem.LayerName
                    App.AppGlobals.Settings.outputDialogPath = geoItem.FullFileName
                Else
                    result = geoItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(geoItem.FullFileName)
                End If
                '-----------------------------------------------------------------
                ' проверка  наличия файла
                Dim fileOrLayerExists As Boolean = App.PathValidator.IsValidPath(result, App.StringTable.Lookup(1586))
                ' Only a target that already exists is checked; an existing but invalid layer file
                ' triggers a warning and clears the result, while a new target passes unchanged.
                If fileOrLayerExists Then
                    Dim fOk As Boolean = App.LayerService.IsLayerFileValid(result)
                    If Not fOk Then
                        Dim res As MsgBoxResult = MsgBox(App.StringTable.Lookup(45431) & result)
                        result = String.Empty
                    End If
                End If
                '-----------------------------------------------------------------


            Else
                result = String.Empty
            End If


            ' Even an empty result goes through BuildResultPath, and setting txtResult.Text fires
            ' TextChanged as well.
            Dim res1 As String = App.LayerService.BuildResultPath(result)
            txtResult.Text = res1

            checkRunning()

        Catch ex As Exception
            Dim res As MsgBoxResult = MsgBox(ex.Message)
            ' Clearing the box makes checkRunning disable the finish button again.
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        Dim run = New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))
        Dim inputLayer As String = cmbLay.Text
        Dim outputLayer As String = txtResult.Text
        Dim useZ As Boolean = chkZ.Checked
        Dim useM As Boolean = chkM.Checked

        ' A return value of 0 counts as success; any other value is treated as failure.
        Dim res As Integer = run.MultipointsToPolylines(inputLayer, outputLayer, useZ, useM)

        If res = 0 Then
            App.ResultStore.SaveResultPath(outputLayer)
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.Lang.NameServ.labResOK
        Else
            ' On failure the stored path is reset directly instead of saving the output layer.
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.Lang.NameServ.labResError
        End If

        ' Manual start position lets the Left and Top copied from this wizard take effect, and the
        ' dialog gets the same owner.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Left
        App.AppContext.MainForms.ResultDialog.Top = Top
        App.AppContext.MainForms.ResultDialog.Owner = Owner


        ' Modal, so the wizard closes and disposes only after the result dialog is dismissed.
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        checkRunning()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        checkRunning()
    End Sub

    ''' <summary>
    ''' Checks run in order: non-blank input, valid input path, non-blank output; the first failing
    ''' check shows its message, disables finish and returns. For example, a valid input with an
    ''' empty output shows the third message. The output path is only tested for being non-blank
    ''' here.
    ''' </summary>
    Private Sub checkRunning()
        Dim s As String = cmbLay.Text
        If Trim(s).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Return
        End If

        Dim s0 As String = txtResult.Text


        Dim geoFileOrLayerExists As Boolean = App.PathValidator.IsValidPath(s, App.StringTable.Lookup(1586))
        If Not geoFileOrLayerExists Then
            labMessage.Text = App.StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Return
        End If


        If Trim(s0).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Return
        Else
            labMessage.Text = ""
            cmdFinish.Enabled = True
        End If
    End Sub




End Class
