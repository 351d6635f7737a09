' Runs a wizard that converts a multipoint layer into a point layer. The constructor loads the
' help page and fills the input combo with the multipoint layers found by LayerService. The input
' is picked there or through a filtered file dialog, and the output through a save dialog. Every
' change to either field reruns selectOpt, which enables Finish only when both are usable. Finish
' runs the conversion, reports the outcome in the shared result dialog, then closes and disposes
' the wizard.
Imports GeoCore
Imports AlneRix

Public Class MultipointToPointWizard
    ''' <summary>
    ''' This initializer runs before the constructor body, so App.AppContext.Workspace must already
    ''' exist when the form is created.
    ''' </summary>
    Private pathHelpFile As String = App.AppContext.Workspace.Info.DirectoryPath & App.StringTable.Lookup(44614)
    ''' <summary>
    ''' Geometry types passed to LoadLayers; only Multipoint is added, so the combo lists only
    ''' multipoint layers.
    ''' </summary>
    Private feaLays As List(Of GeoType)

    Public Sub New()
        InitializeComponent()
        ' The help folder and the page name are joined as they are, with no separator added
        ' between them.
        Dim file As String = "file:///" & pathHelpFile & "MultipointToPointHelp.html"
        helpBrowser.Navigate(file)
        feaLays = New List(Of GeoType)
        feaLays.Add(GeoType.Multipoint)
        labMessage.Text = ""
        ' This must follow the feaLays setup, because fillIntoCmbLay reads that list.
        fillIntoCmbLay()
    End Sub

    Private Sub fillIntoCmbLay()
        Dim queryDataSource As New Collection
        Try
            queryDataSource = App.LayerService.LoadLayers(feaLays)
            If Not IsNothing(queryDataSource) Then
                Select Case queryDataSource.Count > 0
                    Case True
                        Dim count As Integer
                        count = queryDataSource.Count
                        ' A VB Collection is indexed from 1, hence 1 To count rather than 0 To
                        ' count - 1.
                        For idx As Integer = 1 To count
                            cmbLay.Items.Add(queryDataSource(idx))
                        Next
                End Select
            End If
        Catch ex As Exception
            ' On failure, any items already added stay in the combo.
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim valbeLix As New Tools.ValbeLix
            Dim dirPath As String = App.AppGlobals.Settings.inputDialogPath
            valbeLix.SetPath(dirPath)
            valbeLix.Filter = AddressOf filterForMultiPart
            Dim ret = valbeLix.ShowDialog()
            Dim geoFile As GeoFileItem = valbeLix.GeoFileItem
            ' A cancelled dialog leaves GeoFileItem empty, so the saved path and the combo stay
            ' unchanged.
            If IsNothing(geoFile) Then Return
            Dim pathName As String = geoFile.FullFeatureName
            'запоминаем директории при нормальном завершении работы  
            If geoFile.FileType = GeoFileType.GeoPackage Then
                ' For a GeoPackage the package file itself is remembered, so the next dialog
                ' reopens inside it. Other formats remember only their folder.
                App.AppGlobals.Settings.inputDialogPath = geoFile.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(geoFile.FullFileName)
            End If
            cmbLay.Items.Add(pathName)
            ' The new item was added last, so its index is Count - 1. Selecting it also sets the
            ' combo text.
            Dim count As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = count
            selectOpt()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function filterForMultiPart(fi As Tools.FileItem) As Boolean
        Return fi.GeoItem.GeoType = GeoType.Multipoint
    End Function

    Private Function filterForFile(item As Tools.FileItem) As Boolean
        ' Only GeoPackage and Shapefile outputs are offered in the save dialog.
        Return item.GeoItem.FileType = GeoFileType.GeoPackage Or item.GeoItem.FileType = GeoFileType.Shapefile
    End Function

    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            If cmbLay.Text = String.Empty Then
                MsgBox("Empty Input Layer name.", , "Attention !")
                Return
            End If
            Dim pathName As String
            Dim fileExist As Boolean
            Dim result As Boolean
            'диалог сохранения
            Dim dlg As New Tools.ValbeLix
            Dim dirPath As String = App.AppGlobals.Settings.outputDialogPath
            dlg.SetPath(dirPath)
            dlg.Filter = AddressOf filterForFile
            Dim geo As GeoFileItem = dlg.Save()
            If Not IsNothing(geo) Then
                If geo.FileType = GeoFileType.GeoPackage Then
                    ' A GeoPackage output is addressed as the package file, then a separator from
                    ' the string table, then the layer name.
                    pathName = geo.FullFileName & App.StringTable.Lookup(5310) & geo.LayerName
                    App.AppGlobals.Settings.outputDialogPath = geo.FullFileName
                Else
                    pathName = geo.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(geo.FullFileName)
                End If
                result = App.PathValidator.IsValidPath(pathName, App.StringTable.Lookup(1586))
                If result Then
                    ' A name that fails this check is reported and then cleared, so the result box
                    ' is left empty.
                    fileExist = App.LayerService.IsLayerFileValid(pathName)
                    If Not fileExist Then
                        MsgBox("Invalid name of Output file/layer: " & pathName)
                        pathName = String.Empty
                    End If
                End If
            Else
                pathName = String.Empty
            End If
            ' Cancelling the dialog sends an empty path here. Setting txtResult already triggers
            ' selectOpt through TextChanged, so the explicit call below is a second refresh.
            Dim resPath As String = App.LayerService.BuildResultPath(pathName)
            txtResult.Text = resPath
            selectOpt()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the result fires TextChanged, and selectOpt then disables Finish.
            txtResult.Text = String.Empty
        End Try

    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        ' The second argument is the plain string "ExportToXYZWizard" produced by NameOf.
        Dim outRun As New CYVOVOOutRun(True, NameOf(ExportToXYZWizard))
        Dim inputLayerName As String = cmbLay.Text
        Dim outputFC As String = txtResult.Text
        Dim inputZ As Boolean = chkZ.Checked
        Dim inputM As Boolean = chkM.Checked
        ' A return value of 0 counts as success; any other value is reported as an error.
        Dim multipointToPointErr As Integer = outRun.MultipointsToPoints(inputLayerName, outputFC, inputZ, inputM)
        If multipointToPointErr = 0 Then
            App.ResultStore.SaveResultPath(outputFC)
            App.AppContext.MainForms.ResultDialog.labRes.Text = "The MultipointToPoint operation completed successfully."
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = "The MultipointToPoint operation completed with errors."
        End If
        ' The shared result dialog opens at the wizard's position and with the same owner, so it
        ' appears in its place.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        ' Displays the form
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        ' The wizard is disposed only after the modal result dialog has been closed.
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    'проверка имени входного слоя
    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        ' Handles both typing and changes made in code, such as selecting a new item.
        selectOpt()
    End Sub
    'проверка выходного имени
    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        selectOpt()
    End Sub

    ''' <summary>
    ''' The checks run in a fixed order: input blank, then input path invalid, then output blank.
    ''' The first one that fails sets the message and disables Finish. For example, a valid input
    ''' with an empty output shows "Invalid output file name:".
    ''' </summary>
    Private Sub selectOpt()
        Dim layName As String = cmbLay.Text
        If Trim(layName).Length = 0 Then
            labMessage.Text = "Invalid input layer name: "
            cmdFinish.Enabled = False
            Return
        End If
        Dim resName As String = txtResult.Text
        If Not App.PathValidator.IsValidPath(layName, App.StringTable.Lookup(1586)) Then
            labMessage.Text = "Input layer not found: "
            cmdFinish.Enabled = False
            Return
        End If
        If Trim(resName).Length = 0 Then
            labMessage.Text = "Invalid output file name:"
            cmdFinish.Enabled = False
            Return
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

End Class

''' <summary>
''' The XYZ export wizard MultipointToPointWizard names as its caller (NameOf) when it starts the
''' engine. No such wizard is in the program; only its name is used.
''' </summary>
Friend NotInheritable Class ExportToXYZWizard
End Class
