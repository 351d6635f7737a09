' A Windows Forms wizard that builds a lines layer from a point layer, using one numeric field for
' direction and one for distance. The constructor loads the help page and lists the open point
' layers. Picking or browsing a layer refills both field lists, and picking an output refills the
' result box. Every such change re-runs checkForm, which enables Finish only when all inputs are
' filled. Finish maps the option buttons to text arguments, calls LinesFromPointDirDist and
' reports the outcome in the shared result dialog before the wizard closes.
Imports AlneRix

Public Class Points2LinesDirDistWizard

    ''' <summary>
    ''' The path ends with a backslash, so file names are appended directly; it is built when the
    ''' field initialises, before the constructor body runs.
    ''' </summary>
    Private homeDir As String = App.AppContext.Workspace.Info.DirectoryPath & "\Scripts\"
    ''' <summary>
    ''' Limits LoadLayers in fillLayerList to point geometry.
    ''' </summary>
    Private layerTypes As List(Of GeoCore.GeoType)

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        'Set up the help
        Dim helpFN As String = "file://" & homeDir & "Points2LinesDirDistWizard.htm"
        helpBrowser.Navigate(helpFN)

        layerTypes = New List(Of GeoCore.GeoType)
        layerTypes.Add(GeoCore.GeoType.Point)

        ' Cleared before fillLayerList so no leftover designer text shows while the list is still
        ' empty.
        Me.labMessage.Text = ""
        fillLayerList()

    End Sub

    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click

        Try
            Dim layName As String

            Dim inPoint As New GeoCore.Tools.ValbeLix()

            ' Set input path
            Dim curDir As String = App.AppGlobals.Settings.inputDialogPath
            inPoint.SetPath(curDir)

            ' Set the filter to ensure only point layers are seen
            inPoint.Filter = AddressOf isGeoLayer

            inPoint.ShowDialog()
            Dim layFile As GeoCore.GeoFileItem = inPoint.GeoFileItem
            ' A cancelled dialog yields Nothing and leaves the form unchanged.
            If layFile Is Nothing Then Exit Sub

            layName = layFile.FullFeatureName
            ' For MapInfo the remembered path is the full file name, because it is the container
            ' holding the layer; for other types it is the folder.
            If layFile.FileType = GeoCore.GeoFileType.MapInfo Then
                App.AppGlobals.Settings.inputDialogPath = layFile.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(layFile.FullFileName)
            End If

            Dim idx As Integer = Me.cmbLay.Items.Add(layName)
            idx = Me.cmbLay.Items.Count - 1

            ' Selecting the entry changes the combo text, which fires cmbLay_TextChanged and
            ' refills the direction and distance fields before checkForm runs again here.
            Me.cmbLay.SelectedIndex = idx
            checkForm()

        Catch ex As Exception
            MsgBox(ex.Message)

        End Try

    End Sub

    Private Function isGeoLayer(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return (item.GeoItem.GeoType = GeoCore.GeoType.Point)
    End Function

    Private Function isGeoOutFile(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return (item.GeoItem.FileType = GeoCore.GeoFileType.MapInfo) Or (item.GeoItem.FileType = GeoCore.GeoFileType.Shapefile)
    End Function


    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click

        Try
            'Get output shapefile path and name
            If Me.cmbLay.Text = String.Empty Then
                MsgBox(App.StringTable.Lookup(45380), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
                Exit Sub
            End If

            ' Get the GeoFileItem
            Dim outPoint As GeoCore.Tools.ValbeLix = New GeoCore.Tools.ValbeLix

            Dim curDir As String = App.AppGlobals.Settings.outputDialogPath
            outPoint.SetPath(curDir)
            outPoint.Filter = AddressOf isGeoOutFile
            ' Save returns Nothing on cancel, and the Else branch then turns that into an empty
            ' name.
            Dim layFile As GeoCore.GeoFileItem = outPoint.Save()

            Dim layName As String
            If layFile IsNot Nothing Then
                If layFile.FileType = GeoCore.GeoFileType.MapInfo Then
                    ' A MapInfo output is named as file and layer joined by the container separator.
                    layName = String.Concat(layFile.FullFileName, App.AppGlobals.LayerSign, layFile.LayerName)
                    App.AppGlobals.Settings.outputDialogPath = layFile.FullFileName
                Else
                    layName = layFile.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(layFile.FullFileName)
                End If

                ' Only a name that passes path validation is then checked as a layer file; a
                ' failed check shows the name and blanks it.
                Dim lay_exist = App.PathValidator.IsValidPath(layName, App.StringTable.Lookup(1586))
                If lay_exist Then
                    Dim retVal = App.LayerService.IsLayerFileValid(layName)
                    If Not retVal Then
                        MsgBox(App.StringTable.Lookup(45431) & layName)
                        layName = String.Empty
                    End If
                End If

            Else
                layName = String.Empty
            End If

            ' Setting the text fires txtResult_TextChanged, so checkForm runs twice here with the
            ' same result.
            Dim outText As String = App.LayerService.BuildResultPath(layName)
            Me.txtResult.Text = outText
            checkForm()

        Catch ex As Exception
            MsgBox(ex.Message)
            ' Any failure leaves the output empty, which keeps Finish disabled.
            Me.txtResult.Text = String.Empty
        End Try

    End Sub


    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        'get parameters
        Dim cyvovoOut As New CYVOVOOutRun(True, Application.StartupPath)

        Dim pointLayer As String = Me.cmbLay.Text
        Dim linesLayer As String = Me.txtResult.Text
        Dim outParam As String = ""
        ' If the point layer fails validation, outParam holds the message; it is shown in the
        ' result dialog and the wizard is closed without running.
        If Not App.InputValidator.CheckLayerSelection(pointLayer, outParam, "") Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = outParam
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            Dim msgRes As DialogResult
            msgRes = App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If

        Dim sAnglType As String
        ' opType3, or no option checked, falls through to "Arcs up to"; these strings are passed
        ' to LinesFromPointDirDist exactly as written.
        If opType0.Checked Then
            sAnglType = "Angle"
        ElseIf opType1.Checked Then
            sAnglType = "Geodetic up to"
        ElseIf opType2.Checked Then
            sAnglType = "Circule up to"
        Else
            sAnglType = "Arcs up to"
        End If

        Dim angUnit As String
        ' The last branch covers opUnit4 and also the case where no unit option is checked.
        If opUnit0.Checked Then
            angUnit = "DMS"
        ElseIf opUnit1.Checked Then
            angUnit = "DECDEG"
        ElseIf opUnit2.Checked Then
            angUnit = "RADIAN"
        ElseIf opUnit3.Checked Then
            angUnit = "GRADIAN"
        Else
            angUnit = "MIL"
        End If

        Dim azimField As String = Me.cmbDir.Text
        Dim radField As String = Me.cmbDist.Text
        Dim res As Integer = cyvovoOut.LinesFromPointDirDist(pointLayer, linesLayer, azimField, radField, sAnglType, angUnit)
        ' A return value of 0 means success; on success the output path is recorded, and any other
        ' value clears ResultPath.
        If res = 0 Then
            'Add new catalog item
            App.ResultStore.SaveResultPath(linesLayer)
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)

        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
        End If

        ' The dialog opens at the wizard's top-left corner and shares its owner, so it stays on
        ' top of the same parent window.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        Dim msgRes2 As DialogResult
        msgRes2 = App.AppContext.MainForms.ResultDialog.ShowDialog()


        ' The wizard is disposed after closing, so each run needs a new instance.
        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' TextChanged covers both typed names and list selections, so the field lists always follow
    ''' the current input text.
    ''' </summary>
    Private Sub cmbLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        fillDirDistList()
        checkForm()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        checkForm()
    End Sub

    ''' <summary>
    ''' The checks run in a fixed order: input empty, input path invalid, output empty, direction
    ''' field empty, distance field empty. The first failure sets its message and disables Finish,
    ''' and only a full pass clears the message and enables it.
    ''' </summary>
    Private Sub checkForm()
        Dim pointLayer As String = Me.cmbLay.Text
        If Trim(pointLayer).Length = 0 Then
            Me.labMessage.Text = App.StringTable.Lookup(45692)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If
        If Not App.PathValidator.IsValidPath(pointLayer, App.StringTable.Lookup(1586)) Then
            Me.labMessage.Text = App.StringTable.Lookup(45737)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim linesLayer As String = Me.txtResult.Text
        If Trim(linesLayer).Length = 0 Then
            Me.labMessage.Text = App.StringTable.Lookup(45796)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        If Trim(Me.cmbDir.Text).Length = 0 Then
            Me.labMessage.Text = App.StringTable.Lookup(77590)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If
        If Trim(Me.cmbDist.Text).Length = 0 Then
            Me.labMessage.Text = App.StringTable.Lookup(77649)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        Me.labMessage.Text = ""
        Me.cmdFinish.Enabled = True
    End Sub

    ''' <summary>
    ''' One handler serves both field combos, since either change can complete the form.
    ''' </summary>
    Private Sub cmbDist_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDist.SelectedIndexChanged, cmbDir.SelectedIndexChanged
        checkForm()
    End Sub

    Private Sub fillLayerList()
        Dim lay_list As New Collection
        Try
            ' LoadLayers returns a Collection, which is 1-based, so the loop runs from 1 to Count.
            lay_list = App.LayerService.LoadLayers(layerTypes)
            If lay_list IsNot Nothing Then
                If lay_list.Count > 0 Then
                    Dim idx As Integer
                    For ke As Integer = 1 To lay_list.Count
                        idx = Me.cmbLay.Items.Add(lay_list(ke))
                    Next
                End If
            End If

        Catch exept As Exception
            ' An exception is only reported, leaving whatever entries were added before it.
            MsgBox(exept.Message)
        End Try


    End Sub

    Private Sub fillDirDistList()
        Dim pointLayer As String = Me.cmbLay.Text
        ' An empty name leaves the field lists as they were; any other name clears both lists
        ' first.
        If pointLayer.Length = 0 Then Exit Sub

        Me.cmbDist.Items.Clear()
        Me.cmbDir.Items.Clear()
        Me.cmbDist.Text = ""
        Me.cmbDir.Text = ""

        ' Both combos receive the same list of numeric fields; a Nothing result leaves them empty,
        ' which keeps Finish disabled.
        Dim sFldList As List(Of String) = App.FieldService.GetFieldNamesList(pointLayer, "Numeric", False)
        If sFldList Is Nothing Then Return
        For Each sFld As String In sFldList
            Dim idx As Integer = Me.cmbDist.Items.Add(sFld)
            idx = Me.cmbDir.Items.Add(sFld)
        Next

    End Sub

    Private Sub opType0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opType0.CheckedChanged
    End Sub

    ''' <summary>
    ''' The label shows the Tag of the checked option, so every option button needs a Tag set, or
    ''' ToString will fail.
    ''' </summary>
    Private Sub opType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opType0.Click, opType1.Click, opType2.Click, opType3.Click
        If opType0.Checked Then
            Me.labDirType.Text = opType0.Tag.ToString
        ElseIf opType1.Checked Then
            Me.labDirType.Text = opType1.Tag.ToString
        ElseIf opType2.Checked Then
            Me.labDirType.Text = opType2.Tag.ToString
        Else
            Me.labDirType.Text = opType3.Tag.ToString
        End If
    End Sub

End Class
