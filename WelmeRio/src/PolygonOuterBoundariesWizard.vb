' This form is a wizard that takes one polygon input layer and an output dataset path, checks both
' as the user edits them, then runs the outer-boundaries operation and reports the outcome in the
' shared result dialog. The constructor points the embedded help browser at a topic, limits loaded
' layers to polygons and fills the input combo. Both pickers store their last folder in
' application settings for the next use. Text changes in either field call ComposeMess, the only
' place that enables or disables Finish.
Imports GeoCore
Imports GeoCore.Tools
Imports System.IO
Public Class PolygonOuterBoundariesWizard
    '---------------------------------------------------------------------------------
    Private helpFile As String = (App.AppContext.Workspace.Info.DirectoryPath + "\help\et_geowizards_help.chm")
    ''' <summary>
    ''' Geometry types handed to the layer service when filling the combo; only Polygon is added.
    ''' </summary>
    Dim inLayList As List(Of GeoType)
    '---------------------------------------------------------------------------------
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim html As String = "ms-its:" + helpFile + "::/html/find_outer_polys.htm"

        ' The ms-its scheme opens a topic stored inside the compiled help file, giving
        ' "ms-its:<chm path>::/html/find_outer_polys.htm".
        helpBrowser.Navigate(html)

        ' Must be filled before FillInputLayers, which passes this list to LoadLayers.
        inLayList = New List(Of GeoType)
        inLayList.Add(GeoType.Polygon)

        ' Cleared here so no message shows until ComposeMess runs.
        labMessage.Text = ""

        FillInputLayers()

    End Sub
    '---------------------------------------------------------------------------------
    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        '---------------------------
        ' Load theme from file
        '--------------------------
        Try
            ' The picker opens in the last input folder and offers only items that pass
            ' LayerFilter, so only polygon layers can be picked.
            Dim valbeLix As New ValbeLix

            Dim lstPath As String = App.AppGlobals.Settings.inputDialogPath
            valbeLix.SetPath(lstPath)
            valbeLix.Filter = AddressOf LayerFilter
            valbeLix.ShowDialog()


            Dim gfItem As GeoFileItem = valbeLix.GeoFileItem


            ' A cancelled picker returns no item, so the combo and the stored path stay unchanged.
            If gfItem Is Nothing Then
                Exit Sub
            End If

            Dim lstName As String = gfItem.FullFeatureName

            ' For a file geodatabase the full file name itself becomes the next start path; for
            ' any other type its parent folder does, so C:\data\roads.shp stores C:\data.
            Select Case gfItem.FileType
                Case GeoFileType.FileGDB
                    App.AppGlobals.Settings.inputDialogPath = gfItem.FullFileName
                Case Else
                    App.AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(gfItem.FullFileName)
            End Select

            ' The name is appended even if the combo already lists it, and selecting the new last
            ' entry makes it the text that Finish reads.
            LayerCombo.Items.Add(lstName)

            ' find the index of the new item and set the focus to it
            Dim index As Integer = LayerCombo.Items.Count - 1
            LayerCombo.SelectedIndex = index

            ComposeMess()

        Catch ex As Exception

            MsgBox(ex.Message)

        End Try
    End Sub
    '----------------------------------------------------------------------------------------------
    Private Function LayerFilter(ByVal item As FileItem) As Boolean
        '--------------------------------------------------
        Return item.GeoItem.GeoType = GeoType.Polygon
        '--------------------------------------------------
    End Function
    '----------------------------------------------------------------------------------------------
    Private Function OutputLayerFilter(ByVal item As FileItem) As Boolean
        '--------------------------------------------------
        Return item.GeoItem.FileType = GeoFileType.FileGDB Or item.GeoItem.FileType = GeoFileType.Shapefile

        '--------------------------------------------------
    End Function
    '----------------------------------------------------------------------------------------------
    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        '--------------------------------------------------------------
        ' outout result layer
        '--------------------------------------------------------------
        Try


            ' Checked again here because this button stays usable while Finish is disabled.
            If LayerCombo.Text = String.Empty Then
                Dim res As MsgBoxResult
                res = MsgBox("Input Layer Name is missing.", vbOKOnly, "ET GeoWizards")
                Return
            End If

            Dim valbeLix As New ValbeLix()

            Dim SaveOldFile As Boolean

            Dim outPath As String = App.AppGlobals.Settings.outputDialogPath
            valbeLix.SetPath(outPath)

            ' Only file geodatabase and shapefile targets are offered for saving.
            valbeLix.Filter = AddressOf OutputLayerFilter
            Dim savedItem As GeoFileItem
            savedItem = valbeLix.Save()
            Dim dsName As String

            If Not savedItem Is Nothing Then

                ' A geodatabase target joins the container path and the layer name, so
                ' C:\out\a.gdb with layer bounds gives C:\out\a.gdb\bounds.
                If savedItem.FileType = GeoFileType.FileGDB Then
                    dsName = savedItem.FullFileName & "\" & savedItem.LayerName

                    App.AppGlobals.Settings.outputDialogPath = savedItem.FullFileName
                Else
                    dsName = savedItem.FullFileName


                    App.AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(savedItem.FullFileName)
                End If


                ' If the name passes the path check, the layer service tests the existing dataset;
                ' when that test fails the path is shown and the name is blanked.
                Dim itemExist As Boolean = App.PathValidator.IsValidPath(dsName, ".shp")

                If itemExist = True Then

                    SaveOldFile = App.LayerService.IsLayerFileValid(dsName)

                    If SaveOldFile = False Then
                        Dim res As MsgBoxResult
                        res = MsgBox("Map : " + dsName, vbOKOnly)
                        dsName = String.Empty
                    End If
                End If


            Else
                ' A cancelled save blanks the name, and it still goes through BuildResultPath
                ' below.
                dsName = String.Empty
            End If

            ' Setting the text box fires txtResult_TextChanged, so Finish is re-evaluated even
            ' before the explicit call.
            Dim gisName As String = App.LayerService.BuildResultPath(dsName)

            txtResult.Text = gisName

            ComposeMess()

        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the result disables Finish through ComposeMess, so a failed pick cannot
            ' leave an old path behind.
            txtResult.Text = String.Empty
        End Try
    End Sub

    '----------------------------------------------------------------------------------------------
    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        '----------------------------------------------------
        ' run function and show result
        '----------------------------------------------------

        Dim outRun As New AlneRix.CYVOVOOutRun(True, "")

        Dim inplayer As String = LayerCombo.Text
        Dim outLayer As String = txtResult.Text

        Dim resRun As Integer

        Dim errMessage As String = ""
        ' errMessage starts empty and is what the result dialog shows if the selection check
        ' fails.
        Dim resTest As Boolean = App.InputValidator.CheckLayerSelection(inplayer, errMessage, "")

        If resTest = False Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = errMessage

            ' The dialog opens at the wizard's top-left corner, owned by the wizard's owner.
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Owner

            App.AppContext.MainForms.ResultDialog.ShowDialog()

            Me.Close()
            Me.Dispose()
            Exit Sub
        End If


        ' Zero means success; any other return value is reported as a failure.
        resRun = outRun.PolygonOuterBoundaries(inplayer, outLayer)

        If resRun = 0 Then
            ' Only a successful run records its output path; a failure clears the stored path.
            App.ResultStore.SaveResultPath(outLayer)
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Find Outer Boundaries of Polygons Completed."

        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Find Outer Boundaries of Polygons Failed!"
        End If

        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Owner

        App.AppContext.MainForms.ResultDialog.ShowDialog()

        '--- close the form

        Me.Close()
        ' The form is disposed after closing, so it cannot be shown again once Finish has run.
        Me.Dispose()
        Exit Sub
    End Sub

    '----------------------------------------------------------------------------------------------
    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        '----------------------------------------------------
        ' close form
        '------------------------------------------------
        Me.Close()
    End Sub
    '----------------------------------------------------------------------------------------------
    Private Sub LayerCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LayerCombo.SelectedIndexChanged

    End Sub
    '----------------------------------------------------------------------------------------------
    Private Sub LayerCombo_TextChanged(sender As Object, e As EventArgs) Handles LayerCombo.TextChanged
        '--------------------------------------------
        ComposeMess()
    End Sub
    '----------------------------------------------------------------------------------------------
    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        '--------------------------------------------------------------
        ComposeMess()

    End Sub
    '-----------------------------------------------------------------------------------
    Private Sub ComposeMess()
        '---------------------------------------------------------------
        Dim inpLay As String = LayerCombo.Text

        ' Trim makes an input made only of spaces count as missing.
        If Trim(inpLay).Length = 0 Then
            labMessage.Text = "Input Layer Name is missing."
            cmdFinish.Enabled = False
            Exit Sub
        End If


        ' The input is checked against the .shp extension before the output is looked at, so only
        ' one message shows at a time.
        If App.PathValidator.IsValidPath(inpLay, ".shp") = False Then
            labMessage.Text = "Input Layer is not valid. Enter a valid Layer Name."
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim outLay As String = txtResult.Text

        ' The output is only checked for text here; its dataset was already tested when it was
        ' picked.
        If Trim(outLay).Length = 0 Then
            labMessage.Text = "Output Layer Name is missing."
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' All three checks passed, so the message is cleared and Finish is enabled.
        labMessage.Text = ""
        cmdFinish.Enabled = True


    End Sub
    '---------------------------------------------------------------------------------
    Private Sub FillInputLayers()
        '-------------------------
        ' fill combo with available input coverage layers in project
        '--------------------------
        Dim coll As New Collection
        ' An exception here is shown in a message box. The combo keeps the layers added before the
        ' failure.
        Try
            ' An exception from LoadLayers goes to the Catch and leaves the combo empty.
            coll = App.LayerService.LoadLayers(inLayList)

            ' Nothing from the service leaves the combo empty without a message.
            If coll Is Nothing Then
                Return
            Else
                If coll.Count > 0 Then
                    ' A VB Collection is 1-based, hence the loop from 1 to Count.
                    For k As Integer = 1 To coll.Count
                        LayerCombo.Items.Add(coll(k))
                    Next k
                End If
            End If


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    '-----------------------------------------------------------------------------------------------
    Private Sub txtInputNet_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        '----------------------------------------------------------------------------------------------
        Dim textBox As TextBox = DirectCast(sender, TextBox)
        Dim ch As Char = e.KeyChar
        ' Setting Handled to True stops the typed character from reaching the text box.
        e.Handled = App.NativeMethods.FilterKeyChar(textBox, ch, False)

    End Sub

    ''' <summary>
    ''' Runs the same refresh as txtResult_TextChanged, but it has no Handles clause, so it runs
    ''' only if attached with AddHandler.
    ''' </summary>
    Private Sub txtResult_TextChanged_1(sender As Object, e As EventArgs)
        ComposeMess()

    End Sub
End Class
'-----------------------------------------------------------------------------------------------------
'-----------------------------------------------------------------------------------------------------
