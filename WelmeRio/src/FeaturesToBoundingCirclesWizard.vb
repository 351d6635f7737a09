' A wizard form lets the user pick an input layer and an output path, then calls FeaturesToCircles
' on the two and reports the outcome in the shared result dialog. At construction it loads a local
' help page and fills the layer combo from LayerService, using a list of accepted geometry types.
' The input and output buttons open ValbeLix dialogs with different filter callbacks and remember
' the chosen folders in AppGlobals.Settings. Every change to the combo or the result box reruns
' checkFileAccess, which alone decides whether Finish is enabled.
Imports System
Imports System.Collections.Generic
Imports Microsoft.VisualBasic
Imports GeoCore
Imports GeoCore.Tools
Imports App
Public Class FeaturesToBoundingCirclesWizard

    ''' <summary>
    ''' This is built at field initialisation, so the workspace must already be set up before the
    ''' form is created.
    ''' </summary>
    Dim helpWwwFileName As String = App.AppContext.Workspace.Info.DirectoryPath + "/apps/" + "FeaturesToBoundingCircles.htm"

    ''' <summary>
    ''' These geometry types are passed to LayerService.LoadLayers to decide which layers are listed
    ''' in the combo at start-up.
    ''' </summary>
    Private listInputTypes As List(Of GeoCore.GeoType)

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Dim myPath As String = "file://" + helpWwwFileName + ""
        helpBrowser.Navigate(myPath)

        listInputTypes = New List(Of GeoCore.GeoType)
        listInputTypes.Add(GeoCore.GeoType.Polygon)
        listInputTypes.Add(GeoCore.GeoType.Polygon)
        listInputTypes.Add(GeoCore.GeoType.Point)
        labMessage.Text = ""
        ' fillCmbLay only adds items and selects none, so the combo text stays empty after
        ' construction.
        fillCmbLay()

    End Sub 'New
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim openDia As New ValbeLix
            Dim dirString As String = AppGlobals.Settings.inputDialogPath
            openDia.SetPath(dirString)

            openDia.Filter = AddressOf addLayerFilter

            Dim result As Windows.Forms.DialogResult = openDia.ShowDialog()

            Dim geoItem As GeoFileItem = openDia.GeoFileItem
            ' When the dialog yields no item, the combo and the saved dialog path are left
            ' unchanged.
            If geoItem Is Nothing Then Return

            Dim shortFileName As String = geoItem.FullFeatureName

            ' For a FileGDB the full path itself is remembered; for other types its directory is
            ' kept instead, so the next input dialog opens there.
            If geoItem.FileType = GeoCore.GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = geoItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(geoItem.FullFileName)
            End If
            Dim tmpIdx As Integer = 0
            ' The new entry is appended and selected. Selecting it changes the combo text, which
            ' reruns checkFileAccess through cmbLay_TextChanged.
            tmpIdx = cmbLay.Items.Add(shortFileName)
            Dim j As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = j

            Me.checkFileAccess()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Filter for the input dialog: it admits polygon or point layers, the same types held in
    ''' listInputTypes.
    ''' </summary>
    Private Function addLayerFilter(ByVal file As FileItem) As Boolean
        Return file.GeoItem.GeoType = GeoCore.GeoType.Polygon Or
                file.GeoItem.GeoType = GeoCore.GeoType.Polygon Or file.GeoItem.GeoType = GeoCore.GeoType.Point
    End Function

    ''' <summary>
    ''' Filter for the save dialog: it admits only FileGDB or MapInfo targets.
    ''' </summary>
    Private Function layerType(ByVal file As FileItem) As Boolean
        Return file.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or file.GeoItem.FileType = GeoCore.GeoFileType.MapInfo
    End Function

    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            ' An input layer must be chosen before an output can be picked.
            If cmbLay.Text = String.Empty Then
                Dim sayProb As MsgBoxResult = MsgBox(StringTable.Lookup(45380), , StringTable.Lookup(10131))
                Exit Sub
            End If
            Dim openDia As New ValbeLix
            Dim dirString As String = AppGlobals.Settings.outputDialogPath
            openDia.SetPath(dirString)

            openDia.Filter = AddressOf layerType

            Dim tmpFileName As String
            Dim geoItem As GeoFileItem = openDia.Save()
            Dim fileExists As Boolean
            Dim isOk As Boolean
            If Not geoItem Is Nothing Then

                If geoItem.FileType = GeoCore.GeoFileType.FileGDB Then
                    ' The geodatabase path and the layer name are joined with a backslash, e.g.
                    ' "C:\d\x.gdb" and "roads" give "C:\d\x.gdb\roads".
                    tmpFileName = geoItem.FullFileName + "\" + geoItem.LayerName
                    AppGlobals.Settings.outputDialogPath = geoItem.FullFileName
                Else 'mif
                    tmpFileName = geoItem.FullFileName
                    AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(geoItem.FullFileName)
                End If

                ' A layer check is made only when the path already validates. If an existing
                ' target fails that check, the name is cleared.
                fileExists = PathValidator.IsValidPath(tmpFileName, StringTable.Lookup(1586))
                If fileExists Then
                    isOk = LayerService.IsLayerFileValid(tmpFileName)
                    If Not isOk Then
                        Dim sayProb As MsgBoxResult = MsgBox(StringTable.Lookup(45431) + tmpFileName)

                        tmpFileName = String.Empty
                    End If
                End If

            Else
                tmpFileName = String.Empty
            End If
            ' BuildResultPath gets an empty string after a cancel or a rejected target. Its result
            ' replaces txtResult, and that change triggers checkFileAccess.
            Dim awaitedOutName As String = LayerService.BuildResultPath(tmpFileName)
            txtResult.Text = awaitedOutName
            checkFileAccess()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the output makes checkFileAccess disable Finish.
            txtResult.Text = String.Empty
        End Try
    End Sub
    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        Dim outRun As New AlneRix.CYVOVOOutRun(True, StringTable.Lookup(23134))
        Dim tInText As String = cmbLay.Text
        Dim tResText As String = txtResult.Text
        Dim error1 As String = ""
        ' When the check fails, the error1 text it filled is shown in the result dialog, and the
        ' wizard then closes without running.
        If Not InputValidator.CheckLayerSelection(tInText, error1, "") Then

            App.AppContext.MainForms.ResultDialog.labRes.Text = error1

            App.AppContext.MainForms.ResultDialog.StartPosition = Windows.Forms.FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
        Else

            Dim appRes As Integer = 0
            appRes = outRun.FeaturesToCircles(tInText, tResText)

            ' A return value of 0 counts as success and the result path is saved. Any other value
            ' clears ResultStore.ResultPath.
            If appRes = 0 Then

                ResultStore.SaveResultPath(tResText)
                App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
            Else
                ResultStore.ResultPath = ""
                App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
            End If

            ' The shared result dialog opens modally at the wizard's top-left corner, owned by the
            ' wizard's owner. The wizard is closed and disposed only after that dialog returns.
            App.AppContext.MainForms.ResultDialog.StartPosition = Windows.Forms.FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Owner
            Dim result As Windows.Forms.DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
        End If
    End Sub
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    Private Sub cmbLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        Me.checkFileAccess()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        Me.checkFileAccess()
    End Sub
    ''' <summary>
    ''' The checks run in order: the input must be non-blank, the input path must be valid, and the
    ''' output must be non-blank. The first failure shows its message and disables Finish. The
    ''' output path itself is not validated here.
    ''' </summary>
    Private Sub checkFileAccess()
        Dim tmpStr As String = cmbLay.Text
        If Trim(tmpStr).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim tmpOut As String = txtResult.Text
        Dim fileExists As Boolean = PathValidator.IsValidPath(tmpStr, StringTable.Lookup(1586))

        If Not fileExists Then
            labMessage.Text = StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        If Trim(tmpOut).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True

    End Sub

    Private Sub fillCmbLay()
        Dim fileList As New Collection
        Try
            fileList = LayerService.LoadLayers(listInputTypes)
            If fileList Is Nothing Then
                Exit Sub
            End If
            If fileList.Count > 0 Then
                ' A VB Collection is 1-based, so the loop runs from 1 to Count.
                For i As Integer = 1 To fileList.Count
                    cmbLay.Items.Add(fileList(i))
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tbN As TextBox = CType(sender, TextBox)
        Dim str As Char = e.KeyChar
        ' FilterKeyChar decides e.Handled; when it returns True, the key is suppressed.
        e.Handled = NativeMethods.FilterKeyChar(tbN, str, False)
    End Sub

    ''' <summary>
    ''' This reruns the same Finish-enabling checks.
    ''' </summary>
    Private Sub txtTest_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.checkFileAccess()
    End Sub


End Class
