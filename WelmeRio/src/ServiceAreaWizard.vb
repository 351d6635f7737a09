' Collects the inputs for a service area run (a network file, a point start layer, an optional
' point barrier layer with a direction, tolerance, cutoff and a result path) and passes them to
' AlneRix.CYVOVOOutRun.ServiceArea. The constructor loads a help page, sets the point-only type
' filters and fills the start and barrier combos from LoadLayers. Every picker and text change
' ends in CheckSettings, which decides whether Finish is enabled. The pickers read and write the
' shared inputDialogPath and outputDialogPath settings, so each dialog opens where the last one of
' its kind left off. Finish shows the shared result dialog over the wizard, then closes and
' disposes the wizard.
Option Explicit On
Option Strict On

Imports System.IO

Public Class ServiceAreaWizard

    ''' <summary>
    ''' Built from the workspace directory plus a string-table entry when the field is initialized,
    ''' which happens before the constructor body runs, so the constructor can already use it.
    ''' </summary>
    Dim HelpDir As String = App.AppContext.Workspace.Info.DirectoryPath & App.StringTable.Lookup(44614)
    Sub New()
        InitializeComponent()
        ' The help address is HelpDir placed between two string-table entries.
        Dim SourceFile As String = App.StringTable.Lookup(26263) & HelpDir & App.StringTable.Lookup(84894)
        helpBrowser.Navigate(SourceFile)

        ' Both type lists hold only GeoType.Point. They must exist before LoadInputMru and
        ' LoadBarriMru pass them to LoadLayers.
        m_startMruName = New List(Of GeoCore.GeoType)
        m_startMruName.Add(GeoCore.GeoType.Point)
        m_barriMruName = New List(Of GeoCore.GeoType)
        m_barriMruName.Add(GeoCore.GeoType.Point)


        labMessage.Text = ""

        LoadInputMru()
        LoadBarriMru()
    End Sub

    ''' <summary>
    ''' Requires a network first. The start layer is picked through ValbeLix, restricted by
    ''' IsStartItem, and opens at the shared input path.
    ''' </summary>
    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        If txtInputNetwork.Text = String.Empty Then
            MsgBox(App.StringTable.Lookup(80912), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
            Exit Sub
        End If
        Try
            Dim Dlg As New GeoCore.Tools.ValbeLix
            Dim theInputDialogPath As String = App.AppGlobals.Settings.inputDialogPath
            Dlg.SetPath(theInputDialogPath)
            Dlg.Filter = AddressOf IsStartItem
            Dlg.ShowDialog()

            Dim theGeoFileItem As GeoCore.GeoFileItem = Dlg.GeoFileItem
            If theGeoFileItem Is Nothing Then Exit Sub
            Dim LyrName As String = theGeoFileItem.FullFeatureName

            ' For a file geodatabase the item's full file name itself is remembered as the next
            ' start location; for other types its containing directory is. The network and barrier
            ' pickers read the same setting.
            If theGeoFileItem.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = theGeoFileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(theGeoFileItem.FullFileName)
            End If

            ' Every pick is appended, even if that name is already listed, and the new last entry
            ' is selected. The cutoff field list is then rebuilt from that layer.
            cmbLay.Items.Add(LyrName)

            Dim i As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = i
            App.ComboBoxHelper.FillCoboboxWithAllFieldNames(cmbCutoffField, cmbLay.Text)
            CheckSettings()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Used by both the start layer and barrier pickers, so only point items are offered in either.
    ''' </summary>
    Private Function IsStartItem(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoCore.GeoType.Point
    End Function

    ''' <summary>
    ''' Limits the result target to a file geodatabase or a shapefile.
    ''' </summary>
    Private Function IsOutputItem(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or item.GeoItem.FileType = GeoCore.GeoFileType.Shapefile
    End Function

    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            ' The result can only be chosen once a network and a start layer are set.
            If txtInputNetwork.Text = String.Empty Or cmbLay.Text = String.Empty Then
                MsgBox(App.StringTable.Lookup(84559), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
                Return
            End If
            Dim Layer As String
            Dim Dlg As New GeoCore.Tools.ValbeLix
            Dim theOutputDialogPath As String = App.AppGlobals.Settings.outputDialogPath
            Dlg.SetPath(theOutputDialogPath)
            Dlg.Filter = AddressOf IsOutputItem
            Dim layerItem As GeoCore.GeoFileItem = Dlg.Save()
            If layerItem IsNot Nothing Then
                ' For a file geodatabase the target is the geodatabase path, a string-table
                ' separator and the layer name, and the geodatabase path is remembered. For a
                ' shapefile it is the file itself, and its directory is remembered.
                If layerItem.FileType = GeoCore.GeoFileType.FileGDB Then
                    Layer = layerItem.FullFileName & App.StringTable.Lookup(5310) & layerItem.LayerName
                    App.AppGlobals.Settings.outputDialogPath = layerItem.FullFileName
                Else
                    Layer = layerItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(layerItem.FullFileName)
                End If
                ' IsLayerFileValid is only consulted when the target already passes IsValidPath. A
                ' False answer shows a message naming the path and blanks the target.
                Dim LayerExists As Boolean = App.PathValidator.IsValidPath(Layer, App.StringTable.Lookup(1586))
                If LayerExists Then
                    Dim IsOverwrite As Boolean = App.LayerService.IsLayerFileValid(Layer)
                    If IsOverwrite = False Then
                        Dim newMsgBoxResult As MsgBoxResult = MsgBox(App.StringTable.Lookup(45431) & Layer)
                        Layer = String.Empty
                    End If
                End If
            Else
                Layer = String.Empty
            End If
            ' BuildResultPath runs on every branch, including with an empty Layer after a cancel
            ' or a rejection. Its result is what cmdFinish passes on. CheckSettings never looks at
            ' txtResult.
            Dim resultlayer As String = App.LayerService.BuildResultPath(Layer)
            txtResult.Text = resultlayer
            CheckSettings()
        Catch Ex As Exception
            Dim newMsgBoxResult As MsgBoxResult = MsgBox(Ex.Message)
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click

        Dim GeoOut As New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))

        Dim inputlayer As String = cmbLay.Text
        Dim network As String = txtInputNetwork.Text
        Dim resultlayer As String = txtResult.Text
        Dim tolerance As Double
        ' Tolerance stays 0 when its text is not numeric. CheckSettings disables Finish in that
        ' case.
        Dim cutoff As Double = 0
        If IsNumeric(Trim(txtTolerance.Text)) Then tolerance = CDbl(Trim(txtTolerance.Text))
        If IsNumeric(Trim(txtCutoff.Text)) Then cutoff = CDbl(Trim(txtCutoff.Text))
        ' A blank, non-numeric or zero cutoff becomes 1,000,000,000. For example, "" gives 0,
        ' which becomes 1e9, while " 250 " gives 250.
        If cutoff = 0 Then cutoff = 1000000000.0

        ' Barrier, direction and cutoff field are passed as their combo text, so an unused barrier
        ' arrives as an empty string.
        Dim FinishB1 As Integer = GeoOut.ServiceArea(network, inputlayer, resultlayer, tolerance, cmbBarrier.Text, cmbBarrierDirection.Text, cutoff, cmbCutoffField.Text, chkUnreachable.Checked)


        ' A return of 0 selects one result message. Any other value clears ResultStore.ResultPath
        ' and selects another.
        If FinishB1 = 0 Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)


        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
        End If
        ' The shared result dialog is placed at the wizard's top-left corner and given the
        ' wizard's owner. Because it is shown modally, the wizard closes and disposes only after
        ' the dialog is dismissed.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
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

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Any change to the start layer name, typed or selected, rebuilds the cutoff field list from
    ''' that name before revalidating.
    ''' </summary>
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        App.ComboBoxHelper.FillCoboboxWithAllFieldNames(cmbCutoffField, cmbLay.Text)
        CheckSettings()
    End Sub

    Private Sub txtInputNetwork_TextChanged(sender As Object, e As EventArgs) Handles txtInputNetwork.TextChanged
        CheckSettings()
    End Sub


    ''' <summary>
    ''' The checks run in a fixed order, and the first failure sets its message, disables Finish and
    ''' stops. With an empty network and an empty layer, only the network message appears. Cutoff
    ''' and result path are not checked here.
    ''' </summary>
    Private Sub CheckSettings()
        If Trim(txtInputNetwork.Text).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(80636)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim theDatasetName As String = String.Empty
        theDatasetName = cmbLay.Text
        If Trim(theDatasetName).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(84632)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        ' A start layer name that was typed in must pass the same path validation as one that was
        ' picked.
        If App.PathValidator.IsValidPath(theDatasetName, App.StringTable.Lookup(1586)) = False Then

            labMessage.Text = App.StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        ' Blank tolerance text fails this check, so the field must hold a number before Finish is
        ' enabled.
        If IsNumeric(Trim(txtTolerance.Text)) = False Then
            labMessage.Text = App.StringTable.Lookup(82371)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        ' The barrier is optional. It is only validated when its text is non-empty.
        If cmbBarrier.Text <> "" Then
            If App.PathValidator.IsValidPath(cmbBarrier.Text, App.StringTable.Lookup(1586)) = False Then
                labMessage.Text = App.StringTable.Lookup(80681)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True
        Exit Sub
    End Sub
    ''' <summary>
    ''' Type filter passed to LoadLayers for the start layer list.
    ''' </summary>
    Private m_startMruName As List(Of GeoCore.GeoType)


    ''' <summary>
    ''' Collection is 1-based, so the loop runs from 1 to Count. Errors are shown in a message box
    ''' and the combo keeps whatever was added before the failure.
    ''' </summary>
    Sub LoadInputMru()
        ' The new Collection is replaced by LoadLayers' result. A Nothing or empty result leaves
        ' the combo unchanged.
        Dim thelist As New Collection
        Try
            thelist = App.LayerService.LoadLayers(m_startMruName)
            If thelist Is Nothing Then Exit Sub
            If thelist.Count <= 0 Then Exit Sub
            For i As Integer = 1 To thelist.Count
                cmbLay.Items.Add(thelist.Item(i))
            Next ' i
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Type filter passed to LoadLayers for the barrier list.
    ''' </summary>
    Private m_barriMruName As List(Of GeoCore.GeoType)

    ''' <summary>
    ''' Works like LoadInputMru but fills cmbBarrier. Items are appended without clearing, so a
    ''' second call would list them twice.
    ''' </summary>
    Sub LoadBarriMru()
        Dim thelist As New Collection
        Try
            thelist = App.LayerService.LoadLayers(m_barriMruName)
            If thelist Is Nothing Then Exit Sub
            If thelist.Count <= 0 Then Exit Sub
            For i As Integer = 1 To thelist.Count
                cmbBarrier.Items.Add(thelist.Item(i))
            Next ' i
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The network file must exist when chosen. On OK its directory becomes the shared input path.
    ''' A cancel empties the box, and TextChanged then runs CheckSettings, which disables Finish.
    ''' </summary>
    Private Sub cmdInputNetwork_Click(sender As Object, e As EventArgs) Handles cmdInputNetwork.Click
        Try
            Dim theInputDialogPath As String = App.AppGlobals.Settings.inputDialogPath
            Dim dlg As New OpenFileDialog
            dlg.Filter = App.StringTable.Lookup(80821)
            dlg.DefaultExt = App.StringTable.Lookup(80880)
            dlg.CheckPathExists = True
            dlg.CheckFileExists = True
            dlg.InitialDirectory = theInputDialogPath
            dlg.FilterIndex = 0
            dlg.Title = App.StringTable.Lookup(80887)
            Dim ReturnFileName As String
            If dlg.ShowDialog() = DialogResult.OK Then
                ReturnFileName = dlg.FileName
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(dlg.FileName)
            Else
                ReturnFileName = String.Empty
            End If
            txtInputNetwork.Text = ReturnFileName
        Catch ex As Exception
            MsgBox(ex.Message)
            txtInputNetwork.Text = String.Empty
        End Try
    End Sub

    Private Sub txtTolerance_TextChanged(sender As Object, e As EventArgs) Handles txtTolerance.TextChanged
        CheckSettings()
    End Sub


    Private Sub txtTolerance_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim aTextbox As TextBox = CType(sender, TextBox)

        Dim key As Char = e.KeyChar

        ' FilterKeyChar's result becomes e.Handled, and True stops the typed character from
        ' reaching the box.
        e.Handled = App.NativeMethods.FilterKeyChar(aTextbox, key, False)
    End Sub

    ''' <summary>
    ''' Mirrors the start layer picker, with the same point filter and shared path, but fills the
    ''' barrier combo and its direction list instead of the cutoff fields.
    ''' </summary>
    Private Sub cmdSelectBarrier_Click(sender As Object, e As EventArgs) Handles cmdSelectBarrier.Click
        If txtInputNetwork.Text = String.Empty Then
            MsgBox(App.StringTable.Lookup(80912), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
            Exit Sub
        End If
        Try
            Dim Dlg As New GeoCore.Tools.ValbeLix
            Dim theInputDialogPath As String = App.AppGlobals.Settings.inputDialogPath
            Dlg.SetPath(theInputDialogPath)
            Dlg.Filter = AddressOf IsStartItem
            Dlg.ShowDialog()

            Dim theGeoFileItem As GeoCore.GeoFileItem = Dlg.GeoFileItem
            If theGeoFileItem Is Nothing Then Exit Sub
            Dim LyrName As String = theGeoFileItem.FullFeatureName

            If theGeoFileItem.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = theGeoFileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(theGeoFileItem.FullFileName)
            End If

            cmbBarrier.Items.Add(LyrName)

            Dim i As Integer = cmbBarrier.Items.Count - 1
            cmbBarrier.SelectedIndex = i
            ' The direction choices come from the chosen barrier layer together with a
            ' string-table entry.
            App.ComboBoxHelper.FillDirectionsField(cmbBarrierDirection, cmbBarrier.Text, App.StringTable.Lookup(59400))
            CheckSettings()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmbBarrier_TextChanged(sender As Object, e As EventArgs) Handles cmbBarrier.TextChanged
        ' The direction list is rebuilt and the settings rechecked for every barrier text change,
        ' including typed text.
        App.ComboBoxHelper.FillDirectionsField(cmbBarrierDirection, cmbBarrier.Text, App.StringTable.Lookup(59400))
        CheckSettings()
    End Sub
End Class
