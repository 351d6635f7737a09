''' <summary>
''' Collects a polyline input layer and an output location, then runs the PolylinesToPoints
''' operation with the chosen options and reports the outcome in the shared result dialog. The input
''' is held in the cmbLay text and the output in the txtResult text. Each change to either text
''' reruns checkEnabled, which enables Finish only when both are acceptable. The pickers start in
''' the last folders used, kept in the global settings, and write the new folders back after each
''' choice. Finish blocks on the result dialog, then closes and disposes the wizard.
''' </summary>
Public Class PolylinesToPointsWizard
    Private strHelpFile As String
    Private lstGeoTypes As List(Of GeoCore.GeoType)

    Public Sub New()

        strHelpFile = App.AppContext.Workspace.Info.DirectoryPath & "\Help\" & "PolylinesToPoints.html"

        Me.InitializeComponent()

        Dim strHelpFileAddress As String = "file:///" & strHelpFile & App.StringTable.Lookup(57482)
        Me.helpBrowser.Navigate(strHelpFileAddress)

        Me.lstGeoTypes = New List(Of GeoCore.GeoType)
        ' Only polyline layers are listed, the same type the input file dialog accepts in
        ' GeoVectorFileItem.
        Me.lstGeoTypes.Add(GeoCore.GeoType.Polyline)
        Me.labMessage.Text = ""

        Call loadLayers()

    End Sub

    Private Sub loadLayers()

        ' LayList is a VB Collection, which is 1-based, so the loop runs from 1 to Count. A
        ' Nothing or empty result adds no items and raises no error.
        Dim LayList As New Collection

        Try
            LayList = App.LayerService.LoadLayers(Me.lstGeoTypes)
            If Not LayList Is Nothing Then
                If LayList.Count > 0 Then

                    For i As Integer = 1 To LayList.Count Step 1
                        Me.cmbLay.Items.Add(LayList(i))
                    Next

                End If
            End If
        Catch ex As Exception
            ' Items added before a failure stay in the combo.
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub cmdInputLayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click

        Try

            Dim eFD As New GeoCore.Tools.ValbeLix

            Dim strIniPath As String = App.AppGlobals.Settings.inputDialogPath
            eFD.SetPath(strIniPath)

            eFD.Filter = AddressOf Me.GeoVectorFileItem

            eFD.ShowDialog()

            Dim eGeoFileItem As GeoCore.GeoFileItem = eFD.GeoFileItem
            ' If the dialog returns no item, the combo and the settings are left unchanged.
            If eGeoFileItem Is Nothing Then Exit Sub


            Dim strInput As String = eGeoFileItem.FullFeatureName
            ' For a FileGDB item the full file name itself is remembered as the next start path.
            ' For other types only its containing directory is remembered.
            If eGeoFileItem.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = eGeoFileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(eGeoFileItem.FullFileName)
            End If

            ' The pick is appended even if it is already listed, and the last index is then
            ' selected. For example, with two items the new one lands at index 2.
            Me.cmbLay.Items.Add(strInput)
            Dim iCount As Integer = Me.cmbLay.Items.Count - 1
            Me.cmbLay.SelectedIndex = iCount
            Call Me.checkEnabled()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Function GeoVectorFileItem(ByVal pFI As GeoCore.Tools.FileItem) As Boolean

        ' This is the dialog filter, and it accepts an item only when its geometry is Polyline.
        Return (pFI.GeoItem.GeoType = GeoCore.GeoType.Polyline)
    End Function

    Private Function GeoOutputFileItem(ByVal pFI As GeoCore.Tools.FileItem) As Boolean

        ' This accepts FileGDB or MapInfo targets. Or evaluates both comparisons.
        Return ((pFI.GeoItem.FileType = GeoCore.GeoFileType.FileGDB) Or (pFI.GeoItem.FileType = GeoCore.GeoFileType.MapInfo))
    End Function

    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResult.Click

        Try
            ' An input is required before the output dialog opens. Without one the user gets a
            ' message and nothing else changes.
            If Me.cmbLay.Text = String.Empty Then
                Dim res As MsgBoxResult = MsgBox(App.StringTable.Lookup(45380), , App.StringTable.Lookup(10131))
                Exit Sub
            End If

            Dim eFD As New GeoCore.Tools.ValbeLix

            Dim strIniPath As String = App.AppGlobals.Settings.outputDialogPath
            eFD.SetPath(strIniPath)

            eFD.Filter = AddressOf Me.GeoOutputFileItem

            Dim eFI As GeoCore.GeoFileItem = eFD.Save()

            Dim strOutput As String
            If Not eFI Is Nothing Then

                ' A geodatabase output is addressed as "file\layer".
                If eFI.FileType = GeoCore.GeoFileType.FileGDB Then
                    ' LayerSign joins the geodatabase file and the layer name.
                    strOutput = eFI.FullFileName & App.AppGlobals.LayerSign & eFI.LayerName
                    App.AppGlobals.Settings.outputDialogPath = eFI.FullFileName
                Else
                    strOutput = eFI.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(eFI.FullFileName)
                End If


                ' The layer-file check runs only for a path that passes IsValidPath. A path that
                ' fails it keeps its text and is still passed to BuildResultPath.
                If App.PathValidator.IsValidPath(strOutput, App.StringTable.Lookup(1586)) = True Then
                    If App.LayerService.IsLayerFileValid(strOutput) = False Then
                        Dim res As MsgBoxResult = MsgBox(App.StringTable.Lookup(45431) & strOutput)
                        strOutput = String.Empty
                    End If
                End If
            Else
                strOutput = String.Empty
            End If

            ' This runs even for an empty strOutput. Setting txtResult raises TextChanged, so
            ' checkEnabled already runs before the explicit call below.
            Dim strResL As String = App.LayerService.BuildResultPath(strOutput)
            Me.txtResult.Text = strResL
            Call Me.checkEnabled()
        Catch ex As Exception
            Dim res As MsgBoxResult = MsgBox(ex.Message)
            ' Clearing the output fires TextChanged, and checkEnabled then disables Finish.
            Me.txtResult.Text = String.Empty
        End Try

    End Sub

    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFinish.Click

        Dim gwRun As New AlneRix.CYVOVOOutRun(True, "PolylinesToPoints")

        Dim strInput As String = Me.cmbLay.Text
        Dim strOutput As String = Me.txtResult.Text
        Dim bZ As Boolean = Me.chkZ.Checked
        Dim bM As Boolean = Me.chkM.Checked

        Dim bDuplicates As Boolean = Me.chkDuplicates.Checked
        Dim bPos As Boolean = Me.chkPos.Checked
        Dim strParam As String
        ' If no option is checked, the mode defaults to "vertices", the same as the first option.
        If Me.opVertices.Checked Then
            strParam = "vertices"
        ElseIf Me.opNodes.Checked Then
            strParam = "nodes"
        ElseIf Me.opMiddle.Checked Then
            strParam = "middle"
        Else
            strParam = "vertices"
        End If


        Dim bAngle As Boolean
        If Me.chkAngle.Checked = True Then
            bAngle = True
        Else
            bAngle = False
        End If

        ' A return of 0 counts as success. Any other value clears the stored result path.
        Dim mRes As Integer = gwRun.PolylinesToPoints(Me.cmbLay.Text, strOutput, strParam, bAngle, bDuplicates, bPos, bZ, bM)

        If mRes = 0 Then
            App.ResultStore.SaveResultPath(strOutput)
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
        End If

        ' The result dialog opens at the wizard's top-left corner under the same owner. ShowDialog
        ' blocks until it closes, and only then is the wizard closed and disposed.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()

        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        Me.Close()

    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged

        ' Typing or picking a layer re-evaluates whether Finish is allowed.
        Call Me.checkEnabled()

    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged

        Call Me.checkEnabled()

    End Sub

    ''' <summary>
    ''' The checks run in order: a blank input (whitespace counts as blank), an input path that
    ''' fails IsValidPath, then a blank output. The first failing check sets its message, disables
    ''' Finish and returns. Past the blank check, the output text is not validated here.
    ''' </summary>
    Private Sub checkEnabled()

        Dim strInput As String = Me.cmbLay.Text
        If Trim(strInput).Length = 0 Then
            Me.labMessage.Text = App.StringTable.Lookup(45692)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim strOutput As String = Me.txtResult.Text
        If Not App.PathValidator.IsValidPath(strInput, App.StringTable.Lookup(1586)) Then
            Me.labMessage.Text = App.StringTable.Lookup(45737)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        If Trim(strOutput).Length = 0 Then
            Me.labMessage.Text = App.StringTable.Lookup(45796)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        Me.labMessage.Text = ""
        Me.cmdFinish.Enabled = True

    End Sub


End Class
