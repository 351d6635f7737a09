Imports App
Imports GeoCore
Imports GeoCore.Tools

Public Class ImportFromGeoPackageWizard
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim url As String = ivm.Chr34 & _pathHelp & ivm.Chr34 & "..." + tsa(IEWizardFinished2Help) & varGeoTS_ProjectIEHelp & ivm.Chr34
        ' The help address wraps the help folder path in quotation marks, appends the looked-up
        ' finish-help text and the project help text, and closes the quote; the embedded browser
        ' then opens it as soon as the form is built.
        helpBrowser.Navigate(url)

        ' _geoType2List holds the four geometry kinds the wizard works with (point, multipoint,
        ' polyline, polygon), the same four that fiGeoType accepts.
        _geoType2List = New List(Of GeoType)
        _geoType2List.Add(GeoType.Point)
        _geoType2List.Add(GeoType.Multipoint)
        _geoType2List.Add(GeoType.Polyline)
        _geoType2List.Add(GeoType.Polygon)

        ' The message label starts empty; OnValidateForm writes the first missing input here and
        ' clears it again once every input is present.
        labMessage.Text = ""

    End Sub

    ' The wizard's own texts (each gives its own name) and tsa, its text lookup (hidden strings: the
    ' key itself). gimGDBCond is the source dialog's file pattern: a GeoPackage.
    Private Const cnHelpIEFloder As String = "cnHelpIEFloder"
    Private Const IEWizardFinished2Help As String = "IEWizardFinished2Help"
    Private Const varGeoTS_ProjectIEHelp As String = "varGeoTS_ProjectIEHelp"
    Private Const varSelGeoFileTitle As String = "varSelGeoFileTitle"
    Private Const GDBFiles As String = "GDBFiles"
    Private Const gimGDBCond As String = "*.gpkg"
    Private Const varDissolveNoSourceFile As String = "varDissolveNoSourceFile"
    Private Const varDissolveNoSourceFileCap As String = "varDissolveNoSourceFileCap"
    Private Const varSelGeoDirTitle As String = "varSelGeoDirTitle"
    Private Const varFolderDoesntExist As String = "varFolderDoesntExist"
    Private Const ImportGeoPackageWizardCap As String = "ImportGeoPackageWizardCap"
    Private Const ImportWizardFinishOK As String = "ImportWizardFinishOK"
    Private Const ImportWizardFinishError As String = "ImportWizardFinishError"
    Private Const varFileDoesntExist As String = "varFileDoesntExist"
    Private Const varDissolveNoResultFile As String = "varDissolveNoResultFile"
    Private Const noFromGeoPackage As String = "noFromGeoPackage"
    Private Shared Function tsa(ByVal key As String) As String
        Return key
    End Function

    ''' <summary>
    ''' A field initializer runs before the constructor body, so _pathHelp is already set when the
    ''' constructor builds the help address from it.
    ''' </summary>
    Dim _pathHelp As String = App.AppContext.Workspace.Info.DirectoryPath & cnHelpIEFloder

    Private _geoType2List As List(Of GeoType)
    Private _geoType1List As List(Of GeoType)

    Private _statDissolve As Boolean = False

    Private _selectedIndex As Integer

    Private _item1Count As Integer
    ''' <summary>
    ''' Maps each layer name in the chosen GeoPackage to the field text that LayerService returns
    ''' for it. It is Nothing until fillCmbLayers loads a file, and both
    ''' cmbLayers_SelectedIndexChanged and cmdAll_Click read it to fill the grid.
    ''' </summary>
    Dim currLayer_Fields As Dictionary(Of String, String)


#Region "CHOOSE OUTPUT"
    ''' <summary>
    ''' Lets the user pick a .gpkg source file and remembers its folder as the next starting folder.
    ''' Selecting the new combo entry changes cmbLay.Text, which raises TextChanged and so reloads
    ''' the layer list before this handler validates again.
    ''' </summary>
    Private Sub OnShowButtonFileClick(sender As Object, e As EventArgs) Handles cmdInputLayer.Click

        Try
            fileOpenDialog.Title = varSelGeoFileTitle
            fileOpenDialog.Filter = tsa(GDBFiles) & "|" & gimGDBCond

            fileOpenDialog.FileName = ""
            fileOpenDialog.InitialDirectory = AppGlobals.Settings.inputFilePath
            If fileOpenDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

                Dim existFile As String = fileOpenDialog.FileName
                cmbLay.Items.Add(existFile)
                ' The entry just added is always the last one, so with two earlier entries it sits
                ' at index 2.
                Dim itemCount = cmbLay.Items.Count - 1
                cmbLay.SelectedIndex = itemCount
                AppGlobals.Settings.inputFilePath = System.IO.Path.GetDirectoryName(existFile)
            Else
                ' Cancelling clears the source, so validation disables Finish until a file is
                ' chosen again.
                cmbLay.Text = String.Empty
            End If

            OnValidateForm()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region ' Output File

#Region "CHOOSE LAYERS"

    ''' <summary>
    ''' True only for point, multipoint, polygon or polyline items.
    ''' </summary>
    Private Function fiGeoType(item As FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoType.Point Or item.GeoItem.GeoType = GeoType.Multipoint Or item.GeoItem.GeoType = GeoType.Polygon Or item.GeoItem.GeoType = GeoType.Polyline
    End Function

    ''' <summary>
    ''' Filter for the destination dialog, so it lists only GeoPackage and folder items.
    ''' </summary>
    Private Function fiDirectory(item As FileItem) As Boolean
        Return item.GeoItem.FileType = GeoFileType.GeoPackage Or item.GeoItem.FileType = GeoFileType.Folder
    End Function

    ''' <summary>
    ''' Requires a source first, then asks for the output location starting from the last output
    ''' folder. A chosen item must be an existing directory. A dialog result of Nothing puts an
    ''' empty result path, which keeps Finish disabled.
    ''' </summary>
    Private Sub OnGroupSortDialog(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            If cmbLay.Text = String.Empty Then
                MsgBox(varDissolveNoSourceFile, , varDissolveNoSourceFileCap)
                Exit Sub
            End If
            Dim resPath As String
            Dim resIsDir As Boolean
            Dim geoItem As GeoFileItem

            Dim etDialog As New ValbeLix

            Dim ws As String = AppGlobals.Settings.outputDialogPath
            etDialog.SetPath(ws)
            etDialog.Text = varSelGeoDirTitle
            etDialog.Filter = AddressOf fiDirectory

            geoItem = etDialog.SaveToWorkplace

            If geoItem IsNot Nothing Then
                resPath = geoItem.FullFileName

                ' The parent directory of the chosen item is stored, so the next dialog opens one
                ' level above it.
                AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(geoItem.FullFileName)

                ' Directory.Exists is false for a file path, so picking a GeoPackage file here is
                ' rejected and clears the result box.
                resIsDir = IO.Directory.Exists(resPath)
                If Not resIsDir Then
                    MsgBox(varFolderDoesntExist & resPath)
                    txtResult.Text = String.Empty
                    Exit Sub
                End If

            Else
                resPath = String.Empty
            End If

            txtResult.Text = Trim(resPath)
            OnValidateForm()
        Catch ex As Exception
            MsgBox(ex.Message)
            txtResult.Text = String.Empty
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Gathers the distinct layer names from the grid's first column into one semicolon-terminated
    ''' string; rows "roads", "rivers", "roads" give "roads;rivers;". A return of 0 from
    ''' ImportFromGeoPackage counts as success, and any other value also clears
    ''' ResultStore.ResultPath. The shared result dialog is placed at the wizard's position, given
    ''' the wizard's owner, shown modally, and only then is the wizard closed and disposed.
    ''' </summary>
    Private Sub OnImportExportFinish(sender As Object, e As EventArgs) Handles cmdFinish.Click
        Dim outRun As New AlneRix.CYVOVOOutRun(True, ImportGeoPackageWizardCap)
        Dim InputFileName As String = Me.cmbLay.Text
        Dim OutputFileName As String = Me.txtResult.Text
        Dim LayerPathName As String = ""
        Dim i As Integer
        Dim l As New Collections.Generic.List(Of String)
        Dim LayersName As String = String.Empty
        Dim s As String
        For i = 0 To pFlexGrid.RowCount - 1
            s = pFlexGrid.Rows(i).Cells(0).Value.ToString
            If Not l.Contains(s) Then
                l.Add(s)
                LayersName += s & ";"
            End If
        Next
        Dim IsFinished As Integer = outRun.ImportFromGeoPackage(InputFileName, OutputFileName, LayersName)
        '
        If IsFinished = 0 Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = ImportWizardFinishOK
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = ImportWizardFinishError
        End If
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top

        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()

        Me.Close()
        Me.Dispose()
    End Sub


    Private Sub OnImportExportClose(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Every text change, typing included, reloads the layers from that path and revalidates, so
    ''' the layer list follows whatever is in the box.
    ''' </summary>
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        fillCmbLayers()
        OnValidateForm()
    End Sub


    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        OnValidateForm()
    End Sub

    ''' <summary>
    ''' Checks run in this order: the source is non-blank, the source file exists on disk, and the
    ''' result is non-blank. The first failure shows its message and disables Finish. The result
    ''' path is only checked for blankness here; its existence was checked when it was chosen.
    ''' </summary>
    Private Sub OnValidateForm()
        Dim layerString As String = cmbLay.Text
        If Trim(layerString).Length = 0 Then
            labMessage.Text = varDissolveNoSourceFile
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If Not System.IO.File.Exists(layerString) Then
            labMessage.Text = varFileDoesntExist
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim resultString As String = txtResult.Text
        If Trim(resultString).Length = 0 Then
            labMessage.Text = varDissolveNoResultFile
            cmdFinish.Enabled = False
            Exit Sub
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

    ''' <summary>
    ''' Remove is enabled only when the grid has rows and at least one of them is selected.
    ''' </summary>
    Private Sub grdResidFlexGrid_SelectionChanged(sender As Object, e As EventArgs) Handles pFlexGrid.SelectionChanged
        If pFlexGrid.RowCount > 0 Then
            If pFlexGrid.SelectedRows.Count > 0 Then
                RemoveRowButton.Enabled = True
            Else
                RemoveRowButton.Enabled = False
            End If
        Else
            RemoveRowButton.Enabled = False
        End If

    End Sub

    Private Sub RemoveRowButton_Click(sender As Object, e As EventArgs) Handles RemoveRowButton.Click
        ' Only the first selected row is removed, whatever the size of the selection.
        pFlexGrid.Rows.Remove(pFlexGrid.SelectedRows(0))
        OnValidateForm()
    End Sub

    ''' <summary>
    ''' An empty path returns before anything changes. If the service returns Nothing,
    ''' currLayer_Fields becomes Nothing while cmbLayers keeps its old items.
    ''' </summary>
    Private Sub fillCmbLayers()

        Dim currLayer_FullFileName As String = cmbLay.Text

        Dim currLayer_LengthName As Int32 = currLayer_FullFileName.Length

        If currLayer_LengthName = 0 Then Exit Sub

        currLayer_Fields = LayerService.GetLayers_Fields(currLayer_FullFileName)

        If currLayer_Fields Is Nothing Then Exit Sub

        cmbLayers.Items.Clear()
        For Each item As String In currLayer_Fields.Keys
            cmbLayers.Items.Add(item)
        Next
    End Sub


    ''' <summary>
    ''' Each pick appends one row holding the layer name and its field text. The same layer can be
    ''' added more than once; the Finish handler drops the repeats. Clearing the text afterwards
    ''' readies the combo for the next pick, and the negative-index guard ignores any event that
    ''' reset raises.
    ''' </summary>
    Private Sub cmbLayers_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLayers.SelectedIndexChanged
        Dim rowIndex As Int32
        If cmbLayers.SelectedIndex < 0 Then Exit Sub
        With pFlexGrid
            rowIndex = .RowCount
            .RowCount += 1
            .Rows(rowIndex).Cells(0).Value = Trim(cmbLayers.Text)
            .Rows(rowIndex).Cells(1).Value = currLayer_Fields(Trim(cmbLayers.Text))
        End With
        cmbLayers.Text = ""
    End Sub

    Private Sub cmdAll_Click(sender As Object, e As EventArgs) Handles cmdAll.Click
        ' Setting RowCount to 0 empties the grid, so "all" replaces the current rows instead of
        ' adding to them.
        pFlexGrid.RowCount = 0

        Dim rowIndex As Int32

        If currLayer_Fields IsNot Nothing Then
            For Each layerName As String In currLayer_Fields.Keys
                Dim fieldName As String = currLayer_Fields(layerName)
                ' Layers whose field text equals the noFromGeoPackage marker are left out; if no
                ' file has been loaded, the grid stays empty.
                If fieldName <> noFromGeoPackage Then
                    With pFlexGrid
                        rowIndex = .RowCount
                        .RowCount += 1
                        .Rows(rowIndex).Cells(0).Value = layerName
                        .Rows(rowIndex).Cells(1).Value = fieldName
                    End With
                End If

            Next
        End If

        OnValidateForm()
    End Sub
#End Region ' Output File
End Class

''' <summary>The quotation mark this wizard puts around its help page's path.</summary>
Friend Module ivm
    ''' <summary>
    ''' In a Visual Basic literal a doubled quote stands for one quotation mark character.
    ''' </summary>
    Friend Const Chr34 As String = """"
End Module
