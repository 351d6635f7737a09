' A form lets the user pick a polyline input layer and an output destination, then runs a
' polyline-to-multipoint conversion with optional Z and M flags. The constructor shows a help page
' in the embedded browser and fills the layer combo with polyline layers. The two browse buttons
' update the remembered dialog paths in AppGlobals.Settings and fill the combo or the result box.
' Any text change in either box reruns CheckFinishEnabled, which alone decides whether Finish is
' enabled. Finish passes both texts and the checkbox states to the converter and reports the
' outcome through the shared result dialog.
Option Strict Off
Option Explicit On
Imports System.IO
Imports AlneRix
Imports App
Public Class PolylineToMultipointWizard
    ''' <summary>
    ''' A field initializer runs before the constructor body, so helpFilePath is already set when
    ''' New builds the navigation string.
    ''' </summary>
    Dim helpFilePath As String = App.AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)

    Public Sub New()
        InitializeComponent()
        Dim s As String = StringTable.Lookup(26263) & helpFilePath & StringTable.Lookup(58423)
        helpBrowser.Navigate(s)

        ' lstReqGeoType must be filled before InitGw, because LoadLayers receives it; only
        ' Polyline is requested.
        lstReqGeoType = New List(Of GeoCore.GeoType)
        lstReqGeoType.Add(GeoCore.GeoType.Polyline)
        ' The message is set again on the first TextChanged event of either box, since loading
        ' combo items does not change its text.
        labMessage.Text = ""
        InitGw()
    End Sub
    Dim lstReqGeoType As List(Of GeoCore.GeoType)

    ''' <summary>
    ''' Errors while loading layers are shown in a message box and leave the list as it is.
    ''' Collection is 1-based, hence the loop from 1.
    ''' </summary>
    Private Sub InitGw()
        Dim col As Collection
        col = New Collection
        Try
            col = LayerService.LoadLayers(lstReqGeoType)
            ' A Nothing result leaves the combo empty without any message.
            If col Is Nothing Then Exit Sub
            If col.Count > 0 Then
                Dim i As Integer
                For i = 1 To col.Count
                    cmbLay.Items.Add(col.Item(i))
                Next

            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmdInputLayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim fileDialog As New GeoCore.Tools.ValbeLix
            Dim outputPath As String = AppGlobals.Settings.inputDialogPath
            fileDialog.SetPath(outputPath)
            ' The dialog lists only items whose GeoType is Polyline, matching the layers loaded in
            ' InitGw.
            fileDialog.Filter = AddressOf FilterMethodPolylineM
            Dim dr As DialogResult = fileDialog.ShowDialog
            Dim geoItem As GeoCore.GeoFileItem = fileDialog.GeoFileItem

            If geoItem Is Nothing Then Exit Sub
            Dim outLayer As String = geoItem.FullFeatureName

            ' For DXF the full file name is remembered as the next start path, while other types
            ' remember only their folder.
            If geoItem.FileType = GeoCore.GeoFileType.dxf Then
                AppGlobals.Settings.inputDialogPath = geoItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(geoItem.FullFileName)
            End If
            ' The layer is appended even if it is already listed, then selected. Selecting it
            ' changes cmbLay.Text, which also triggers the TextChanged recheck.
            cmbLay.Items.Add(outLayer)
            Dim sInd As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = sInd
            CheckFinishEnabled()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    Private Function FilterMethodPolylineM(ByVal gi As GeoCore.Tools.FileItem) As Boolean
        Return gi.GeoItem.GeoType = GeoCore.GeoType.Polyline
    End Function
    Private Function FilterMethodAny(ByVal gi As GeoCore.Tools.FileItem) As Boolean
        Return gi.GeoItem.FileType = GeoCore.GeoFileType.DXF Or gi.GeoItem.FileType = GeoCore.GeoFileType.MapInfo
    End Function

    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        ' выбираем выходной слой
        Try

            ' No output is chosen until an input layer is present.
            If cmbLay.Text = String.Empty Then
                MsgBox(StringTable.Lookup(45380), MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
                Exit Sub
            End If
            Dim outLayer As String
            Dim geoItem As GeoCore.GeoFileItem
            Dim fileDialog As New GeoCore.Tools.ValbeLix
            Dim oPath As String = AppGlobals.Settings.outputDialogPath

            fileDialog.SetPath(oPath)
            fileDialog.Filter = AddressOf FilterMethodAny

            geoItem = fileDialog.Save

            ' A Nothing result gives an empty outLayer, which is still passed to BuildResultPath
            ' below.
            If geoItem Is Nothing Then
                outLayer = String.Empty
            Else
                If geoItem.FileType = GeoCore.GeoFileType.dxf Then
                    ' A DXF output name is the file name, a looked-up separator and the layer name
                    ' joined in that order.
                    outLayer = geoItem.FullFileName & StringTable.Lookup(5310) & geoItem.LayerName
                    AppGlobals.Settings.outputDialogPath = geoItem.FullFileName
                Else
                    outLayer = geoItem.FullFileName
                    AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(geoItem.FullFileName)
                End If

                ' Only paths that pass IsValidPath get the layer-file check. A failed check
                ' reports the name and blanks outLayer.
                If PathValidator.IsValidPath(outLayer, StringTable.Lookup(1586)) Then
                    ' проверяем можно ли создать слой с таким именем
                    Dim iRes As Boolean = LayerService.IsLayerFileValid(outLayer)
                    If iRes = False Then
                        MsgBox(StringTable.Lookup(45431) & outLayer)
                        outLayer = String.Empty
                    End If
                End If
            End If
            ' The result box shows whatever BuildResultPath makes of outLayer, including the empty
            ' case. On an exception the box is cleared instead.
            Dim sRes As String = LayerService.BuildResultPath(outLayer)
            txtResult.Text = sRes
            CheckFinishEnabled()

        Catch ex As Exception
            MsgBox(ex.Message)
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        Dim etOut As New CYVOVOOutRun(True, StringTable.Lookup(23134))

        Dim sInput As String = Me.cmbLay.Text
        Dim sOutput As String = Me.txtResult.Text
        Dim zValue As Boolean = chkZ.Checked
        Dim mValue As Boolean = chkM.Checked
        ' A return of 0 counts as success and stores the output path. Any other value clears
        ' ResultStore.ResultPath and shows the failure text.
        Dim res As Integer = etOut.PolylinesToMultipoints(sInput, sOutput, zValue, mValue)
        If res = 0 Then
            ResultStore.SaveResultPath(sOutput)
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If
        ' The result dialog is placed at this form's top-left corner, given the same owner and
        ' shown modally. This form closes only after that dialog is dismissed.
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

    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        CheckFinishEnabled()
    End Sub
    ''' <summary>
    ''' Checks run in order: input not blank, input a valid path, output not blank. The first
    ''' failure sets its own message and disables Finish, and only a full pass enables it. The
    ''' output text is checked only for blankness here.
    ''' </summary>
    Private Sub CheckFinishEnabled()
        Dim cString As String = Me.cmbLay.Text
        If Trim(cString).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim rString As String = Me.txtResult.Text
        If PathValidator.IsValidPath(cString, StringTable.Lookup(1586)) = False Then
            labMessage.Text = StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If Trim(rString).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged


    End Sub

    ''' <summary>
    ''' Editing the result box reruns the same checks, so clearing it disables Finish.
    ''' </summary>
    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        CheckFinishEnabled()
    End Sub
End Class
