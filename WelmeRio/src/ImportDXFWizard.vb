' A wizard form that takes a DXF file as input and an output location, then runs a conversion and
' reports the outcome in a shared result dialog. On construction it loads the help page into an
' embedded browser and fills the input combo with layers from the layer service. The input is
' either a listed item or a file picked in the open dialog. The output comes from a save dialog
' limited to file geodatabase and GeoPackage targets, and is checked and turned into a result
' path. Both fields go through ControlVal, which enables Finish only when the input names an
' existing file and the output text is non-blank.
Option Explicit On

Imports GeoCore.Tools
Imports GeoCore

Public Class ImportDXFWizard

    ''' <summary>
    ''' Built when the field initialises, before the constructor body runs: the workspace directory
    ''' followed by the help subpath.
    ''' </summary>
    Private helpPath As String = App.AppContext.Workspace.Info.DirectoryPath + StrConstants.PATH_HELP
    ''' <summary>
    ''' Passed to LoadLayers as the format list for the layers offered in the input combo.
    ''' </summary>
    Private formats_in_ As List(Of GeoType)
    Private formats_out_ As List(Of GeoType)

    Sub New()
        InitializeComponent()
        Dim cmd As String = StrConstants.HTML_FILE_SCHEME + helpPath + StrConstants.HTML_FILE_NAME
        helpBrowser.Navigate(cmd)

        labMessage.Text = ""
        ' Runs after InitializeComponent because it fills cmbLay, which must already exist.
        InitDataList()
    End Sub

    ''' <summary>
    ''' Copies the layer service's result into the input combo. A Nothing or empty collection leaves
    ''' the combo empty. Any exception is shown in a message box and the form still opens.
    ''' </summary>
    Private Sub InitDataList()
        Dim importitems As Collection = New Collection
        Try
            importitems = App.LayerService.LoadLayers(formats_in_)

            If (importitems Is Nothing) = False Then
                If importitems.Count > 0 Then
                    Dim iindex As Integer
                    ' A VB Collection is indexed from 1, so the loop runs from 1 to Count
                    ' inclusive.
                    For iindex = 1 To importitems.Count
                        cmbLay.Items.Add(importitems(iindex))
                    Next
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    Private Sub cmdInputLayer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdInputLayer.Click
        Try

            fileOpenDialog.Title = StrConstants.MSG_OPEN_DXF_FILE
            fileOpenDialog.Filter = StrConstants.MSG_DXF_FILTER

            ' Clearing the name keeps the dialog from preselecting the previous choice.
            fileOpenDialog.FileName = ""
            fileOpenDialog.InitialDirectory = App.AppGlobals.Settings.inputFilePath
            Dim p_result As DialogResult = fileOpenDialog.ShowDialog()
            If p_result = System.Windows.Forms.DialogResult.OK Then
                Dim datasetname As String = fileOpenDialog.FileName
                ' The chosen path is appended even if it is already listed. Selecting it sets the
                ' combo text, which raises TextChanged and so runs ControlVal.
                cmbLay.Items.Add(datasetname)
                Dim itm As Int32 = cmbLay.Items.Count - 1
                cmbLay.SelectedIndex = itm
                ' Remembers the folder so the next open dialog starts there.
                App.AppGlobals.Settings.inputFilePath = System.IO.Path.GetDirectoryName(datasetname)
            Else
                ' On cancel the text is cleared, so ControlVal disables Finish.
                cmbLay.Text = String.Empty
            End If

            ControlVal()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' True only for polygon, polyline, point or multipoint geometry.
    ''' </summary>
    Private Function DataSetFilter(ByVal file As FileItem) As Boolean
        If (file.GeoItem.GeoType = GeoType.Polygon Or
            file.GeoItem.GeoType = GeoType.Polyline Or
            file.GeoItem.GeoType = GeoType.Point Or
            file.GeoItem.GeoType = GeoType.Multipoint) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Used as the save dialog's filter, so only file geodatabase and GeoPackage items pass.
    ''' </summary>
    Private Function OutFileFilter(ByVal file As FileItem) As Boolean
        If (file.GeoItem.FileType = GeoFileType.FileGDB Or
            file.GeoItem.FileType = GeoFileType.GeoPackage) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdResult.Click
        Dim fileName As String

        Try
            ' An output is only chosen once an input is present; otherwise the user is warned and
            ' nothing changes.
            If cmbLay.Text = String.Empty Then
                Dim result = MsgBox(ErrMessages.BOX_NOT_FILLED_INPUT_FIELDS, MsgBoxStyle.OkOnly, "Ошибка")
                Exit Sub
            End If

            Dim fileDlg As New ValbeLix
            Dim dialogPath As String = App.AppGlobals.Settings.outputDialogPath
            fileDlg.SetPath(dialogPath)
            fileDlg.Filter = AddressOf OutFileFilter
            Dim geoFileItem As GeoFileItem = fileDlg.Save()
            If Not geoFileItem Is Nothing Then
                ' A file geodatabase target uses the feature's full name inside it, and its full
                ' file name is remembered as the next dialog path. Other types use the file name
                ' and remember its directory.
                If geoFileItem.FileType = GeoFileType.FileGDB Then
                    fileName = geoFileItem.FullFeatureName
                    App.AppGlobals.Settings.outputDialogPath = geoFileItem.FullFileName
                Else
                    fileName = geoFileItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(geoFileItem.FullFileName)
                End If
                If App.PathValidator.IsValidPath(fileName, App.StringTable.Lookup(1586)) Then
                    Dim check_ow = App.LayerService.IsLayerFileValid(fileName)
                    ' IsLayerFileValid returning False is reported as data already existing at
                    ' that name, and the name is cleared.
                    If check_ow = False Then
                        Dim result = MsgBox(ErrMessages.E_DATA_ALREADY_EXIST & fileName)
                        fileName = String.Empty
                    End If
                End If
            Else
                ' With the dialog cancelled, an empty name still goes to BuildResultPath.
                fileName = String.Empty
            End If

            Dim t_result As String = App.LayerService.BuildResultPath(fileName)
            ' Setting the text already raises TextChanged and runs ControlVal; the explicit call
            ' below runs it again.
            txtResult.Text = t_result

            'Control cmdFinish state
            ControlVal()

        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the result after an error keeps Finish disabled.
            txtResult.Text = String.Empty
        End Try

    End Sub


    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFinish.Click
        Dim outRun As New AlneRix.CYVOVOOutRun(True, StrConstants.EEMiddleName)
        Dim inputlayer As String = cmbLay.Text
        Dim outvariant As String = txtResult.Text
        Dim outputlayer As String = ""
        ' The combo text and the result text are passed as they stand. A return of 0 means
        ' success; any other value clears the shared ResultPath.
        Dim res_convert As Integer = outRun.ImportFromDXF(inputlayer, outvariant)
        If res_convert = 0 Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = StrConstants.CONV_END_CONV_INFO
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = StrConstants.CONV_END_CONV_FAIL
        End If
        ' Places the shared result dialog at the wizard's top-left corner under the same owner and
        ' shows it modally. The wizard closes and is disposed only after that dialog returns.
        App.AppContext.MainForms.ResultDialog.StartPosition = Windows.Forms.FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub


    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Typing in the combo revalidates on every change, not only on selection.
    ''' </summary>
    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLay.TextChanged
        ControlVal()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtResult.TextChanged
        ControlVal()
    End Sub

    ''' <summary>
    ''' The checks run in order and the first failing one sets its warning and stops. For example, a
    ''' non-blank input that is not on disk shows WARN_INPUT_DATANAME2 even when the output is
    ''' filled. The output is only checked for being non-blank after Trim, not for existence.
    ''' </summary>
    Private Sub ControlVal()
        Dim datasetname As String = cmbLay.Text
        If Trim(datasetname).Length = 0 Then
            labMessage.Text = StrConstants.WARN_INPUT_DATANAME
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If IO.File.Exists(datasetname) = False Then
            labMessage.Text = StrConstants.WARN_INPUT_DATANAME2
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim datafilename As String = txtResult.Text
        If Trim(datafilename).Length = 0 Then
            labMessage.Text = StrConstants.WARN_INPUT_RESULTFNAME
            cmdFinish.Enabled = False
            Exit Sub
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub


End Class

''' <summary>
''' The named texts and values ImportDXFWizard reads. The messages and the licence source give their
''' own names as text, as hidden strings give their keys; the help page scheme and the open dialog's
''' filter are the values those controls need.
''' </summary>
Friend Module StrConstants
    Friend Const PATH_HELP As String = "PATH_HELP"
    Friend Const HTML_FILE_SCHEME As String = "file://"
    Friend Const HTML_FILE_NAME As String = "HTML_FILE_NAME"
    Friend Const MSG_OPEN_DXF_FILE As String = "MSG_OPEN_DXF_FILE"
    Friend Const MSG_DXF_FILTER As String = "DXF (*.dxf)|*.dxf"
    Friend Const EEMiddleName As String = "EEMiddleName"
    Friend Const CONV_END_CONV_INFO As String = "CONV_END_CONV_INFO"
    Friend Const CONV_END_CONV_FAIL As String = "CONV_END_CONV_FAIL"
    Friend Const WARN_INPUT_DATANAME As String = "WARN_INPUT_DATANAME"
    Friend Const WARN_INPUT_DATANAME2 As String = "WARN_INPUT_DATANAME2"
    Friend Const WARN_INPUT_RESULTFNAME As String = "WARN_INPUT_RESULTFNAME"
End Module

''' <summary>
''' Message texts for cmdResult_Click; E_DATA_ALREADY_EXIST is shown with the file name appended
''' directly after it.
''' </summary>
Friend Module ErrMessages
    Friend Const BOX_NOT_FILLED_INPUT_FIELDS As String = "BOX_NOT_FILLED_INPUT_FIELDS"
    Friend Const E_DATA_ALREADY_EXIST As String = "E_DATA_ALREADY_EXIST"
End Module
