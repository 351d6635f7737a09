' Turns a polygon layer into a point layer through a wizard form. The user picks an input layer
' from the polygon layers the service loads, or browses for one, then chooses an output target
' through a save dialog. Every edit to either field reruns checkSettings, which enables Finish
' only when both fields are filled and the input path passes validation. Finish maps the selected
' option to a method code, runs the conversion, records the output path on success and shows the
' shared result dialog before closing. Both dialogs store their last location in the shared
' settings: the package file itself for a GeoPackage, otherwise the folder.
Imports GeoCore
Imports GeoCore.Tools
Imports AlneRix
Imports App

Public Class PolygonsToPointsWizard
    ''' <summary>
    ''' Built from the workspace directory. The constructor opens its "#inits" anchor in the help
    ''' browser.
    ''' </summary>
    Dim helpFileName As String = AppContext.Workspace.Info.DirectoryPath + "\HELP\CYVOVO_PolygonsToPoints.html"
    ''' <summary>
    ''' These geometry types are passed to LoadLayers. Holding only Polygon keeps other layer kinds
    ''' out of the input list.
    ''' </summary>
    Dim fList As List(Of GeoType)

    Public Sub New()

        ' Этот вызов является обязательным для конструктора.
        InitializeComponent()
        ' Добавляет все инициализирующие действия после вызова InitializeComponent().
        Dim ffName As String = "file://" + helpFileName + "#inits"
        helpBrowser.Navigate(ffName)
        fList = New List(Of GeoType)
        fList.Add(GeoType.Polygon)
        labMessage.Text = ""
        SetLayers()
    End Sub
    ''' <summary>
    ''' Fills the input list with polygon layers only. Any failure is shown in a message box,
    ''' leaving the list empty or partly filled, and the user can still browse for a layer.
    ''' </summary>
    Private Sub SetLayers()
        Dim fCol As Collection = New Collection
        Try
            fCol = LayerService.LoadLayers(fList)
            If Not fCol Is Nothing Then
                Select Case fCol.Count
                    Case Is > 0
                        ' Collection indices start at 1, so the loop runs from 1 to Count
                        ' inclusive.
                        For i As Integer = 1 To fCol.Count
                            cmbLay.Items.Add(fCol(i))
                        Next

                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try


            Dim ffileName As String
            Dim fditem As GeoFileItem
            Dim fDlg As GeoCore.Tools.ValbeLix = New ValbeLix
            Dim g1 = AppGlobals.Settings.inputDialogPath
            fDlg.SetPath(g1)
            ' Only items that pass isPoly are offered, so browsing cannot return a non-polygon
            ' layer.
            fDlg.Filter = AddressOf Me.isPoly
            Dim fres = fDlg.ShowDialog()
            fditem = fDlg.GeoFileItem
            ' A cancelled dialog leaves GeoFileItem empty, and the form stays unchanged.
            If fditem Is Nothing Then Exit Sub
            ffileName = fditem.FullFeatureName
            ' A GeoPackage holds several layers, so the package file is remembered as the next
            ' start location. For other file types the containing folder is remembered.
            If fditem.FileType = GeoFileType.GeoPackage Then
                AppGlobals.Settings.inputDialogPath = fditem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(fditem.FullFileName)
            End If
            ' The browsed layer is appended without checking for duplicates, so browsing the same
            ' layer twice lists it twice.
            Me.cmbLay.Items.Add(ffileName)
            Dim ic As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = ic
            checkSettings()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Function isPoly(fitem As Tools.FileItem) As Boolean
        Return fitem.GeoItem.GeoType = GeoType.Polygon
    End Function
    Private Function isLayerGW(fitem As Tools.FileItem) As Boolean
        Return fitem.GeoItem.FileType = GeoFileType.GeoPackage Or fitem.GeoItem.FileType = GeoFileType.Shapefile
    End Function
    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try


            If cmbLay.Text = String.Empty Then
                Dim a = MsgBox("Initial polygons layer required", MsgBoxStyle.OkOnly, "Required")
                Return
            End If
            Dim fileName As String
            Dim newItem As Boolean
            Dim isLayer As Boolean
            Dim resFile As GeoFileItem
            Dim fdial As Tools.ValbeLix = New Tools.ValbeLix()
            Dim rr As String = AppGlobals.Settings.outputDialogPath
            fdial.SetPath(rr)
            ' Only GeoPackage and shapefile targets pass this filter.
            fdial.Filter = AddressOf isLayerGW
            resFile = fdial.Save
            If Not resFile Is Nothing Then
                If resFile.FileType = GeoFileType.GeoPackage Then
                    ' For a GeoPackage the target is the package path joined to the layer name by
                    ' LayerSign.
                    fileName = resFile.FullFileName + AppGlobals.LayerSign + resFile.LayerName
                    AppGlobals.Settings.outputDialogPath = resFile.FullFileName
                Else
                    fileName = resFile.FullFileName
                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(resFile.FullFileName)
                End If
                ' A target that passes IsValidPath is then checked by IsLayerFileValid. If that
                ' check fails, the user is told the layer exists and the name is cleared, so the
                ' output field is built from an empty name, just as after a cancel.
                newItem = PathValidator.IsValidPath(fileName, 2)
                If newItem Then
                    isLayer = LayerService.IsLayerFileValid(fileName)
                    If Not isLayer Then
                        Dim a = MsgBox("The layer exists already " + fileName)
                        fileName = String.Empty
                    End If
                End If
            Else
                fileName = String.Empty
            End If
            Dim ll As String = LayerService.BuildResultPath(fileName)
            txtResult.Text = ll
            ' Setting txtResult.Text fires TextChanged only when the text differs. This call
            ' refreshes the Finish state even when the text is unchanged.
            checkSettings()
        Catch ex As Exception
            Dim a = MsgBox(ex.Message)
            ' Clearing the output field on any failure leaves Finish disabled.
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        Dim gwr As CYVOVOOutRun = New CYVOVOOutRun(True, "")
        Dim inPoly As String = cmbLay.Text
        Dim outPoints As String = txtResult.Text
        Dim useZ As Boolean = chkZ.Checked
        Dim useM As Boolean = chkM.Checked
        Dim fmeth As String
        Dim rejDuplicates As Boolean = chkDuplicates.Checked
        Dim rejNegatives As Boolean = chkPos.Checked
        ' Method codes are vertices "All Vertices", labels 1, centers "Centroids", centers in 4 (the
        ' engine has no option for 1 and 4). The fallback matches opVertices, the default choice.
        If opVertices.Checked Then
            fmeth = "All Vertices"
        ElseIf opLabels.Checked Then
            fmeth = "1"
        ElseIf opCenters.Checked Then
            fmeth = "Centroids"
        ElseIf opCentersIn.Checked Then
            fmeth = "4"
        Else
            fmeth = "All Vertices"
        End If
        ' The input is the combo text, so a typed path is used as is once checkSettings has
        ' accepted it.
        Dim l_RES As Integer = gwr.PolygonsToPoints(inPoly, outPoints, fmeth, rejDuplicates, rejNegatives, useZ, useM)
        ' A return of 0 counts as success. Any other value stores an empty result path and shows
        ' ERROR!.
        If l_RES = 0 Then
            ResultStore.SaveResultPath(outPoints)
            AppContext.MainForms.ResultDialog.labRes.Text = "SUCCESS"
        Else
            ResultStore.ResultPath = ""
            AppContext.MainForms.ResultDialog.labRes.Text = "ERROR!"
        End If
        ' The shared result dialog is placed at the wizard's position and given the wizard's owner
        ' before it is shown modally. The wizard closes and disposes itself only after that dialog
        ' returns.
        AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        AppContext.MainForms.ResultDialog.Left = Me.Left
        AppContext.MainForms.ResultDialog.Top = Me.Top
        AppContext.MainForms.ResultDialog.Owner = Me.Owner
        Dim rres = AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        checkSettings()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        checkSettings()
    End Sub
    ''' <summary>
    ''' Checks run in order, and the first failure sets the message, disables Finish and returns.
    ''' The output field is only tested for emptiness, not validated. Example: an input of
    ''' "C:\data\parcels.shp" that passes IsValidPath with a blank output shows "Output layer
    ''' required" and keeps Finish off. Input made only of spaces fails the first check because of
    ''' Trim.
    ''' </summary>
    Private Sub checkSettings()
        Dim newItem As Boolean
        Dim inpLayer = cmbLay.Text
        Dim resLayer = txtResult.Text
        If Trim(inpLayer).Length = 0 Then
            labMessage.Text = "Initial polygons layer required"
            cmdFinish.Enabled = False
            Return
        End If
        newItem = PathValidator.IsValidPath(inpLayer, 2)
        If Not newItem Then
            labMessage.Text = "Invalid initial layer"
            cmdFinish.Enabled = False
            Return
        End If
        If Trim(resLayer).Length = 0 Then
            labMessage.Text = "Output  layer required"
            cmdFinish.Enabled = False
            Return
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True

        Return
    End Sub
End Class
