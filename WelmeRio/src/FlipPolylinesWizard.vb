' Collects a polyline input layer, an output destination and one of eight start positions, then
' runs the flip operation and reports the outcome in the shared result dialog. The constructor
' loads the help page, limits the geo type list to polylines and fills the layer combo from the
' layers found. The input and output pickers keep their last folders in application settings. Text
' changes in the combo and result box re-run SetSensitive, which gates the Finish button. Finish
' maps the checked option to a Core.GeoConst code, runs the job, records or clears the result
' path, and closes the wizard.
Imports App
Imports GeoCore
Imports GeoCore.Tools

Public Class FlipPolylinesWizard

    ''' <summary>
    ''' Evaluated when the instance is created, before the constructor body runs, so the workspace
    ''' info must already be available.
    ''' </summary>
    Private HelpFileName As String = AppContext.Workspace.Info.DirectoryPath & "\Flip_Polylines_Wizard.html"
    ''' <summary>
    ''' Filled in the constructor before DetectGeoLayers runs; LoadLayers would otherwise receive
    ''' Nothing.
    ''' </summary>
    Private GeoTypes As List(Of GeoType)
    ' The help page's address parts (named strings: each gives its own name).
    Private Const sPAGENO As String = "sPAGENO"
    Private Const sAMPR As String = "sAMPR"
    Private Const sCLEAR_COMPO As String = "sCLEAR_COMPO"

    ''' <summary>
    ''' Общий конструктор
    ''' </summary>
    Public Sub New()

        ' Этот вызов является обязательным для конструктора форм Windows Forms Designer.
        InitializeComponent()

        Dim page As String

        'Задаём страницу интерактивной справки
        page = sPAGENO & HelpFileName & sAMPR & sCLEAR_COMPO
        helpBrowser.Navigate(page)

        'Задаём тип геоданных
        GeoTypes = New List(Of GeoType)
        ' Polyline is the only type, matching the IsPolylines filter used by the input picker.
        GeoTypes.Add(GeoType.Polyline)

        labMessage.Text = ""
        'Обнаруживаем подходящие слои и таблицы
        DetectGeoLayers()


    End Sub

    ''' <summary>
    ''' Обнаруживаем подходящие слои
    ''' </summary>
    Private Sub DetectGeoLayers()

        Dim iIndex As Integer

        ' This empty collection is replaced by whatever LoadLayers returns.
        Dim GeoLayers As New Collection

        ' Errors while loading layers are shown in a message box; the wizard still opens.
        Try

            GeoLayers = LayerService.LoadLayers(GeoTypes)

            ' A Nothing or empty result leaves the combo without items and shows no error.
            If GeoLayers Is Nothing Then Exit Sub

            If GeoLayers.Count <= 0 Then Exit Sub

            ' A VB Collection is 1-based, so the loop runs from 1 to Count inclusive.
            For iLay = 1 To GeoLayers.Count

                ' Items are added without selecting one, so cmbLay.Text stays as it was until the
                ' user picks or adds a layer.
                iIndex = cmbLay.Items.Add(GeoLayers(iLay))

            Next

        Catch ex As Exception
            MsgBox(ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Действия при нажатии на кнопку задания нового входного слоя для обработки
    ''' </summary>
    Private Sub AddInputLayer(sender As Object, e As EventArgs) Handles cmdInputLayer.Click

        Try
            Dim feature As GeoFileItem
            Dim LayerName As String
            Dim iIndex As Integer
            Dim iPosLay As Integer

            Dim OD As New ValbeLix
            Dim DialogDir = AppGlobals.Settings.inputDialogPath

            OD.SetPath(DialogDir)
            OD.Filter = AddressOf IsPolylines
            OD.ShowDialog()

            feature = OD.GeoFileItem

            ' If the user cancels or selects nothing, the method returns without touching the
            ' combo or the stored dialog path.
            If feature Is Nothing Then Exit Sub

            LayerName = feature.FullFeatureName

            ' A MapInfo item stores its full file name. Any other type stores only the folder, so
            ' a shapefile at C:\data\roads.shp leaves C:\data.
            If feature.FileType = GeoFileType.MapInfo Then
                AppGlobals.Settings.inputDialogPath = feature.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(feature.FullFileName)
            End If

            ' The new name is appended last, so Count - 1 is its index; selecting it also raises
            ' TextChanged.
            iIndex = cmbLay.Items.Add(LayerName)
            iPosLay = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = iPosLay

            SetSensitive()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Predicate for the input picker: it accepts items whose GeoItem type is Polyline.
    ''' </summary>
    Private Function IsPolylines(feature As FileItem) As Boolean

        Return feature.GeoItem.GeoType = GeoType.Polyline

    End Function

    ''' <summary>
    ''' Predicate for the output picker: it accepts MapInfo or Shapefile items whatever their
    ''' geometry.
    ''' </summary>
    Private Function IsPolylineOrTable(feature As FileItem) As Boolean

        Return feature.GeoItem.FileType = GeoFileType.MapInfo Or feature.GeoItem.FileType = GeoFileType.Shapefile

    End Function

    ''' <summary>
    ''' Действия при нажатии кнопки запоминания имени результирующего слоя
    ''' </summary>
    Private Sub SetResultLayer(sender As Object, e As EventArgs) Handles cmdResult.Click

        '180620
        Try

            ' Only an exactly empty combo text is rejected here; blank text is caught later by
            ' SetSensitive.
            If cmbLay.Text = String.Empty Then
                MsgBox("Input layer is not defined", MsgBoxStyle.OkOnly, "Flip Polyline Wizard")
                Exit Sub
            End If

            Dim LayerName As String
            Dim Correct As Boolean
            Dim Exists As Boolean
            Dim DelegateFunc As Predicate(Of FileItem)

            Dim SF As New ValbeLix
            Dim InputDir = AppGlobals.Settings.outputDialogPath

            SF.SetPath(InputDir)
            DelegateFunc = AddressOf IsPolylineOrTable
            SF.Filter = DelegateFunc
            ' Save returns Nothing when no target was chosen; that path leaves LayerName empty and
            ' still builds a result path below.
            Dim finalFeature As GeoFileItem = SF.Save()
            If finalFeature Is Nothing Then
                LayerName = String.Empty
            Else
                ' MapInfo targets use the feature name and remember the full file name; other
                ' targets use the file path and remember its folder.
                If finalFeature.FileType = GeoFileType.MapInfo Then
                    LayerName = finalFeature.FullFeatureName
                    AppGlobals.Settings.outputDialogPath = finalFeature.FullFileName
                Else
                    LayerName = finalFeature.FullFileName
                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(finalFeature.FullFileName)
                End If

                ' Only a target that passes IsValidPath goes on to the IsLayerFileValid check.
                Exists = PathValidator.IsValidPath(LayerName)

                'Если слой с таким именем существует, то проверяем - этот выходной слой является входным или нет
                If Exists Then
                    'Если задан входной слой, то определяем - совпадает ли результат с ним или нет
                    Correct = LayerService.IsLayerFileValid(LayerName)

                    'Если выходной слой не является входным...
                    If Not Correct Then
                        'То предупреждаем, что выходной слой уже существует
                        Dim Answer = MsgBox("Output layer already exists and cannot be overwritten: " & LayerName, MsgBoxStyle.OkOnly)
                        ' Clearing the name means BuildResultPath receives an empty string for a
                        ' target that already exists.
                        LayerName = String.Empty
                    End If
                End If
            End If
            'Задаем имя файла в строке результата работы
            Dim value = LayerService.BuildResultPath(LayerName)
            ' Setting the text raises txtResult_TextChanged, which re-runs SetSensitive when the
            ' value actually changes.
            txtResult.Text = value

            'Задаем свойство CommandButton за мом
            SetSensitive()
        Catch ex As Exception
            Dim Answer = MsgBox(ex.Message)
            ' On any exception the result box is emptied, so SetSensitive then reports that no
            ' result layer is defined.
            txtResult.Text = String.Empty
        End Try

    End Sub

    ''' <summary>
    ''' Действия при подтверждении выполнения
    ''' </summary>
    Private Sub AcceptParameters(sender As Object, e As EventArgs) Handles cmdFinish.Click

        Dim ow As New AlneRix.CYVOVOOutRun(True, "Flip Polyline Wizard")

        Dim inputLayer As String
        Dim resultLayer As String
        Dim resultCode As Integer

        Dim startPosition As String

        inputLayer = cmbLay.Text
        resultLayer = txtResult.Text
        ' Stays empty when no option is checked and is passed on as it is.
        startPosition = String.Empty

        ' The first checked option wins; for example, opStart4 sends "E".
        If opStart0.Checked Then
            startPosition = Core.GeoConst.mit_US
        ElseIf opStart1.Checked Then
            startPosition = Core.GeoConst.mit_LS
        ElseIf opStart2.Checked Then
            startPosition = Core.GeoConst.mit_UE
        ElseIf opStart3.Checked Then
            startPosition = Core.GeoConst.mit_LE
        ElseIf opStart4.Checked Then
            startPosition = Core.GeoConst.mit_E
        ElseIf opStart5.Checked Then
            startPosition = Core.GeoConst.mit_W
        ElseIf opStart6.Checked Then
            startPosition = Core.GeoConst.mit_S
        ElseIf opStart7.Checked Then
            startPosition = Core.GeoConst.mit_N
        End If

        'Запускаем задачу
        resultCode = ow.FlipPolylinesBasedOnPoint(inputLayer, resultLayer, startPosition)

        ' A return of 0 counts as success; any other code is treated as a failure.
        If resultCode = 0 Then
            ' On success the path goes through SaveResultPath. On failure ResultPath is set to an
            ' empty string directly.
            ResultStore.SaveResultPath(resultLayer)
            AppContext.MainForms.ResultDialog.labRes.Text = "Operation is completed"
        Else
            ResultStore.ResultPath = ""
            AppContext.MainForms.ResultDialog.labRes.Text = "Error occured while execution"
        End If
        ' Manual positioning is what lets the Left and Top values below take effect. They place
        ' the dialog at the wizard's top-left corner, with the same owner.
        AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        AppContext.MainForms.ResultDialog.Left = Me.Left
        AppContext.MainForms.ResultDialog.Top = Me.Top
        AppContext.MainForms.ResultDialog.Owner = Me.Owner

        ' The dialog is modal, so the wizard closes only after the user dismisses it.
        Dim res = AppContext.MainForms.ResultDialog.ShowDialog

        Me.Close()
        ' After Dispose the wizard cannot be shown again; Cancel only calls Close.
        Me.Dispose()

    End Sub

    ''' <summary>
    ''' Отмена результатов
    ''' </summary>
    Private Sub CancelParameters(sender As Object, e As EventArgs) Handles cmdClose.Click

        Me.Close()

    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        ' Typing in the combo or selecting an item refreshes the Finish button state.
        SetSensitive()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged

        SetSensitive()

    End Sub

    ''' <summary>
    ''' Делаем кнопку вызова процесса (cmdFinish) активной или пассивной
    ''' </summary>
    Private Sub SetSensitive()

        Dim inputLayer As String
        Dim resultLayer As String

        Dim Correct As Boolean

        ' The checks run in order and stop at the first failure. For example, blank input text
        ' gives "Input layer is not defined", and a valid input with an empty result gives "Result
        ' layer is not defined".
        inputLayer = cmbLay.Text
        resultLayer = txtResult.Text

        'Обычные проверки
        If Trim(inputLayer).Length = 0 Then
            labMessage.Text = "Input layer is not defined"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' Only the input path goes through PathValidator; the result path only has to be
        ' non-blank.
        Correct = PathValidator.IsValidPath(inputLayer)
        If Not Correct Then
            labMessage.Text = "Incorrect input layer"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        If Trim(resultLayer).Length = 0 Then
            labMessage.Text = "Result layer is not defined"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True


    End Sub


    ''' <summary>
    ''' Handles the Click event of all eight options and swaps the preview image to match the
    ''' checked one.
    ''' </summary>
    Private Sub SetWindowPosition(sender As Object, e As EventArgs) Handles opStart7.Click, opStart6.Click, opStart5.Click, opStart4.Click, opStart3.Click, opStart2.Click, opStart1.Click, opStart0.Click

        If opStart0.Checked Then
            picFlip.Image = ButtonImages.flip_ul
        ElseIf opStart1.Checked Then
            picFlip.Image = ButtonImages.flip_ll
        ElseIf opStart2.Checked Then
            picFlip.Image = ButtonImages.flip_ur
        ElseIf opStart3.Checked Then
            picFlip.Image = ButtonImages.flip_lr
        ElseIf opStart4.Checked Then
            picFlip.Image = ButtonImages.flip_t
        ElseIf opStart5.Checked Then
            picFlip.Image = ButtonImages.flip_b
        ElseIf opStart6.Checked Then
            picFlip.Image = ButtonImages.flip_l
        ElseIf opStart7.Checked Then
            picFlip.Image = ButtonImages.flip_r
        End If

    End Sub

End Class

Namespace Core
    ''' <summary>
    ''' The start positions FlipPolylinesBasedOnPoint compares with: upper-left, lower-left,
    ''' upper-right, lower-right, east, west, south, north.
    ''' </summary>
    Friend Module GeoConst
        ''' <summary>
        ''' These strings are passed as the startPosition argument; each option sends one of them.
        ''' </summary>
        Friend Const mit_US As String = "US"
        Friend Const mit_LS As String = "LS"
        Friend Const mit_UE As String = "UE"
        Friend Const mit_LE As String = "LE"
        Friend Const mit_E As String = "E"
        Friend Const mit_W As String = "W"
        Friend Const mit_S As String = "S"
        Friend Const mit_N As String = "N"
    End Module
End Namespace
