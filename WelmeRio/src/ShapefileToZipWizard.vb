' A Windows Forms wizard that archives one line or polygon layer into a .zip file. The user picks
' the layer from the combo, which is pre-filled from LayerService, or from a shapefile-only file
' dialog, and picks the output path through a save dialog. Every text change in either field runs
' Finish, which enables the finish button only when the input is non-blank and passes
' PathValidator and the output is non-blank. The finish handler passes both texts to
' ShapeFileToZip and reports the outcome on the shared result dialog before closing. The last-used
' input and output folders are kept in AppGlobals.Settings.
#Region " Imports "
Imports Microsoft.VisualBasic
Imports System.IO
Imports App
#End Region

Public Class ShapefileToZipWizard

#Region " Declarations "
    ''' <summary>
    ''' Field initializers run before the constructor body, so this workspace-based folder is
    ''' already set when New builds the help URL from it.
    ''' </summary>
    Private sExePath As String = AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)
    Private mGeoTypes As List(Of GeoCore.GeoType)
#End Region

    Sub New()

        ' Этот вызов является обязательным для конструктора форм Windows Forms.
        InitializeComponent()

        ' Инициализируем браузер и переходим на страницу помощи
        Dim pHelpRun As String = "file:///" & sExePath & StringTable.Lookup(66113)
        ' The help page is loaded as a local file URL made from sExePath and a looked-up relative
        ' path.
        helpBrowser.Navigate(pHelpRun)

        ' These geometry types are passed to LayerService.LoadLayers, so the combo is offered only
        ' polyline and polygon layers.
        mGeoTypes = New List(Of GeoCore.GeoType)
        mGeoTypes.Add(GeoCore.GeoType.Polyline)
        mGeoTypes.Add(GeoCore.GeoType.Polyline)

        mGeoTypes.Add(GeoCore.GeoType.Polygon)
        mGeoTypes.Add(GeoCore.GeoType.Polygon)

        'labMessage хранит в себе сообщение при нехватке аргументов
        labMessage.Text = ""

        'Формирует лист линейных и полигональных слоев
        FillLayersList()
    End Sub

    ''' <summary>
    ''' If LoadLayers returns Nothing or an empty collection, the combo keeps no preset items. Any
    ''' exception is shown in a message box and the constructor still finishes.
    ''' </summary>
    Private Sub FillLayersList()
        Dim layList As New Collection
        Try
            layList = LayerService.LoadLayers(mGeoTypes)
            If layList IsNot Nothing Then
                If layList.Count > 0 Then
                    Dim i As Integer
                    ' Collection is 1-based, so the loop runs from 1 to Count inclusive.
                    For i = 1 To layList.Count
                        cmbLay.Items.Add(layList(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The picker starts at the saved input path and lists only items accepted by FilterShapefile.
    ''' Cancelling leaves GeoFileItem as Nothing, and the handler then returns without changing the
    ''' form.
    ''' </summary>
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Dim geoFileItem As GeoCore.GeoFileItem
        Dim sLayerName As String
        Dim nIndex As Integer

        Try
            'Открывает форму выбора input-фала
            Dim frm As New GeoCore.Tools.ValbeLix()
            frm.SetPath(AppGlobals.Settings.inputDialogPath)
            frm.Filter = AddressOf Me.FilterShapefile
            frm.ShowDialog()
            geoFileItem = frm.GeoFileItem

            If geoFileItem Is Nothing Then
                Exit Sub
            End If

            sLayerName = geoFileItem.FullFeatureName
            ' For a shapefile the full file name is saved as the next start path; for any other
            ' type only its directory is saved.
            If geoFileItem.FileType = GeoCore.GeoFileType.Shapefile Then
                AppGlobals.Settings.inputDialogPath = geoFileItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(geoFileItem.FullFileName)
            End If

            ' The layer name is appended and selected as the last item. Finish is then called
            ' directly so the button state reflects the new input at once.
            cmbLay.Items.Add(sLayerName)
            nIndex = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = nIndex
            Finish()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function FilterShapefile(ByVal item As GeoCore.Tools.FileItem) As Boolean
        ' The file dialog shows only shapefiles.
        Return (item.GeoItem.FileType = GeoCore.GeoFileType.Shapefile)
    End Function

    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            ' An output path is offered only after an input is given. The chosen name is written
            ' to txtResult, whose TextChanged handler re-runs Finish.
            If cmbLay.Text = String.Empty Then
                MsgBox("Входные данные не заданы!", MsgBoxStyle.OkOnly, "ExactGeo")
            Else

                Dim resultDialog As New SaveFileDialog
                Dim sDialogPath As String = AppGlobals.Settings.outputDialogPath
                resultDialog.InitialDirectory = sDialogPath
                resultDialog.Filter = "создание архива (*.zip)|*.zip"
                resultDialog.ValidateNames = True

                If resultDialog.ShowDialog() <> DialogResult.OK Then
                    Exit Sub
                End If

                txtResult.Text = resultDialog.FileName
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the output on error makes Finish disable the finish button.
            txtResult.Text = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' No checks are done here; the handler relies on Finish having enabled cmdFinish only for a
    ''' complete input.
    ''' </summary>
    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        Dim etCommandET As New AlneRix.CYVOVOOutRun(True, StringTable.Lookup(23134))

        Dim sFullFileName As String = cmbLay.Text
        Dim sNewFilePath As String = Me.txtResult.Text

        Dim lRes As Integer
        lRes = etCommandET.ShapeFileToZip(sFullFileName, sNewFilePath)

        ' A return of 0 means success; any other value also clears ResultStore.ResultPath.
        If lRes = 0 Then
            AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = ""
            AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If

        ' The shared result dialog opens at this form's top-left corner, owned by this form's
        ' owner, and is shown modally before the wizard closes.
        AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        AppContext.MainForms.ResultDialog.Left = Me.Left
        AppContext.MainForms.ResultDialog.Top = Me.Top
        AppContext.MainForms.ResultDialog.Owner = Me.Owner
        AppContext.MainForms.ResultDialog.ShowDialog()

        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        'заглушка
    End Sub


    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        'Выполняет проверку на заполнение обязательных полей
        Finish()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        'Выполняет проверку на заполнение обязательных полей
        Finish()
    End Sub

    ''' <summary>
    ''' Тестит заполненность входных полей на форме Архивирование
    ''' Если все входы заполнены, то cmdFinish включается, иначе выключается
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Finish()
        'Текст в cmbLay
        Dim inFullName As String = cmbLay.Text
        ' The checks run in this order: blank input, invalid input path, blank output. The first
        ' one that fails sets its hint and disables the button. For example, a valid input with a
        ' blank output shows the zip-path hint. The output path itself is only checked for being
        ' non-blank.
        If Trim(inFullName).Length = 0 Then
            'Нет текста
            labMessage.Text = "Задайте входной слой"
            cmdFinish.Enabled = False
            Exit Sub
        Else
            'Слой существует?
            Dim resFullName As String = txtResult.Text

            If Not PathValidator.IsValidPath(inFullName, StringTable.Lookup(1586)) Then
                labMessage.Text = "Проверьте путь ко входному слою"
                cmdFinish.Enabled = False
                Exit Sub
            Else
                'путь задан?
                If Trim(resFullName).Length = 0 Then
                    labMessage.Text = "Укажите путь выходного файла zip"
                    cmdFinish.Enabled = False
                    Exit Sub
                Else
                    labMessage.Text = ""
                    cmdFinish.Enabled = True
                End If
            End If
        End If
    End Sub
End Class
