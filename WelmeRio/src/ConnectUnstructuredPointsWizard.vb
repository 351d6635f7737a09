' Runs a wizard dialog that collects a point input layer, an output layer path and a positive
' tolerance, then connects the unstructured points through CYVOVOOutRun and reports the outcome in
' the shared result dialog. The layer combo, the output box and the tolerance box each re-run
' CheckValues when they change, so the Finish button is enabled only while all three inputs pass
' its checks. Both file pickers persist their last folder in the application settings, and a
' successful run records the output path in the result store.
Imports GeoCore
Imports GeoCore.Tools

Public Class ConnectUnstructuredPointsWizard

    ''' <summary>
    ''' The help page path is built from the workspace directory when the form object is created,
    ''' before the constructor body runs.
    ''' </summary>
    Dim strHelpfile As String = App.AppContext.Workspace.Info.DirectoryPath & "Help/Connect_Unstructured_Points.htm"
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim strURL As String
        ' The string-table entry is appended after the file path to form the URL that the embedded
        ' help browser opens.
        strURL = "file://" & strHelpfile & App.StringTable.Lookup(50203)
        helpBrowser.Navigate(strURL)

        ' lastGeoTypes must be filled before LoadLastObjects, which passes it to LoadLayers to
        ' choose which layers to preload.
        lastGeoTypes = New List(Of GeoType)
        lastGeoTypes.Add(GeoType.Point)

        labMessage.Text = "" 'Clear

        LoadLastObjects()
    End Sub
    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim itemName As String
            Dim selectedItem As GeoFileItem

            Dim fdlg As New ValbeLix
            Dim path = App.AppGlobals.Settings.inputDialogPath
            fdlg.SetPath(path)
            ' Despite its name, FilterEverything lets only point-geometry items through.
            fdlg.Filter = AddressOf FilterEverything
            Dim result = fdlg.ShowDialog
            selectedItem = fdlg.GeoFileItem

            If selectedItem Is Nothing Then Exit Sub

            itemName = selectedItem.FullFeatureName
            ' A GeoPackage is a container file, so its full file name is remembered as the dialog
            ' path; for other files only the folder is kept.
            If selectedItem.FileType = GeoFileType.GeoPackage Then
                App.AppGlobals.Settings.inputDialogPath = selectedItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(selectedItem.FullFileName)
            End If

            ' The item is added without checking for duplicates, so picking the same layer twice
            ' leaves two entries in the combo.
            LayerCombo.Items.Add(itemName)
            Dim newIndex = LayerCombo.Items.Count - 1
            ' Selecting the new entry changes the combo text, which already fires CheckValues
            ' through LayerCombo_TextChanged.
            LayerCombo.SelectedIndex = newIndex

            CheckValues()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Function FilterEverything(arg As FileItem) As Boolean
        Return arg.GeoItem.GeoType = GeoType.Point
    End Function
    Private Function FilterVector(arg As FileItem) As Boolean
        ' Only GeoPackage and Shapefile outputs can be chosen in the save dialog.
        Return arg.GeoItem.FileType = GeoFileType.GeoPackage Or arg.GeoItem.FileType = GeoFileType.Shapefile
    End Function

    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            If LayerCombo.Text = String.Empty Then
                MsgBox("Please select Input Layer containing your Points before setting the Output Name", MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
                Exit Sub
            End If

            Dim fname As String
            Dim isNew As Boolean
            Dim createOk As Boolean
            Dim geofileOut As GeoFileItem

            Dim fdlg = New ValbeLix
            Dim path = App.AppGlobals.Settings.outputDialogPath
            fdlg.SetPath(path)
            fdlg.Filter = AddressOf FilterVector
            geofileOut = fdlg.Save

            If geofileOut IsNot Nothing Then
                If geofileOut.FileType = GeoFileType.GeoPackage Then
                    ' For a GeoPackage the output name is the file name, then a string-table
                    ' separator, then the layer name, so one file can hold several layers.
                    fname = geofileOut.FullFileName & App.StringTable.Lookup(5310) & geofileOut.LayerName
                    App.AppGlobals.Settings.outputDialogPath = geofileOut.FullFileName
                Else
                    fname = geofileOut.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(geofileOut.FullFileName)
                End If

                ' The path check and the later IsLayerFileValid call must both succeed for the
                ' name to be kept; if creation fails, the name is emptied.
                isNew = App.PathValidator.IsValidPath(fname, App.StringTable.Lookup(1586))
                If isNew Then
                    createOk = App.LayerService.IsLayerFileValid(fname)
                    If Not createOk Then
                        MsgBox("Cannot create new Text Layer " & fname)
                        fname = String.Empty
                    End If
                End If
            Else
                fname = String.Empty
            End If
            ' BuildResultPath is also called when the name is empty, either after a cancelled
            ' dialog or after a failed check.
            Dim textureFileName As String = App.LayerService.BuildResultPath(fname)
            'Imposta il nome file nella Box
            txtResult.Text = textureFileName

            CheckValues()
        Catch ex As Exception
            MsgBox(ex.Message)
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click

        Dim cyvovo As New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))

        Dim inputLayer As String
        Dim outputLayer As String
        Dim tolerance As String
        Dim bUseLoops As Boolean
        Dim errNum As Integer

        inputLayer = LayerCombo.Text
        outputLayer = txtResult.Text

        Dim errmsg As String = ""

        '   ----------------- CONTROLLI PRELIMINARI ----------------------
        If Not App.InputValidator.CheckLayerSelection(inputLayer, errmsg, "") Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = errmsg
            ' The result dialog opens at the wizard's top-left corner and takes the wizard's
            ' owner, so it stays in front of the same main window.
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If

        tolerance = txtTolerance.Text
        bUseLoops = chkLoops.Checked

        ' The tolerance conversion relies on CheckValues having enabled Finish only for numeric,
        ' positive text; the loops checkbox value is passed negated.
        errNum = cyvovo.ConnectUnstructuredPoints(inputLayer, outputLayer, Convert.ToDouble(tolerance), Not bUseLoops)
        ' A return of zero means success and is the only case that stores the output path; any
        ' other value clears the stored result path.
        If errNum = 0 Then
            App.ResultStore.SaveResultPath(outputLayer)
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Digital Surface Model calculation ended abnormally."
        End If

        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        Dim result As Windows.Forms.DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    Private Sub LayerCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LayerCombo.SelectedIndexChanged

    End Sub
    Private Sub LayerCombo_TextChanged(sender As Object, e As EventArgs) Handles LayerCombo.TextChanged
        CheckValues()
    End Sub
    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        CheckValues()
    End Sub

    ''' <summary>
    ''' Checks if the input data has been filled
    ''' </summary>
    Private Sub CheckValues()

        Dim idxLay As String
        Dim idxRes As String

        Dim nomeLay As String
        Dim nomeRes As String

        idxLay = LayerCombo.Text

        ' The checks run in a fixed order and stop at the first failure, so the label always shows
        ' the earliest missing or invalid input.
        If Trim(idxLay).Length = 0 Then
            labMessage.Text = "Input layer not set"
            cmdFinish.Enabled = False
            Exit Sub
        Else
            idxRes = txtResult.Text
            nomeLay = idxLay
            If Not App.PathValidator.IsValidPath(nomeLay, App.StringTable.Lookup(1586)) Then
                labMessage.Text = "Input layer cannot be used"
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        If Trim(idxRes).Length = 0 Then
            labMessage.Text = "Output layer not set"
            cmdFinish.Enabled = False
            Exit Sub
        Else
            nomeRes = idxRes
        End If

        ' The units label is refreshed only once both layers are set, so it can show units from an
        ' earlier valid state.
        lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(idxLay)

        ' For example, "0" or "abc" disables Finish, while "0.5" enables it when both layers are
        ' valid.
        If IsNumeric(Trim(txtTolerance.Text)) Then
            Dim temp As Double = Convert.ToDouble(Trim(txtTolerance.Text))
            If temp <= 0 Then
                labMessage.Text = "Tolerance must be >0."
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            labMessage.Text = "Tolerance must be >0."
            cmdFinish.Enabled = False
            Exit Sub

        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True

    End Sub
    Private lastGeoTypes As List(Of GeoType)
    Private Sub LoadLastObjects()
        Dim shps As New Collection
        'popola la combo
        Try
            ' Any exception is shown in a message box; the combo keeps whatever was added before it.
            shps = App.LayerService.LoadLayers(lastGeoTypes)

            If shps Is Nothing Then Exit Sub

            Dim cnt = shps.Count
            If cnt = 0 Then Exit Sub

            ' The Collection is indexed from one, so the loop runs from 1 to Count inclusive.
            For t = 1 To cnt
                Dim newIdx = LayerCombo.Items.Add(shps(t))
            Next t
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim x As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
        Dim keyChar As Char = e.KeyChar
        ' Setting Handled to True discards the keystroke, so FilterKeyChar decides which
        ' characters can reach the tolerance box.
        e.Handled = App.NativeMethods.FilterKeyChar(x, keyChar, False)
    End Sub
    Private Sub txtTolerance_TextChanged(sender As Object, e As EventArgs) Handles txtTolerance.TextChanged
        CheckValues()
    End Sub
End Class
