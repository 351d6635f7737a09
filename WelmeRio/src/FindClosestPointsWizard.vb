' Collects a polygon input layer, an output layer path and a positive search tolerance, then runs
' the closest-point operation through an output-run object and reports the outcome in the shared
' result dialog. The constructor fills the layer combo with polygon layers and points the help
' browser at a page under the workspace directory. Edits to the layer combo, the result text or
' the tolerance all go through CheckStatus, which is the only place that enables Finish. The
' browse handlers remember the last input and output locations in application settings.
Imports AlneRix
Public Class FindClosestPointsWizard

#Region "Data"
    Private SafeFileName As String
    Private colGeoTypes As List(Of GeoCore.GeoType)
#End Region
#Region "New"
    Public Sub New()

        ' SafeFileName joins the workspace directory with a string-table entry, and it must be set
        ' before the help address below is built from it.
        SafeFileName = App.AppContext.Workspace.Info.DirectoryPath + App.StringTable.Lookup(44614)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim filnam As String = App.StringTable.Lookup(26263) + SafeFileName + App.StringTable.Lookup(49249)
        ' The help address wraps SafeFileName between two string-table entries.
        helpBrowser.Navigate(filnam)

        ' FillLayerCombo reads colGeoTypes, so the list must hold Polygon before the call below,
        ' or no polygon layers would be loaded.
        colGeoTypes = New List(Of GeoCore.GeoType)
        colGeoTypes.Add(GeoCore.GeoType.Polygon)
        labMessage.Text = String.Empty
        FillLayerCombo()

    End Sub
#End Region


    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim layNam As String
            Dim gfi As GeoCore.GeoFileItem

            ' The browse dialog opens at the remembered input location and lists only items that
            ' functionToFilterPolygons accepts.
            Dim dlg As New GeoCore.Tools.ValbeLix
            Dim inDir As String = App.AppGlobals.Settings.inputDialogPath
            dlg.SetPath(inDir)
            dlg.Filter = AddressOf functionToFilterPolygons
            dlg.ShowDialog()
            gfi = dlg.GeoFileItem
            ' A cancelled dialog leaves GeoFileItem Nothing, so the settings and the combo stay
            ' unchanged.
            If gfi Is Nothing Then Exit Sub
            layNam = gfi.FullFeatureName
            ' For a file geodatabase the remembered path is the geodatabase itself, otherwise it
            ' is the folder holding the file, so the next browse opens there.
            If gfi.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = gfi.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(gfi.FullFileName)
            End If
            ' The chosen layer is appended even if it is already listed, and then it is selected
            ' so that it becomes the combo text.
            cmbLay.Items.Add(layNam)
            Dim ii As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = ii
            CheckStatus()


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    Private Function functionToFilterPolygons(ByVal file As GeoCore.Tools.FileItem) As Boolean
        Return file.GeoItem.GeoType = GeoCore.GeoType.Polygon
    End Function

    Private Function functionToFilterToAllVectorLayers(ByVal file As GeoCore.Tools.FileItem) As Boolean
        ' Both geodatabase and shapefile destinations are offered, whatever their geometry type.
        Return file.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or file.GeoItem.FileType = GeoCore.GeoFileType.Shapefile
    End Function


    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            If cmbLay.Text = String.Empty Then
                Dim res As MsgBoxResult = MsgBox("Please select first a Vector File Layer.", , "Error")
                Exit Sub
            End If
            Dim layNam As String
            Dim dlg As New GeoCore.Tools.ValbeLix
            Dim outDir As String = App.AppGlobals.Settings.outputDialogPath
            dlg.SetPath(outDir)
            dlg.Filter = AddressOf functionToFilterToAllVectorLayers
            Dim gfi As GeoCore.GeoFileItem = dlg.Save
            If gfi IsNot Nothing Then
                If gfi.FileType = GeoCore.GeoFileType.FileGDB Then
                    ' A geodatabase layer name is the geodatabase path, a string-table separator
                    ' and the layer name joined together.
                    layNam = gfi.FullFileName + App.StringTable.Lookup(5310) + gfi.LayerName
                    App.AppGlobals.Settings.outputDialogPath = gfi.FullFileName
                Else
                    layNam = gfi.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(gfi.FullFileName)
                End If

                ' Only a valid path is checked for the layer file, and a layer that
                ' IsLayerFileValid rejects is reported and then cleared.
                If App.PathValidator.IsValidPath(layNam, App.StringTable.Lookup(1586)) Then

                    Dim fileExists As Boolean = App.LayerService.IsLayerFileValid(layNam)
                    If Not fileExists Then
                        Dim res As MsgBoxResult = MsgBox(App.StringTable.Lookup(45431) + layNam)
                        layNam = String.Empty
                    End If

                End If
            Else
                layNam = String.Empty
            End If
            ' Cancelling or a rejected layer passes an empty name here, and the returned text goes
            ' into txtResult, whose TextChanged handler runs CheckStatus.
            Dim exLay As String = App.LayerService.BuildResultPath(layNam)
            Me.txtResult.Text = exLay
            CheckStatus()

        Catch ex As Exception

            MsgBox(ex.Message)
            ' Clearing the result field makes CheckStatus disable Finish.
            Me.txtResult.Text = String.Empty
            Exit Sub
        End Try

    End Sub

    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click

        ' The run object is created before validation, and True makes the output window visible.
        Dim outRun As New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134)) ' Set Output Window Visible
        Dim inLayNam As String = Me.cmbLay.Text
        Dim outLay As String = Me.txtResult.Text


        Dim msg As String = ""
        ' When the selection check fails, msg carries the reason, which is shown in the result
        ' dialog, and the wizard closes without running the operation.
        If Not App.InputValidator.CheckLayerSelection(inLayNam, msg, "") Then ' it just returns a message
            App.AppContext.MainForms.ResultDialog.labRes.Text = msg
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
        Else
            ' Finish is enabled only after CheckStatus has found this text numeric and greater
            ' than zero.
            Dim asTol As Double = Convert.ToDouble(txtTolerance.Text)

            Dim start As Integer = outRun.FindClosestPoint(inLayNam, outLay, asTol)
            ' A return of 0 counts as success and stores the output path. Any other value clears
            ' the stored path and shows the other message.
            If start = 0 Then
                App.ResultStore.SaveResultPath(outLay)
                App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)  ' Transformation Completed Without Warning Messages.
            Else
                App.ResultStore.ResultPath = String.Empty
                App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
            End If

            ' The result dialog opens modally at the wizard's top-left corner with the wizard's
            ' owner, and the wizard is closed and disposed only after it returns.
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
        End If
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    Private Sub cmbLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        CheckStatus()
    End Sub


    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        CheckStatus()
    End Sub
    ''' <summary>
    ''' The checks run in a fixed order: input blank, input path invalid, output blank, then
    ''' tolerance. The first failure sets the message, disables Finish and returns. For example, a
    ''' tolerance of "0" or "abc" stops at the last check, while "2.5" clears the message and
    ''' enables Finish.
    ''' </summary>
    Private Sub CheckStatus()
        Dim inLayNam As String = cmbLay.Text
        Dim trimmedName As String = Trim(inLayNam)
        If trimmedName.Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45692) ' "Input Layer is Empty."
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim exLay As String = txtResult.Text
        ' The input layer is checked with the same string-table rule that cmdResult_Click applies
        ' to the output path.
        Dim errTyp As Boolean = App.PathValidator.IsValidPath(inLayNam, App.StringTable.Lookup(1586))
        If errTyp = False Then
            labMessage.Text = App.StringTable.Lookup(45737) ' Entered Input Layer does not Exists.
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim expLayTrim As String = Trim(exLay)
        If expLayTrim.Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45796) ' Output Layer field is currently blank.
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' The units label is refreshed only after both layer fields pass, so an early failure
        ' leaves the units of the last valid input.
        lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(inLayNam)

        'special check for Tolerance
        Dim isnum As Boolean = IsNumeric(Trim(txtTolerance.Text))
        ' Blank or non-numeric text reaches the Else branch and gets the same message as a value
        ' of zero or below.
        If isnum Then
            Dim txtTole As Double
            txtTole = Convert.ToDouble(Trim(txtTolerance.Text))
            If txtTole <= 0 Then
                labMessage.Text = App.StringTable.Lookup(45845) ' Search Radius has to be > 0.0
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            labMessage.Text = App.StringTable.Lookup(45845) ' Search Radius has to be > 0.0
            cmdFinish.Enabled = False
            Exit Sub

        End If
        labMessage.Text = String.Empty
        cmdFinish.Enabled = True

    End Sub

#Region "Methods"
    ''' <summary>
    ''' The VB Collection is 1-based, hence the loop from 1 to Count. A null or empty result leaves
    ''' the combo empty. An exception stops the fill with a message box, keeping items already
    ''' added.
    ''' </summary>
    Private Sub FillLayerCombo()
        Dim coll As New Microsoft.VisualBasic.Collection
        Try
            coll = App.LayerService.LoadLayers(colGeoTypes)
            If coll Is Nothing Then Exit Sub
            Dim geoCount As Integer = coll.Count
            If geoCount <= 0 Then Exit Sub
            For ii As Integer = 1 To geoCount
                cmbLay.Items.Add(coll.Item(ii))
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region

    Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim txB As TextBox = DirectCast(sender, TextBox)
        Dim pressedKey As Char = e.KeyChar
        ' When FilterKeyChar returns True, Handled is set and the key is not passed on to the text
        ' box.
        e.Handled = App.NativeMethods.FilterKeyChar(txB, pressedKey, False)
    End Sub

    Private Sub txtTolerance_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        ' Every tolerance edit runs the whole validation again, so Finish follows the current
        ' text.
        CheckStatus()
    End Sub
End Class
