' Runs a wizard that takes a polyline input layer and an output target, fixed linear and angular
' tolerance choices and an optional maximum distance, then starts PolylineZCharacteristics on
' them. The input and output pickers both open the same file dialog type with different filter
' delegates, and each remembers its last folder in AppGlobals.Settings. CheckParams is called
' after every relevant edit and alone decides whether Finish is enabled. Finish records the result
' path, shows the shared ResultDialog over this form, then closes and disposes the wizard.
Imports GeoCore
Imports GeoCore.Tools
Imports App
Public Class ZCharsWizard

    ''' <summary>
    ''' Built by appending a relative name to the workspace directory; it is read once in the
    ''' constructor and loaded into helpBrowser.
    ''' </summary>
    Private pathwizhelp2 As String = App.AppContext.Workspace.Info.DirectoryPath & "Html\ZCharsWizard.htm"

    ''' <summary>
    ''' Types handed to LayerService.LoadLayers, so only layers of these types are offered in the
    ''' input combo.
    ''' </summary>
    Private lstTypeCheck As List(Of GeoType)

    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        Dim StringCmd As String = pathwizhelp2

        helpBrowser.Navigate(StringCmd)

        'We should filter some type layer not allowed for this process (es. IMAGE)
        lstTypeCheck = New List(Of GeoType) From {GeoType.Polyline}

        labMessage.Text = ""
        ' Both tolerance combos get the same fixed choices and start at "0"; cmdFinish_Click
        ' converts their text with Convert.ToInt32.
        cmbLin.Items.Add("0")
        cmbLin.Items.Add("30")
        cmbLin.Items.Add("45")
        cmbLin.Items.Add("60")
        cmbLin.Items.Add("90")
        cmbLin.Text = "0"
        cmbAng.Items.Add("0")
        cmbAng.Items.Add("30")
        cmbAng.Items.Add("45")
        cmbAng.Items.Add("60")
        cmbAng.Items.Add("90")
        cmbAng.Text = "0"

        'The cmbBox reviving!
        FillFullFeatureClass()

    End Sub
#Region "event process"

    ''' <summary>
    ''' Browses for an input layer limited by VectorOrTab, appends its feature name to cmbLay,
    ''' selects it and re-runs CheckParams.
    ''' </summary>
    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click

        Try
            Dim strFeature As String
            Dim gItem As GeoFileItem

            Dim fileDialog As New ValbeLix
            Dim sPath As String = AppGlobals.Settings.inputDialogPath
            fileDialog.SetPath(sPath)
            '------------------------------------------
            'set delegate for Filter object
            fileDialog.Filter = AddressOf VectorOrTab

            fileDialog.ShowDialog()
            'Determine if the DialogResult value is DialogResult.OK.
            gItem = fileDialog.GeoFileItem
            ' With no item returned, nothing is added and the remembered input folder is kept.
            If gItem Is Nothing Then
                Exit Sub
            End If
            'Start assigning path layer
            strFeature = gItem.FullFeatureName

            'Preserving memory path dialog
            If gItem.FileType = GeoFileType.FileGDB Then
                ' For a file geodatabase the archive itself is remembered as the next start path;
                ' for any other file its containing directory is stored.
                AppGlobals.Settings.inputDialogPath = gItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(gItem.FullFileName)
            End If

            ' Appended without a duplicate check, so choosing the same layer twice lists it twice.
            cmbLay.Items.Add(strFeature)
            Dim itemSelect As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = itemSelect

            Me.CheckParams()

        Catch ex As Exception
            Dim msg As MsgBoxResult
            msg = MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Input filter delegate: an item passes only when its geometry type is polyline.
    ''' </summary>
    Private Function VectorOrTab(ByVal item As FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoType.Polyline
    End Function
    ''' <summary>
    ''' Output filter delegate: an item passes only when it is a file geodatabase or a shapefile.
    ''' </summary>
    Private Function VectorOrImage(ByVal item As FileItem) As Boolean
        Return (item.GeoItem.FileType = GeoFileType.FileGDB Or item.GeoItem.FileType = GeoFileType.Shapefile)
    End Function

    ''' <summary>
    ''' Needs an input layer first, then takes an output target from the save dialog and writes the
    ''' resolved path to txtResult.
    ''' </summary>
    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click

        Try

            If cmbLay.Text = String.Empty Then
                MsgBox(My.Resources.str00373, MsgBoxStyle.OkOnly, My.Resources.str00165)
                Return
            End If

            Dim strResult As String
            Dim bolExistPath As Boolean
            Dim bolFileExist As Boolean

            Dim fileDialog As ValbeLix = New ValbeLix
            Dim sPath As String = AppGlobals.Settings.outputDialogPath
            fileDialog.SetPath(sPath)
            'set delegate for Filter object
            fileDialog.Filter = AddressOf VectorOrImage

            Dim gItemRes As GeoFileItem = fileDialog.Save
            If Not gItemRes Is Nothing Then
                'Start assigning path layer
                If gItemRes.FileType = GeoFileType.FileGDB Then
                    ' Inside an archive the target is the archive path, then the layer sign,
                    ' then the layer name.
                    strResult = gItemRes.FullFileName & AppGlobals.LayerSign & gItemRes.LayerName
                    'Preserving memory path dialog
                    AppGlobals.Settings.outputDialogPath = gItemRes.FullFileName
                Else
                    strResult = gItemRes.FullFileName
                    'Preserving memory path dialog
                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(gItemRes.FullFileName)
                End If

                'we check existing path
                bolExistPath = PathValidator.IsValidPath(strResult, "")
                ' A path that passes validation but is rejected by LayerService is reported and
                ' cleared to empty; a path that fails validation is passed on unchanged.
                If bolExistPath = True Then
                    bolFileExist = LayerService.IsLayerFileValid(strResult)
                    If bolFileExist = False Then
                        Dim msg As MsgBoxResult
                        msg = MsgBox(My.Resources.str00012 & strResult)
                        strResult = String.Empty
                    End If
                End If
            Else
                strResult = String.Empty
            End If

            'Return the sting with directory whether exist 
            Dim pathRes As String = LayerService.BuildResultPath(strResult)
            txtResult.Text = pathRes

            Me.CheckParams()

        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the box after an error means CheckParams will keep Finish disabled once the
            ' input layer is valid.
            txtResult.Text = String.Empty
        End Try

    End Sub

    ''' <summary>
    ''' Reads every parameter straight from the controls, so it relies on CheckParams having enabled
    ''' Finish only for a non-blank input and output.
    ''' </summary>
    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click

        Dim outRun As AlneRix.CYVOVOOutRun = New AlneRix.CYVOVOOutRun(True, My.Resources.msgChezMill)
        '-------------------------------------------------------------------------------------------
        'Extract all params
        Dim _inputLayer As String = cmbLay.Text
        Dim _outputLayer As String = txtResult.Text
        Dim _MaxDistance As Double
        ' A blank or non-numeric entry means no distance limit: "" gives Double.MaxValue, while
        ' "12.5" gives 12.5.
        If IsNumeric(txtTolerance.Text) Then
            _MaxDistance = Convert.ToDouble(txtTolerance.Text)
        Else
            _MaxDistance = Double.MaxValue
        End If
        Dim _LinearTolerance As Integer = Convert.ToInt32(cmbLin.Text)
        Dim _AngularTolerance As Integer = Convert.ToInt32(cmbAng.Text)
        Dim iReturn As Integer

        'Create GuidoThread and MultiThread
        iReturn = outRun.PolylineZCharacteristics(_inputLayer, _outputLayer, _LinearTolerance, _AngularTolerance, _MaxDistance)
        ' Zero marks success: the output path is saved and the success text shown; any other code
        ' clears ResultPath and shows the failure text.
        If iReturn = 0 Then
            'si è aperto il thread
            ResultStore.SaveResultPath(_outputLayer)
            App.AppContext.MainForms.ResultDialog.labRes.Text = My.Resources.str00182
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = My.Resources.str00271
        End If

        '-------------------------------------------------------------------------------------------
        'Show process with modale form
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        ' ResultDialog is a shared form kept in AppContext, so its position and owner are set
        ' again on each run to sit at this wizard's top-left under the same owner.
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()

        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()

    End Sub

    Private Sub cmbInvert_Click(sender As Object, e As EventArgs)
    End Sub
    Private Sub cmdInvert_TextChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Typing or selecting an input layer re-checks the parameters.
    ''' </summary>
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        CheckParams()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        CheckParams()
    End Sub

    ''' <summary>
    ''' Checks in order: input non-blank, input valid with the two-argument IsValidPath, then with
    ''' the one-argument form, then output non-blank; the first failure writes its message and
    ''' disables Finish, and only a full pass clears the message and enables it.
    ''' </summary>
    Private Sub CheckParams()


        Dim InputL As String = cmbLay.Text

        ' Trim makes a whitespace-only entry count as empty.
        If Trim(InputL).Length = 0 Then
            labMessage.Text = My.Resources.str00374
            cmdFinish.Enabled = False
            Exit Sub
        End If

        'Verify existing layer name and fullpath exist, inside Control

        'we check existing path
        If PathValidator.IsValidPath(InputL, "") = True Then
            'means is a file
            If PathValidator.IsValidPath(InputL) = False Then
                labMessage.Text = My.Resources.str00378
                cmdFinish.Enabled = False
                Exit Sub
            End If

            'Start assigning variable
            Dim strPathR As String = txtResult.Text

            If Trim(strPathR).Length = 0 Then
                labMessage.Text = My.Resources.str00375
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            ' Same message that cmdResult_Click shows when no input layer is set.
            labMessage.Text = My.Resources.str00373
            cmdFinish.Enabled = False
            Exit Sub
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True

    End Sub

#End Region

#Region "fullfill"

    ''' <summary>
    ''' Fills the input combo with the loaded layers of the allowed types. Errors are shown in a
    ''' message box, and the dialog still opens with an empty list.
    ''' </summary>
    Private Sub FillFullFeatureClass()
        Dim col As Collection = New Collection
        Try

            'verifica se esistono files
            col = LayerService.LoadLayers(lstTypeCheck)

            ' A Nothing or empty result leaves the combo as it was, and the dialog still opens.
            If Not col Is Nothing Then
                If col.Count > 0 Then
                    Dim inum As Integer = col.Count
                    ' VB Collection indexes start at 1, so the loop runs from 1 to Count.
                    For ii As Integer = 1 To inum
                        'Start assigning path layer
                        cmbLay.Items.Add(col(ii))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

#End Region

#Region "action cmb text"
    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs)
        CheckParams()
    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As EventArgs)
        CheckParams()
    End Sub

    ''' <summary>
    ''' Setting e.Handled to True suppresses the typed character, so only keys that FilterKeyChar
    ''' accepts reach the box.
    ''' </summary>
    Private Sub txtTolerance_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTolerance.KeyPress
        ' Get a reference to the TextBox object.
        Dim txt = CType(sender, TextBox)

        ' Check whether an illegal character has been typed in.
        e.Handled = NativeMethods.FilterKeyChar(txt, e.KeyChar, False)
    End Sub

    ''' <summary>
    ''' Re-runs CheckParams on every change, although CheckParams does not itself read the tolerance
    ''' text.
    ''' </summary>
    Private Sub txtTolerance_TextChanged(sender As Object, e As EventArgs) Handles txtTolerance.TextChanged
        CheckParams()
    End Sub
#End Region

End Class
