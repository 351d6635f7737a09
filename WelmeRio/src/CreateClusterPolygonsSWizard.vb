' A wizard form that gathers an input layer, an output path, a cluster tolerance and a holes
' option, then runs a points-to-cluster-polygons task. The constructor opens the help page and
' fills the layer list with layers loaded for the point geometry type. The two browse buttons fill
' the layer combo box and the output text box. Every change to the combo box, output box or
' tolerance box calls refreshCommandButton, which enables Finish only when all its checks pass.
' Finish checks the input layer again, runs the task, records the outcome and shows the shared
' result dialog before closing this form.
Imports AlneRix
Imports GeoCore

Public Class CreateClusterPolygonsSWizard

  ''' <summary>
  ''' Built when the field is initialized, before the constructor body runs, so the workspace must
  ''' already be available when the form is created.
  ''' </summary>
  Private _helpPath As String = App.AppContext.Workspace.Info.DirectoryPath & App.StringTable.Lookup(44614)

  ''' <summary>
  ''' Geometry types handed to LoadLayers; the constructor puts only Point in it.
  ''' </summary>
  Private _geoList As List(Of GeoType)

  Public Sub New()

    ' This call is required by the designer.
    InitializeComponent()

    ' The help URL is the help path wrapped between two looked-up strings.
    Dim patToUrl As String = App.StringTable.Lookup(26263) & _helpPath & App.StringTable.Lookup(48412)
    helpBrowser.Navigate(patToUrl)

    _geoList = New List(Of GeoType)

    _geoList.Add(GeoType.Point)

    labMessage.Text = ""

    ' Default parameters

    initInputLayer()

  End Sub


  Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
    'Select an input Feature Layer

    Dim tStr As String

    Try


      Dim efdStats As New GeoCore.Tools.ValbeLix
      ' The dialog opens at the input folder remembered from the last browse.
      Dim lastTitle = App.AppGlobals.Settings.inputDialogPath
      efdStats.SetPath(lastTitle)
      efdStats.Filter = AddressOf filterFiles
      Dim drStats As DialogResult = efdStats.ShowDialog
      Dim gfiStats As GeoFileItem = efdStats.GeoFileItem

      ' A cancelled dialog gives no item, so the form is left unchanged.
      If (gfiStats Is Nothing) Then
        Exit Sub
      Else
        tStr = gfiStats.FullFeatureName
      End If

      ' For a file geodatabase the geodatabase path itself is remembered; for any other type, its
      ' containing folder is remembered.
      If (gfiStats.FileType = GeoFileType.FileGdb) Then
        App.AppGlobals.Settings.inputDialogPath = gfiStats.FullFileName
      Else
        App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(gfiStats.FullFileName)
      End If
      Me.LayerComboBox.Items.Add(tStr)
      ' Selecting the last index makes the newly appended entry the current one.
      Dim nn = Me.LayerComboBox.Items.Count - 1
      Me.LayerComboBox.SelectedIndex = nn


      refreshCommandButton()
    Catch ex As Exception
      MsgBox(ex.Message)
    End Try
  End Sub

  Private Function filterFiles(item As GeoCore.Tools.FileItem) As Boolean

    Return item.GeoItem.GeoType = GeoType.Point

  End Function


  Private Function filterFilesOutput(item As GeoCore.Tools.FileItem) As Boolean

    ' Only file geodatabase and shapefile items are offered as output targets.
    Return item.GeoItem.FileType = GeoFileType.FileGdb Or item.GeoItem.FileType = GeoFileType.ShapeFile

  End Function

  Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click

    Try

      If LayerComboBox.Text = String.Empty Then
        MsgBox("Please select a defined image in the first textbox", MsgBoxStyle.OkOnly, "Warning!")
        Exit Sub
      End If

      'Choose output path and file name

      Dim nTitle As String
      Dim fileOk As Boolean
      Dim ok As Boolean

      Dim efd As New GeoCore.Tools.ValbeLix
      Dim lastPath = App.AppGlobals.Settings.outputDialogPath
      efd.SetPath(lastPath)

      efd.Filter = AddressOf filterFilesOutput

      ' A cancelled save yields Nothing, which leads to an empty path below.
      Dim gfi As GeoFileItem = efd.Save
      If gfi IsNot Nothing Then
        If (gfi.FileType = GeoFileType.FileGdb) Then
          ' A geodatabase output combines the geodatabase path and the layer name, e.g.
          ' C:\data\a.gdb plus clusters gives C:\data\a.gdb\clusters.
          nTitle = gfi.FullFileName & "\" & gfi.LayerName
          App.AppGlobals.Settings.outputDialogPath = gfi.FullFileName
        Else
          nTitle = gfi.FullFileName
          App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(gfi.FullFileName)
        End If

        ' If this check fails, nTitle keeps its value and no message is shown.
        ok = App.PathValidator.IsValidPath(nTitle, App.StringTable.Lookup(1586))

        If ok = True Then

          ' A layer path that fails this check is reported and then cleared.
          fileOk = App.LayerService.IsLayerFileValid(nTitle)
          If fileOk = False Then
            MsgBox(App.StringTable.Lookup(45431) & nTitle)
            nTitle = String.Empty
          End If

        End If

      Else
        nTitle = String.Empty
      End If

      ' The built path may come from an empty title; setting txtResult raises TextChanged, which
      ' refreshes the Finish button.
      Dim fileTitle1 As String = App.LayerService.BuildResultPath(nTitle)

      txtResult.Text = fileTitle1

      refreshCommandButton()

    Catch exc As Exception
      MsgBox(exc.Message)
      ' Clearing the output box makes refreshCommandButton disable Finish.
      txtResult.Text = String.Empty
    End Try

  End Sub

  Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click

    Dim eT As CYVOVOOutRun
    eT = New CYVOVOOutRun(True)

    Dim inputLayer As String = LayerComboBox.Text
    Dim outputLayer As String = txtResult.Text

    Dim result As Integer

    Dim resultText As String = ""
    ' On failure resultText holds the reason, which is shown in the result dialog before this form
    ' is closed without running the task.
    If Not App.InputValidator.CheckLayerSelection(inputLayer, resultText, "") Then
      App.AppContext.MainForms.ResultDialog.labRes.Text = resultText
      App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
      App.AppContext.MainForms.ResultDialog.Left = Me.Left
      App.AppContext.MainForms.ResultDialog.Top = Me.Top
      App.AppContext.MainForms.ResultDialog.Owner = Owner
      App.AppContext.MainForms.ResultDialog.ShowDialog()
      Me.Close()
      Me.Dispose()
      Exit Sub
    End If

    ' Finish is enabled only after refreshCommandButton has accepted this text as a number above
    ' zero.
    Dim cTol As Double = Convert.ToDouble(txtTolerance.Text)
    Dim rh As Boolean = chkHoles.Checked

    result = eT.PointsToClusterPolygonsS(inputLayer, outputLayer, cTol, rh)

    ' A result of 0 means success, and the output path is saved; any other value clears the stored
    ' result path.
    If result = 0 Then
      App.ResultStore.SaveResultPath(outputLayer)
      App.AppContext.MainForms.ResultDialog.labRes.Text = "Task completed"
    Else
      App.ResultStore.ResultPath = ""
      App.AppContext.MainForms.ResultDialog.labRes.Text = "Task did not complete due to some errors"
    End If

    App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
    App.AppContext.MainForms.ResultDialog.Left = Me.Left
    App.AppContext.MainForms.ResultDialog.Top = Me.Top
    App.AppContext.MainForms.ResultDialog.Owner = Owner
    App.AppContext.MainForms.ResultDialog.ShowDialog()

    Me.Close()
    Me.Dispose()


  End Sub

  Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
    'Close the window
    Me.Close()

  End Sub


  Private Sub LayerComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayerComboBox.SelectedIndexChanged
  End Sub

  Private Sub LayerComboBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LayerComboBox.TextChanged

    refreshCommandButton()

  End Sub

  Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
    'Use the control text to set the finish button
    refreshCommandButton()

  End Sub

  Private Sub refreshCommandButton()

    Dim inputLayer As String = LayerComboBox.Text

    'if inputLayer is not empty
    If Trim(inputLayer).Length = 0 Then
      labMessage.Text = "Select an input raster"
      cmdFinish.Enabled = False
      Exit Sub
    End If

    Dim outputLayer As String = txtResult.Text

    If Not App.PathValidator.IsValidPath(inputLayer, App.StringTable.Lookup(1586)) Then
      labMessage.Text = "Select a shapefile or geodatabase layer"
      cmdFinish.Enabled = False
      Exit Sub
    End If

    If Trim(outputLayer).Length = 0 Then
      labMessage.Text = "Enter an Output Layer Name"
      cmdFinish.Enabled = False
      Exit Sub
    Else
      'Set the measure unit as the cell size unit
      lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(inputLayer)
    End If

    Dim tresh As Double

    ' Both "0" and "abc" end with the same message: one fails the sign test and the other fails
    ' the numeric test.
    If IsNumeric(Trim(txtTolerance.Text)) Then
      tresh = Convert.ToDouble(Trim(txtTolerance.Text))
      If tresh <= 0 Then
        labMessage.Text = "Cluster tolerance must be > 0"
        cmdFinish.Enabled = False
        Exit Sub
      End If
    Else
      labMessage.Text = "Cluster tolerance must be > 0"
      cmdFinish.Enabled = False
      Exit Sub
    End If

    labMessage.Text = ""
    cmdFinish.Enabled = True


  End Sub

  Private Sub initInputLayer()

    Dim lyrs As Collection = New Collection

    Try
      ' LoadLayers returns a VB Collection, which is 1-based, hence the loop from 1 to Count.
      lyrs = App.LayerService.LoadLayers(_geoList)

      If lyrs IsNot Nothing AndAlso lyrs.Count > 0 Then

        Dim nc = lyrs.Count
        For i As Integer = 1 To nc

          Dim newn = Me.LayerComboBox.Items.Add(lyrs(i))

        Next
      End If

    Catch ex As Exception
      MsgBox(ex.Message)
    End Try

  End Sub

  Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress

    Dim edi As TextBox = sender
    Dim ch As Char = e.KeyChar

    ' Setting Handled to True suppresses the typed character, and FilterKeyChar decides which
    ' characters are suppressed.
    e.Handled = App.NativeMethods.FilterKeyChar(edi, ch, False)

  End Sub

  Private Sub txtTolerance_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
    refreshCommandButton()
  End Sub
End Class
