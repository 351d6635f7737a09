' Builds a wizard form that collects a network file, an origin and a destination point layer, an
' optional barrier layer with a direction, a tolerance, a cut-off and an output path, then passes
' them to wiz.ODMatrix. The constructor fills the three layer combos from App.LayerService. The
' browse buttons append picked layers and update the shared dialog-path settings in
' App.AppGlobals.Settings. Every relevant text change runs CheckForm, which enables cmdFinish only
' when all checks pass. cmdFinish_Click reads the controls, runs the computation, shows the shared
' result dialog modally and then closes the wizard.
Imports GeoCore.Tools
Imports System.IO
Imports GeoCore

Public Class ODMatrixWizard
    ''' <summary>
    ''' Built once, when the field initializers run, from the workspace directory plus a
    ''' string-table entry; only the constructor reads it, to form the help address.
    ''' </summary>
    Dim userAppDataPath As String = App.AppContext.Workspace.Info.DirectoryPath + App.StringTable.Lookup(44614)
    ''' <summary>
    ''' Each of these three lists holds only GeoType.Point after construction and is passed to
    ''' LoadLayers, so each combo is preloaded with point layers only.
    ''' </summary>
    Dim geoTypeOrigin As List(Of GeoCore.GeoType)
    Dim geoTypeDestination As List(Of GeoCore.GeoType)
    Dim geoTypeBarrier As List(Of GeoCore.GeoType)

    ''' <summary>
    ''' InitializeComponent has to run first because helpBrowser, labMessage and the combos used
    ''' below are created there.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ' Этот вызов является обязательным для конструктора.


        Dim stHelp As String = App.StringTable.Lookup(26263) + userAppDataPath + App.StringTable.Lookup(84183)
        ' The help address is the workspace-based path wrapped between two string-table pieces.
        helpBrowser.Navigate(stHelp)

        geoTypeOrigin = New List(Of GeoCore.GeoType)
        geoTypeOrigin.Add(GeoCore.GeoType.Point)

        geoTypeDestination = New List(Of GeoCore.GeoType)
        geoTypeDestination.Add(GeoCore.GeoType.Point)

        geoTypeBarrier = New List(Of GeoCore.GeoType)
        geoTypeBarrier.Add(GeoCore.GeoType.Point)

        labMessage.Text = ""

        ' Each fill appends to its own combo, so the constructor must be the only caller or the
        ' layers are listed twice.
        FillOriginLayer()
        FillDestinLayer()
        FillBarrierLayer()
    End Sub

#Region "FORM"
    ''' <summary>
    ''' Appends to the existing items, so calling it again would list layers twice. A Nothing or
    ''' empty result leaves the list unchanged. Any exception is shown in a message box, leaving
    ''' whatever was added so far.
    ''' </summary>
    Private Sub FillOriginLayer()
        Dim listStr As New Collection
        Try
            listStr = App.LayerService.LoadLayers(geoTypeOrigin)
            ' заполняем список слоёв
            If listStr Is Nothing = False Then
                If listStr.Count > 0 Then

                    ' Collection is one-based, so the loop runs from 1 to Count; with Count = 3 it
                    ' adds items 1, 2 and 3.
                    For i As Integer = 1 To listStr.Count
                        Me.cmbOriginLay.Items.Add(listStr.Item(i))
                    Next

                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as FillOriginLayer, into cmbDestinationLay: it appends, skips a Nothing or
    ''' empty result and shows any exception in a message box.
    ''' </summary>
    Private Sub FillDestinLayer()
        Dim listStr As New Collection
        Try
            listStr = App.LayerService.LoadLayers(geoTypeDestination)
            ' заполняем список слоёв
            If listStr Is Nothing = False Then
                If listStr.Count > 0 Then

                    For i As Integer = 1 To listStr.Count
                        Me.cmbDestinationLay.Items.Add(listStr.Item(i))
                    Next

                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern again, into cmbBarrier, using the point-only barrier list.
    ''' </summary>
    Private Sub FillBarrierLayer()
        Dim listStr As New Collection
        Try
            listStr = App.LayerService.LoadLayers(geoTypeBarrier)
            ' заполняем список слоёв
            If listStr Is Nothing = False Then
                If listStr.Count > 0 Then

                    For i As Integer = 1 To listStr.Count
                        Me.cmbBarrier.Items.Add(listStr.Item(i))
                    Next

                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Needs a network path first, then opens the ValbeLix picker limited by FilterMethod. A picked
    ''' layer is appended to cmbOriginLay and selected, and the form is rechecked.
    ''' </summary>
    Private Sub cmdOriginLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOriginLayer.Click
        ' This is an exact empty test, so whitespace-only text gets past here even though
        ' CheckForm trims it.
        If txtInputNetwork.Text = String.Empty Then
            MsgBox(App.StringTable.Lookup(80912), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
            Exit Sub
        End If


        Try
            Dim layName As String
            Dim geoFileLayer As GeoCore.GeoFileItem
            Dim etFileDia As New ValbeLix
            Dim initDir = App.AppGlobals.Settings.inputDialogPath
            etFileDia.SetPath(initDir)
            etFileDia.Filter = AddressOf FilterMethod


            etFileDia.ShowDialog()

            ' A Nothing item is treated as no pick; the ShowDialog result itself is not read.
            geoFileLayer = etFileDia.GeoFileItem

            If geoFileLayer Is Nothing Then
                Exit Sub
            Else
                layName = geoFileLayer.FullFeatureName
            End If

            ' FileGDB picks store the full file name as the next start path, other types store its
            ' directory; for example, C:\data\pts.tab stores C:\data.
            If geoFileLayer.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = geoFileLayer.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(geoFileLayer.FullFileName)
            End If

            ' The name is appended even if already listed, so picking the same layer twice adds it
            ' twice; with 4 items the new one gets index 4 and becomes selected.
            Me.cmbOriginLay.Items.Add(layName)
            Dim index As Integer = (Me.cmbOriginLay.Items.Count - 1)

            Me.cmbOriginLay.SelectedIndex = index
            CheckForm()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Accepts only items whose geometry is Point; all three layer pickers use it.
    ''' </summary>
    Private Function FilterMethod(ByVal f As FileItem) As Boolean
        Return (f.GeoItem.GeoType = GeoType.Point)
    End Function
    ''' <summary>
    ''' Accepts FileGDB or MapInfo items of any geometry; only the output picker uses it.
    ''' </summary>
    Private Function FilterMethod2(ByVal f As FileItem) As Boolean
        Return ((f.GeoItem.FileType = GeoCore.GeoFileType.FileGDB) Or (f.GeoItem.FileType = GeoCore.GeoFileType.MapInfo))
    End Function

    Private Sub Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbSelectLayer_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbOriginLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' The origin, destination, network and tolerance boxes all route their text changes to
    ''' CheckForm, so the Finish state follows every edit.
    ''' </summary>
    Private Sub cmbOriginLay_TextChanged(sender As Object, e As EventArgs) Handles cmbOriginLay.TextChanged
        CheckForm()
    End Sub

    Private Sub cmbDestinationLay_TextChanged(sender As Object, e As EventArgs) Handles cmbDestinationLay.TextChanged
        CheckForm()
    End Sub

    Private Sub txtInputNetwork_TextChanged(sender As Object, e As EventArgs) Handles txtInputNetwork.TextChanged
        CheckForm()
    End Sub

    ''' <summary>
    ''' Runs its checks in a fixed order and stops at the first failure, showing that message and
    ''' disabling cmdFinish. Only one message is shown at a time, and the order decides which.
    ''' </summary>
    Private Sub CheckForm()
        ' исходная сеть
        Dim curText As String = Trim(txtInputNetwork.Text)
        If curText.Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(80636)
            cmdFinish.Enabled = False

            Exit Sub
        End If
        ' входной слой точек-источников
        curText = cmbOriginLay.Text
        ' Emptiness is tested on the trimmed text, but the untrimmed text goes to IsValidPath.
        If Trim(curText).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(82139)
            cmdFinish.Enabled = False
            Exit Sub
        Else

            If Not App.PathValidator.IsValidPath(curText, App.StringTable.Lookup(1586)) Then
                labMessage.Text = App.StringTable.Lookup(82198)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If
        ' точечный слой-цели
        curText = cmbDestinationLay.Text
        If Trim(curText).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(82259)
            cmdFinish.Enabled = False
            Exit Sub
        Else
            If Not App.PathValidator.IsValidPath(curText, App.StringTable.Lookup(1586)) Then
                labMessage.Text = App.StringTable.Lookup(47584)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        ' Выходной файл
        curText = txtResult.Text
        ' The output box is only checked for being non-empty; its path is not validated here.
        If Trim(curText).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(82328)
            cmdFinish.Enabled = False
            Exit Sub
        End If


        ' Блокирующий слой
        curText = cmbBarrier.Text
        ' The barrier is optional: empty text skips validation, but whitespace-only text is not ""
        ' and is validated.
        If curText <> "" Then
            If Not App.PathValidator.IsValidPath(curText, App.StringTable.Lookup(1586)) Then
                labMessage.Text = App.StringTable.Lookup(80681)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        ' Tolerance

        If Not IsNumeric(Trim(txtTolerance.Text)) Then
            ' Tolerance must be numeric after trimming; "" or "abc" disables Finish, while "0.5"
            ' passes.
            labMessage.Text = App.StringTable.Lookup(82371)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' Reached only when every check above has passed.
        labMessage.Text = ""
        cmdFinish.Enabled = True

    End Sub


    ''' <summary>
    ''' Uses a standard OpenFileDialog with CheckPathExists and CheckFileExists, so only an existing
    ''' file can be returned.
    ''' </summary>
    Private Sub cmdInputNetwork_Click(sender As Object, e As EventArgs) Handles cmdInputNetwork.Click
        Try
            Dim layName As String
            Dim initDir = App.AppGlobals.Settings.inputDialogPath
            Dim fd As New OpenFileDialog
            fd.Filter = App.StringTable.Lookup(80821)
            fd.DefaultExt = App.StringTable.Lookup(80880)
            fd.CheckPathExists = True
            fd.CheckFileExists = True
            fd.InitialDirectory = initDir
            fd.FilterIndex = 0
            fd.Title = App.StringTable.Lookup(80887)
            Dim drez As DialogResult = fd.ShowDialog

            If drez = DialogResult.OK Then
                layName = fd.FileName
                ' Only a confirmed pick updates the shared input start directory.
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(fd.FileName)
            Else
                layName = String.Empty

            End If

            ' A cancel writes String.Empty, which clears any earlier network choice and, through
            ' TextChanged, disables Finish.
            txtInputNetwork.Text = layName

        Catch ex As Exception
            MsgBox(ex.Message)
            txtInputNetwork.Text = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Requires network, origin and destination before choosing an output through ValbeLix.Save
    ''' with FilterMethod2. The chosen name is turned into a result path by BuildResultPath.
    ''' </summary>
    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            Dim layName As String
            If Me.txtInputNetwork.Text = String.Empty Or Me.cmbOriginLay.Text = String.Empty Or Me.cmbDestinationLay.Text = String.Empty Then
                MsgBox(App.StringTable.Lookup(82064), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
                Exit Sub
            End If
            Dim etFileDia As New ValbeLix
            Dim initDir = App.AppGlobals.Settings.outputDialogPath
            etFileDia.SetPath(initDir)

            etFileDia.Filter = AddressOf FilterMethod2
            Dim geoFileLayer As GeoCore.GeoFileItem = etFileDia.Save()
            Dim resValid As Boolean
            If geoFileLayer IsNot Nothing Then
                If geoFileLayer.FileType = GeoCore.GeoFileType.FileGDB Then
                    ' For FileGDB the layer name is appended to the file name after a string-table
                    ' separator, and the file name itself becomes the next output start path.
                    layName = geoFileLayer.FullFileName + App.StringTable.Lookup(5310) + geoFileLayer.LayerName
                    App.AppGlobals.Settings.outputDialogPath = geoFileLayer.FullFileName
                Else
                    layName = geoFileLayer.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(geoFileLayer.FullFileName)
                End If
                ' IsLayerFileValid runs only when the validator accepts the name; a rejected name
                ' is passed on unchanged.
                If App.PathValidator.IsValidPath(layName, App.StringTable.Lookup(1586)) Then
                    resValid = App.LayerService.IsLayerFileValid(layName)
                    If Not resValid Then
                        MsgBox(App.StringTable.Lookup(45431) + layName)
                        layName = String.Empty
                    End If
                End If
            Else
                layName = String.Empty
            End If

            ' Every branch, including a cancel that left layName empty, goes through
            ' BuildResultPath, and txtResult shows its return value rather than layName.
            Dim resM As String = App.LayerService.BuildResultPath(layName)

            txtResult.Text = resM
            CheckForm()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' On any exception the output box is cleared, which disables Finish through CheckForm.
            txtResult.Text = String.Empty
        End Try

    End Sub

    ''' <summary>
    ''' Reads the controls as they are at click time. The tolerance stays 0 if its text is not
    ''' numeric; CheckForm normally prevents that, since Finish is otherwise disabled.
    ''' </summary>
    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        Dim wiz As New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))

        Dim originLayer = cmbOriginLay.Text
        Dim destinationLayer = cmbDestinationLay.Text
        Dim inputNetwork = txtInputNetwork.Text
        Dim resultStr = txtResult.Text
        Dim tolerance As Double
        If IsNumeric(Trim(txtTolerance.Text)) Then
            ' The trimmed text is converted to Double implicitly, so the current culture's number
            ' format applies.
            tolerance = Trim(txtTolerance.Text)
        End If


        ' opStraight being checked selects searchToNode = True.
        Dim searchToNode As Boolean = opStraight.Checked

        Dim searchDistance As Double
        ' This cut-off is the default used when txtCutOff is empty or non-numeric; "500" gives
        ' 500.
        searchDistance = 1000000000
        If IsNumeric(Trim(txtCutOff.Text)) Then
            searchDistance = Trim(txtCutOff.Text)
        End If

        ' Barrier layer and direction are passed as their raw text, which is empty when no barrier
        ' was chosen.
        Dim res As Integer = wiz.ODMatrix(inputNetwork, originLayer, destinationLayer, resultStr, tolerance, cmbBarrier.Text, cmbBarrierDirection.Text,
                              searchToNode, searchDistance)
        ' A zero result selects one message; any other value also clears
        ' App.ResultStore.ResultPath before selecting another.
        If res = 0 Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)

        End If

        ' The shared result dialog opens at the wizard's top-left corner with the wizard's owner.
        ' After it closes, the wizard closes and is disposed whatever the result.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        Dim drez As DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog


        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub txtTolerance_TextChanged(sender As Object, e As EventArgs) Handles txtTolerance.TextChanged
        CheckForm()
    End Sub

    ''' <summary>
    ''' Shared by the tolerance and cut-off boxes; a True return from FilterKeyChar marks the key
    ''' handled, so that character is not entered.
    ''' </summary>
    Private Sub txtTolerance_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTolerance.KeyPress, txtCutOff.KeyPress
        Dim tb As TextBox = CType(sender, TextBox)
        Dim key As Char = e.KeyChar
        e.Handled = App.NativeMethods.FilterKeyChar(tb, key, False)
    End Sub
    ''' <summary>
    ''' Mirrors cmdOriginLayer_Click for cmbDestinationLay, with the same network precondition,
    ''' point filter, start-path update and duplicate appending.
    ''' </summary>
    Private Sub cmdDestinationLayer_Click(sender As Object, e As EventArgs) Handles cmdDestinationLayer.Click
        If Me.txtInputNetwork.Text = String.Empty Then
            MsgBox(App.StringTable.Lookup(80912), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
            Exit Sub
        End If


        Try
            Dim layName As String
            Dim geoFileLayer As GeoCore.GeoFileItem
            Dim etFileDia As New ValbeLix
            Dim initDir = App.AppGlobals.Settings.inputDialogPath
            etFileDia.SetPath(initDir)
            etFileDia.Filter = AddressOf FilterMethod
            Dim drez As DialogResult = etFileDia.ShowDialog

            geoFileLayer = etFileDia.GeoFileItem

            If geoFileLayer Is Nothing Then
                Exit Sub
            Else
                layName = geoFileLayer.FullFeatureName
            End If

            If geoFileLayer.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = geoFileLayer.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(geoFileLayer.FullFileName)
            End If

            Me.cmbDestinationLay.Items.Add(layName)
            Dim index As Integer = (Me.cmbDestinationLay.Items.Count - 1)

            Me.cmbDestinationLay.SelectedIndex = index
            CheckForm()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same picker flow as the origin and destination buttons, plus a refresh of the direction
    ''' choices for the new barrier.
    ''' </summary>
    Private Sub cmdSelectBarrier_Click(sender As Object, e As EventArgs) Handles cmdSelectBarrier.Click
        If Me.txtInputNetwork.Text = String.Empty Then
            MsgBox(App.StringTable.Lookup(80912), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
            Exit Sub
        End If


        Try
            Dim layName As String
            Dim geoFileLayer As GeoCore.GeoFileItem
            Dim etFileDia As New ValbeLix
            Dim initDir = App.AppGlobals.Settings.inputDialogPath
            etFileDia.SetPath(initDir)
            etFileDia.Filter = AddressOf FilterMethod
            Dim drez As DialogResult = etFileDia.ShowDialog

            geoFileLayer = etFileDia.GeoFileItem

            If geoFileLayer Is Nothing Then
                Exit Sub
            Else
                layName = geoFileLayer.FullFeatureName
            End If

            If geoFileLayer.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = geoFileLayer.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(geoFileLayer.FullFileName)
            End If

            Me.cmbBarrier.Items.Add(layName)
            Dim index As Integer = (Me.cmbBarrier.Items.Count - 1)

            Me.cmbBarrier.SelectedIndex = index
            ' When the selection changes the text, cmbBarrier_TextChanged also runs this same fill
            ' and CheckForm, so they can run twice for one pick.
            App.ComboBoxHelper.FillDirectionsField(cmbBarrierDirection, cmbBarrier.Text, App.StringTable.Lookup(59400))
            CheckForm()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the direction list in step with the barrier text, including text typed directly into
    ''' the box, and rechecks the form.
    ''' </summary>
    Private Sub cmbBarrier_TextChanged(sender As Object, e As EventArgs) Handles cmbBarrier.TextChanged
        App.ComboBoxHelper.FillDirectionsField(cmbBarrierDirection, cmbBarrier.Text, App.StringTable.Lookup(59400))
        CheckForm()
    End Sub


#End Region

End Class
