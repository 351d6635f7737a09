' A wizard form that takes an input layer file and an output location, runs
' CYVOVOOutRun.ImportFromGoogle on them and shows the outcome in the shared result dialog. The
' constructor points the help browser at a page in the workspace directory and fills the input
' combo with layers from LayerService. The input and output pickers, and every text change in
' either field, end in CheckButtons, which enables Finish only when both fields are valid. The
' last-used input and output folders are kept in AppGlobals.Settings between runs, and the form
' closes and disposes itself once the result dialog is dismissed.
Imports System.ComponentModel
Imports System.IO
Imports App
Imports AlneRix
Imports GeoCore
Imports AlneRix.CYVOVOOutRun


Public Class ImportFromGoogleWizard

    ''' <summary>
    ''' Built as a field initializer, so it is already set when the constructor body appends it
    ''' between two looked-up strings for the help browser.
    ''' </summary>
    Private ReadOnly mHelpHtmlFile As String = App.AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)
    ''' <summary>
    ''' The shape types passed to LayerService.LoadLayers to choose which layers fill the combo;
    ''' filled once in the constructor.
    ''' </summary>
    Private ReadOnly mAllShapes As List(Of GeoType)
    Private ReadOnly mBMPShapes As List(Of GeoType)

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim s As String = StringTable.Lookup(26263) + mHelpHtmlFile + StringTable.Lookup(67800)
        helpBrowser.Navigate(s)

        Dim types() = {GeoType.Polygon, GeoType.Polyline, GeoType.Point, GeoType.Text}
        mAllShapes = New List(Of GeoType)()
        For Each tp As GeoType In types
            mAllShapes.Add(tp)
        Next
        mBMPShapes = New List(Of GeoType)()
        mBMPShapes.Add(GeoType.Text)
        labMessage.Text = ""
        UpdateOnTimer()
    End Sub

    Private Sub UpdateOnTimer()

        ' Any exception while loading is shown in a message box; the list may stay empty or partly
        ' filled.
        Dim collec As New Collection
        Try
            'тип слоя
            collec = LayerService.LoadLayers(mAllShapes)
            If collec IsNot Nothing Then
                If collec.Count > 0 Then
                    Dim i As Integer
                    ' LoadLayers returns a VB Collection, which is 1-based, hence 1 To Count; a
                    ' Nothing or empty result adds no items.
                    For i = 1 To collec.Count
                        cmbLay.Items.Add(collec.Item(i))
                    Next
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 1. Выбор входного слоя
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdInputLayer_Click(sender As Object,
                                    e As EventArgs) _
    Handles cmdInputLayer.Click
        Try
            fileOpenDialog.Title = StringTable.Lookup(67611)
            fileOpenDialog.Filter = StringTable.Lookup(67656)
            fileOpenDialog.FileName = ""
            fileOpenDialog.InitialDirectory = AppGlobals.Settings.inputFilePath
            ' On OK the path is appended and selected as the last item, with no duplicate check,
            ' so picking the same file twice lists it twice. On cancel the combo text is cleared,
            ' which leaves Finish disabled.
            If fileOpenDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim filename As String
                filename = fileOpenDialog.FileName
                cmbLay.Items.Add(filename)
                Dim ind As Integer = cmbLay.Items.Count - 1
                cmbLay.SelectedIndex = ind
                'запоминаем путь к этому файлу
                AppGlobals.Settings.inputFilePath = Path.GetDirectoryName(filename)
            Else
                cmbLay.Text = String.Empty
            End If
            CheckButtons()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function NotZoningFilter(obj As Tools.FileItem) As Boolean
        Return obj.GeoItem.GeoType = GeoType.Polygon _
         Or obj.GeoItem.GeoType = GeoType.Polyline _
         Or obj.GeoItem.GeoType = GeoType.Point _
         Or obj.GeoItem.GeoType = GeoType.Text
    End Function

    Private Function IsTabFile(obj As Tools.FileItem) As Boolean
        Return obj.GeoItem.FileType = GeoFileType.MapInfo
    End Function

    ''' <summary>
    ''' 2. Выбор выходного слоя
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdResult_Click(sender As Object, e As EventArgs) _
        Handles cmdResult.Click

        Try
            ' The output can be chosen only after an input is set; with blank input the message
            ' box shows and txtResult keeps its old value.
            If cmbLay.Text = String.Empty Then
                MsgBox(StringTable.Lookup(45380), MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
                Return
            End If

            Dim fileSaveDialog As New Tools.ValbeLix
            Dim sLayer As String = AppGlobals.Settings.outputDialogPath
            fileSaveDialog.SetPath(sLayer)
            fileSaveDialog.Text = StringTable.Lookup(62161)
            ' The save dialog offers only items whose FileType is MapInfo.
            fileSaveDialog.Filter = New Predicate(Of Tools.FileItem)(AddressOf IsTabFile)
            Dim it As GeoFileItem = fileSaveDialog.SaveToWorkplace()
            Dim sResult As String
            Dim res As Boolean
            ' A Nothing result sets txtResult to empty, which disables Finish. When an item is
            ' chosen, its folder is stored as the output dialog path before the existence check
            ' runs.
            If it IsNot Nothing Then
                sResult = it.FullFileName

                Dim outPath As String = Path.GetDirectoryName(it.FullFileName)
                AppGlobals.Settings.outputDialogPath = outPath

                ' The chosen name is accepted only if it exists as a directory; otherwise the name
                ' is shown in a message and the output field is cleared.
                res = Directory.Exists(sResult)

                If Not res Then
                    MsgBox(StringTable.Lookup(62196) + sResult)
                    txtResult.Text = String.Empty
                    Return
                End If

            Else
                sResult = String.Empty
            End If
            ' Assigning the text raises txtResult_TextChanged, which already runs CheckButtons.
            txtResult.Text = Trim(sResult)
            CheckButtons()
        Catch ex As Exception
            MsgBox(ex.Message)
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(sender As Object,
                                e As EventArgs) Handles cmdFinish.Click
        Dim cls As New CYVOVOOutRun(True, StringTable.Lookup(23134))

        Dim vtpFile As String = cmbLay.Text
        Dim reportFile As String = txtResult.Text
        Dim additionalUnit As String = ""

        ' A return value of 0 shows the success text. Any other value clears
        ' ResultStore.ResultPath and shows the failure text. Exceptions from the import are not
        ' caught here.
        Dim res As Integer = cls.ImportFromGoogle(vtpFile, reportFile)
        If res = 0 Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If

        ' The shared result dialog opens at the wizard's top-left corner, with the wizard's owner,
        ' and is shown modally. The wizard closes and disposes only after that dialog is
        ' dismissed.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Owner
        Dim rl = App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Dispose()
    End Sub

    ''' <summary>
    ''' 7. Закрытие мастра
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdClose_Click(sender As Object, e As EventArgs) _
    Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        cmbLay.SelectedIndexChanged
    End Sub

    Private Sub cmbLay_TextChanged(sender As Object,
                                   e As EventArgs) _
        Handles cmbLay.TextChanged
        CheckButtons()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object,
                                      e As EventArgs) _
        Handles txtResult.TextChanged
        CheckButtons()
    End Sub

    ''' <summary>
    ''' Checks run in order and stop at the first failure, each with its own message: blank input,
    ''' input that is not an existing file, then blank output. A combo entry loaded from
    ''' LayerService that is not an existing file path keeps Finish disabled. For an existing input
    ''' file and an output of only spaces, Trim gives length 0, so the third message shows and
    ''' Finish stays off.
    ''' </summary>
    Private Sub CheckButtons()
        Dim vectSection As String = cmbLay.Text
        If Trim(vectSection).Length = 0 Then
            labMessage.Text = StringTable.Lookup(67745)
            cmdFinish.Enabled = False
            Return
        End If
        If Not File.Exists(vectSection) Then
            labMessage.Text = StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Return
        End If

        Dim resultFile As String = Me.txtResult.Text
        'если не задан выходной файл
        If Trim(resultFile).Length = 0 Then
            labMessage.Text = StringTable.Lookup(62263)
            cmdFinish.Enabled = False
            Return
        End If

        ' The output is only checked for being non-blank here; its existence was checked when it
        ' was picked.
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub
End Class
