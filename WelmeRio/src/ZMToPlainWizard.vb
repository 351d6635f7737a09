' A dialog collects an input layer and an output path, runs a conversion through
' AlneRix.CYVOVOOutRun.ShapeZMToShape, and reports the outcome in the shared result dialog. The
' constructor loads a help page into the browser and fills the layer combo from App.LayerService
' with the geometry types in listGeoItemType. The input button adds a picked layer to the combo.
' The result button resolves and checks an output path into txtResult. Both buttons, and the
' TextChanged handlers, call SetButtonEnabled, which alone decides whether cmdFinish is enabled.
' Dialog folders are remembered in App.AppGlobals.Settings between uses.
Option Strict Off
Option Explicit On
Imports MelroDor
Imports GeoCore.Tools
Imports AlneRix

Public Class ZMToPlainWizard

    ''' <summary>
    ''' Workspace directory joined with a string-table entry; the help page URL is built from it.
    ''' </summary>
    Dim fileWizardXml As String


    Sub New()

        fileWizardXml = App.AppContext.Workspace.Info.DirectoryPath & App.StringTable.Lookup(44614)

        ' Этот вызов является обязательным для конструктора форм Windows Form.
        InitializeComponent()

        Dim url As String
        ' Prefixing "file:\\" and appending another looked-up entry makes the browser open a local
        ' file under the workspace.
        url = "file:\\" & fileWizardXml & App.StringTable.Lookup(58683)
        helpBrowser.Navigate(url)

        ' initCombox passes this list to LoadLayers, so it must be filled before that call below.
        listGeoItemType = New List(Of GeoCore.GeoType)()
        listGeoItemType.Add(GeoCore.GeoType.Polygon)
        listGeoItemType.Add(GeoCore.GeoType.Polygon)
        listGeoItemType.Add(GeoCore.GeoType.Polyline)
        listGeoItemType.Add(GeoCore.GeoType.Polyline)

        labMessage.Text = ""
        initCombox()

    End Sub


#Region "private memvers"
    ''' <summary>
    ''' Declared here but filled in the constructor before initCombox reads it.
    ''' </summary>
    Dim listGeoItemType As List(Of GeoCore.GeoType)
#End Region


    ''' <summary>
    ''' The returned Collection is 1-based, hence the loop from 1 to cnt. A Nothing or empty result
    ''' leaves the combo empty. On an exception the message is shown and any items already added
    ''' stay.
    ''' </summary>
    Private Sub initCombox()

        Dim colList As Collection = New Collection
        Try
            ' The empty Collection created above is replaced by the service result.
            colList = App.LayerService.LoadLayers(listGeoItemType)
            If colList IsNot Nothing Then
                Dim cnt As Integer
                cnt = colList.Count
                If cnt > 0 Then
                    For i As Integer = 1 To cnt
                        cmbLay.Items.Add(colList(i))
                    Next i
                End If
            End If
        Catch ex As Exception
            Dim iAns As Microsoft.VisualBasic.MsgBoxResult
            iAns = MsgBox(ex.Message)
        End Try
    End Sub

#Region "private events"
    '//////////Входные данные///////////////////////////////////////////////////
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try

            ' The picker opens at the last saved input folder and lists only what
            ' OnProcessOpenFilterItem accepts. Whether a layer was chosen is judged by
            ' GeoFileItem, not by the dialog result, so Nothing returns with nothing changed.
            Dim fdlg As ValbeLix = New ValbeLix()
            Dim path As String
            path = App.AppGlobals.Settings.inputDialogPath
            fdlg.SetPath(path)
            fdlg.Filter = AddressOf Me.OnProcessOpenFilterItem
            Dim res As DialogResult
            res = fdlg.ShowDialog()
            Dim geoFileItem As GeoCore.GeoFileItem
            geoFileItem = fdlg.GeoFileItem
            If geoFileItem Is Nothing Then
                Return
            End If
            Dim file As String
            file = geoFileItem.FullFeatureName
            ' For a folder item the folder itself becomes the next start path; for a file, its
            ' containing directory does.
            If geoFileItem.FileType = GeoCore.GeoFileType.Folder Then
                App.AppGlobals.Settings.inputDialogPath = geoFileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(geoFileItem.FullFileName)
            End If
            ' The feature name is appended. Selecting the new last index makes it cmbLay.Text:
            ' with three items already present, the new one is index 3.
            cmbLay.Items.Add(file)
            Dim ind As Integer
            ind = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = ind
            SetButtonEnabled()
        Catch ex As Exception
            Dim iAns As Microsoft.VisualBasic.MsgBoxResult
            iAns = MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts only polygon or polyline items, the same types used to fill the combo at startup.
    ''' </summary>
    Private Function OnProcessOpenFilterItem(fi As GeoCore.Tools.FileItem) As Boolean
        Return (fi.GeoItem.GeoType = GeoCore.GeoType.Polygon _
               Or fi.GeoItem.GeoType = GeoCore.GeoType.Polygon _
               Or fi.GeoItem.GeoType = GeoCore.GeoType.Polyline _
               Or fi.GeoItem.GeoType = GeoCore.GeoType.Polyline)
    End Function

    ''' <summary>
    ''' Accepts folders and MapInfo items, so the save dialog shows only those.
    ''' </summary>
    Private Function OnProcessSaveFilterItem(fi As GeoCore.Tools.FileItem) As Boolean
        Return (fi.GeoItem.FileType = GeoCore.GeoFileType.Folder _
               Or fi.GeoItem.FileType = GeoCore.GeoFileType.MapInfo)
    End Function

    '//////////Выходные данные///////////////////////////////////////////////////
    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            ' An output path is only chosen once an input layer is present; otherwise a warning is
            ' shown and nothing changes.
            If cmbLay.Text = String.Empty Then
                Dim iAns As Microsoft.VisualBasic.MsgBoxResult
                iAns = MsgBox(App.StringTable.Lookup(45380), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
            Else
                Dim fdlg As ValbeLix = New ValbeLix()

                Dim path As String
                path = App.AppGlobals.Settings.outputDialogPath
                fdlg.SetPath(path)

                fdlg.Filter = AddressOf Me.OnProcessSaveFilterItem

                Dim geoFileItem As GeoCore.GeoFileItem = fdlg.Save()
                Dim strLayFile As String
                Dim isValid As Boolean
                Dim formatType As String
                If geoFileItem IsNot Nothing Then
                    ' A folder item contributes its feature name as the target; a file item
                    ' contributes its full file name. The saved output folder follows the same
                    ' rule as the input.
                    If geoFileItem.FileType = GeoCore.GeoFileType.Folder Then
                        strLayFile = geoFileItem.FullFeatureName
                        App.AppGlobals.Settings.outputDialogPath = geoFileItem.FullFileName
                    Else
                        strLayFile = geoFileItem.FullFileName
                        App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(geoFileItem.FullFileName)
                    End If
                    formatType = App.StringTable.Lookup(1586)
                    isValid = App.PathValidator.IsValidPath(strLayFile, formatType)
                    ' Only for a path that passes IsValidPath is the layer service consulted. A
                    ' False answer reports the path and empties it.
                    If isValid Then
                        Dim IsReplaceFC As Boolean
                        IsReplaceFC = App.LayerService.IsLayerFileValid(strLayFile)
                        If Not IsReplaceFC Then
                            Dim iAns As Microsoft.VisualBasic.MsgBoxResult
                            iAns = MsgBox(App.StringTable.Lookup(45431) & strLayFile)
                            strLayFile = String.Empty
                        End If
                    End If
                Else
                    ' Cancelling the dialog also yields an empty path, which BuildResultPath still
                    ' receives.
                    strLayFile = String.Empty
                End If
                Dim res As String
                res = App.LayerService.BuildResultPath(strLayFile)
                ' Setting the text fires txtResult_TextChanged when the value changes, which
                ' re-runs the Finish check.
                txtResult.Text = res
                SetButtonEnabled()
            End If
        Catch ex As Exception
            Dim iAns As Microsoft.VisualBasic.MsgBoxResult
            iAns = MsgBox(ex.Message)
            ' Clearing the output leaves Finish disabled, because SetButtonEnabled requires a
            ' non-blank output.
            txtResult.Text = String.Empty
        End Try
    End Sub

    '/////////////////////"Далее>>"////////////////////////////////////////////////////////////////////
    Private Sub cmdFinish_Click(sender As System.Object, e As System.EventArgs) Handles cmdFinish.Click
        Dim wzRunUtil As AlneRix.CYVOVOOutRun

        wzRunUtil = New AlneRix.CYVOVOOutRun(True, "CWzZMToZPlain.lvo.xml")

        Dim InputFileName, OutputFileName As String
        InputFileName = cmbLay.Text
        OutputFileName = txtResult.Text


        Dim resInt As Integer
        ' The input is the combo text and the output is the text box, exactly as SetButtonEnabled
        ' last approved them.
        resInt = wzRunUtil.ShapeZMToShape(InputFileName, OutputFileName)

        ' A return of 0 stores the output path and shows the success text. Any other value clears
        ' ResultPath and shows the failure text.
        If resInt = 0 Then
            App.ResultStore.SaveResultPath(OutputFileName)
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
        End If

        ' The result dialog opens at the wizard's top-left corner and gets the wizard's owner, not
        ' the wizard, which is closed and disposed once the modal dialog returns.
        App.AppContext.MainForms.ResultDialog.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Owner

        Dim res As System.Windows.Forms.DialogResult
        res = App.AppContext.MainForms.ResultDialog.ShowDialog()

        Close()
        Dispose()
    End Sub

    '////////////////////////////////////////////////////////////////////////////////

    Private Sub cmdClose_Click(sender As System.Object, e As System.EventArgs) Handles cmdClose.Click
        ' Closes without converting; folder paths already saved in Settings are kept.
        Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged


    End Sub

    ''' <summary>
    ''' Typed input is re-checked on every change, not only after a pick.
    ''' </summary>
    Private Sub cmbLay_TextChanged(sender As System.Object, e As System.EventArgs) Handles cmbLay.TextChanged
        SetButtonEnabled()
    End Sub

    Private Sub txtResult_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtResult.TextChanged
        SetButtonEnabled()
    End Sub

#End Region

    ''' <summary>
    ''' The checks run in order: input non-blank, input passes IsValidPath, output non-blank. The
    ''' first failure shows its own message and disables Finish. Only when all three pass is the
    ''' message cleared and Finish enabled. An output of three spaces trims to length 0 and disables
    ''' Finish.
    ''' </summary>
    Private Sub SetButtonEnabled()
        Dim strInLayer As String
        strInLayer = cmbLay.Text
        If Microsoft.VisualBasic.Trim(strInLayer).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Return
        End If
        Dim strOutLayer As String
        strOutLayer = txtResult.Text


        Dim isValid As Boolean
        Dim formatType As String
        formatType = App.StringTable.Lookup(1586)
        isValid = App.PathValidator.IsValidPath(strInLayer, formatType)
        If Not isValid Then
            labMessage.Text = App.StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Return
        End If

        ' The output is only tested for being non-blank here; its validity is checked in
        ' cmdResult_Click.
        If Microsoft.VisualBasic.Trim(strOutLayer).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45796)
            cmdFinish.Enabled = False
        Else
            labMessage.Text = ""
            cmdFinish.Enabled = True
        End If

    End Sub

End Class
