''' <summary>
''' Collects a polygon layer, a polyline layer and an output target, then passes them to
''' CYVOVOOutRun.PartitionPolygonsWithPolylines and reports the outcome in the shared result dialog.
''' The constructor fills both combos from App.LayerService, and the two browse buttons can append
''' more layers chosen through ValbeLix, filtered by geometry type. Every change to the combos or
''' the result box runs CheckEnable, which keeps Finish disabled and shows a hint until all three
''' entries pass its checks. Any text change in the polygon combo blanks the polyline combo, so the
''' reference layer has to be chosen after the input layer.
''' </summary>
Public Class PartitionPolygonsWithPolylinesWizard

    Private tagFolder As String
    ''' <summary>
    ''' Geometry types passed to LoadLayers: polygons for cmbLay and polylines for cmbRefLay. Both
    ''' lists are set once in the constructor.
    ''' </summary>
    Private allowedLayerTypes As List(Of GeoCore.GeoType)
    Private allowedRefLayerTypes As List(Of GeoCore.GeoType)

    Private _PartitionPolygonsWithPolylinesSelectedPolygonsIDs As String

    Public Sub New()

        ' The workspace directory is joined to the tool name with no separator added, so the help
        ' path ends up as DirectoryPath followed directly by
        ' "PartitionPolygonsWithPolylinesStart.htm".
        tagFolder = App.AppContext.Workspace.Info.DirectoryPath & "PartitionPolygonsWithPolylines"

        ' Этот вызов является обязательным для конструктора.
        InitializeComponent()

        Dim odom As String = "file:///"
        Dim startProfile As String = odom & tagFolder & "Start.htm"
        helpBrowser.Navigate(startProfile)

        allowedLayerTypes = New List(Of GeoCore.GeoType)
        allowedLayerTypes.Add(GeoCore.GeoType.Polygon)
        allowedRefLayerTypes = New List(Of GeoCore.GeoType)
        allowedRefLayerTypes.Add(GeoCore.GeoType.Polyline)

        labMessage.Text = ""

        _PartitionPolygonsWithPolylinesSelectedPolygonsIDs = String.Empty

        ' The combos are filled only after both type lists exist, since each loader passes its
        ' list to LoadLayers.
        InitCombo()
        InitRefCombo()

    End Sub

#Region "Загрузка комбинированных списков"

    Private Sub InitCombo()

        Dim list As New Collection
        Try
            ' The Collection is 1-based, hence the loop from 1 to Count. Any exception is
            ' shown in a message box, and the combo keeps whatever was added before it.
            list = App.LayerService.LoadLayers(allowedLayerTypes)
            If list IsNot Nothing Then
                Dim cnt As Integer
                cnt = list.Count
                If cnt > 0 Then
                    Dim i As Integer
                    For i = 1 To cnt
                        cmbLay.Items.Add(list.Item(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Loads the same way as InitCombo but with the polyline type list into cmbRefLay; an exception
    ''' leaves entries added so far in place and shows its message.
    ''' </summary>
    Private Sub InitRefCombo()

        Dim list As New Collection
        Try
            list = App.LayerService.LoadLayers(allowedRefLayerTypes)
            If list IsNot Nothing Then
                Dim cnt As Integer
                cnt = list.Count
                If cnt > 0 Then
                    Dim i As Integer
                    For i = 1 To cnt
                        cmbRefLay.Items.Add(list.Item(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

#End Region

#Region "Обработка событий"

    ''' <summary>
    ''' Lets the user browse for a polygon layer outside the preloaded list, appends it to cmbLay
    ''' and selects it.
    ''' </summary>
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click

        Try

            Dim tmpGeoItem As GeoCore.GeoFileItem
            Dim tmpLayerName As String
            Dim FileDialog As New GeoCore.Tools.ValbeLix
            ' Выставляем текущую директорию для FileDialog
            Dim iPath As String = App.AppGlobals.Settings.inputDialogPath
            FileDialog.SetPath(iPath)
            ' Accepts only polygon layers, the same type as allowedLayerTypes; keep the two in
            ' step.
            FileDialog.Filter = AddressOf AcceptableLayers
            FileDialog.ShowDialog()

            tmpGeoItem = FileDialog.GeoFileItem
            ' Nothing means the dialog produced no selection; the combo and the remembered path
            ' stay unchanged.
            If tmpGeoItem Is Nothing Then Exit Sub

            tmpLayerName = tmpGeoItem.FullFeatureName

            ' For a file geodatabase its full name is stored as the start path; for other files
            ' the containing directory is stored. The next input or reference dialog opens there.
            If tmpGeoItem.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = tmpGeoItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(tmpGeoItem.FullFileName)
            End If

            ' Each pick appends an entry, even when the same layer is already listed. Setting
            ' SelectedIndex changes cmbLay.Text, which runs cmbLay_TextChanged and clears the
            ' reference layer.
            cmbLay.Items.Add(tmpLayerName)
            Dim i As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = i

            CheckEnable()

        Catch ex As Exception

            MsgBox(ex.Message)

        End Try

    End Sub

    Private Function AcceptableLayers(ByVal item As GeoCore.Tools.FileItem) As Boolean

        If item.GeoItem.GeoType = GeoCore.GeoType.Polygon Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Output may only be a file geodatabase or a shapefile. VB Or evaluates both comparisons.
    ''' </summary>
    Private Function AcceptableOutputLayers(ByVal item As GeoCore.Tools.FileItem) As Boolean

        If item.GeoItem.FileType = GeoCore.GeoFileType.FileGDB _
            Or item.GeoItem.FileType = GeoCore.GeoFileType.ShapeFile Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Asks for an output target, checks it, and writes the path built from it into txtResult.
    ''' </summary>
    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click

        Try

            Dim tmpLayerName As String
            Dim tmpShortLayerName As String
            Dim tmpGeoItem As GeoCore.GeoFileItem

            Dim tmpDataSpace As Boolean
            Dim tmpTemp As Boolean

            Dim tmpFolder As String
            ' Проверяем правильности ввода слоя
            tmpFolder = cmbLay.Text
            ' An output target is asked for only once an input layer is named.
            If tmpFolder = String.Empty Then
                MsgBox("Не задан слой", MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
                Exit Sub
            End If

            Dim FileDialog As New GeoCore.Tools.ValbeLix
            ' Выставляем текущую директорию для FileDialog
            Dim iPath As String = App.AppGlobals.Settings.outputDialogPath
            FileDialog.SetPath(iPath)
            FileDialog.Filter = AddressOf AcceptableOutputLayers

            ' Save yields Nothing when no target was chosen, which leads to an empty name below.
            tmpGeoItem = FileDialog.Save

            If tmpGeoItem IsNot Nothing Then

                ' For a geodatabase the feature name inside it is used; for a shapefile, the
                ' file's full path.
                If tmpGeoItem.FileType = GeoCore.GeoFileType.FileGDB Then

                    tmpShortLayerName = tmpGeoItem.FullFeatureName
                    App.AppGlobals.Settings.outputDialogPath = tmpGeoItem.FullFileName
                Else

                    tmpShortLayerName = tmpGeoItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(tmpGeoItem.FullFileName)
                End If

                ' The existence check runs only for names that IsValidPath accepts. A name it
                ' rejects skips the check and is kept unchanged.
                tmpDataSpace = App.PathValidator.IsValidPath(tmpShortLayerName, App.StringTable.Lookup(1586))
                If tmpDataSpace Then

                    tmpTemp = App.LayerService.IsLayerFileValid(tmpShortLayerName)

                    If tmpTemp = False Then

                        MsgBox("Нет файла: " & tmpShortLayerName)
                        tmpShortLayerName = String.Empty
                    End If
                End If
            Else
                tmpShortLayerName = String.Empty

            End If

            ' BuildResultPath is applied even to an empty name.
            tmpLayerName = App.LayerService.BuildResultPath(tmpShortLayerName)

            txtResult.Text = tmpLayerName

            ' Assigning txtResult.Text already runs CheckEnable through txtResult_TextChanged;
            ' this call repeats it.
            CheckEnable()

        Catch ex As Exception

            MsgBox(ex.Message)
            ' On failure the result box is cleared, and its change handler then disables Finish.
            txtResult.Text = String.Empty

        End Try

    End Sub

    ''' <summary>
    ''' Runs the partition with the current three entries and reports success or failure in the
    ''' shared result dialog before closing the wizard.
    ''' </summary>
    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click

        Dim runO As New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))

        Dim LayerName As String
        Dim RefLStrName As String
        Dim outLayerName As String
        Dim maskName As String

        LayerName = cmbLay.Text
        RefLStrName = cmbRefLay.Text
        outLayerName = txtResult.Text

        ' maskName starts empty. If the selection check fails, whatever it holds after the call
        ' becomes the result message.
        maskName = ""

        If App.InputValidator.CheckLayerSelection(LayerName, maskName, RefLStrName) Then

            Dim retCode As Integer = runO.PartitionPolygonsWithPolylines(LayerName, RefLStrName, outLayerName)

            ' A return code of zero counts as success: the output path is saved and the success
            ' text shown. Any other code clears ResultPath and shows the failure text.
            If retCode = 0 Then

                App.ResultStore.SaveResultPath(outLayerName)
                App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
            Else

                App.ResultStore.ResultPath = ""
                App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
            End If
        Else

            App.AppContext.MainForms.ResultDialog.labRes.Text = maskName
        End If

        ' The result dialog opens modally over the wizard's top-left corner with the same owner.
        ' Only after it closes is the wizard closed and disposed.
        App.AppContext.MainForms.ResultDialog.StartPosition = Windows.Forms.FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        Me.Close()

    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    Private Sub cmbLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged

        ' The reference text is reset whenever the input text changes. If this actually changes
        ' cmbRefLay.Text, its own handler runs CheckEnable as well.
        cmbRefLay.Text = ""

        CheckEnable()

    End Sub
    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged

        CheckEnable()

    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: input layer present, input path valid, reference layer present,
    ''' reference path valid, result present. The first failure sets its hint and disables Finish.
    ''' Trim makes whitespace-only entries count as empty, and the result text is checked only for
    ''' being non-empty.
    ''' </summary>
    Private Sub CheckEnable()

        Dim tmpDataSpace As Boolean

        Dim tmpShortLayerName As String
        Dim tmpLayer As String
        Dim tmpRefLayer As String

        tmpLayer = cmbLay.Text()


        If Trim(tmpLayer).Length = 0 Then

            labMessage.Text = App.StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        tmpDataSpace = App.PathValidator.IsValidPath(tmpLayer, App.StringTable.Lookup(1586))

        If Not tmpDataSpace Then

            labMessage.Text = App.StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        tmpRefLayer = cmbRefLay.Text()


        If Trim(tmpRefLayer).Length = 0 Then

            labMessage.Text = App.StringTable.Lookup(96398)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        tmpDataSpace = App.PathValidator.IsValidPath(tmpRefLayer, App.StringTable.Lookup(1586))

        If Not tmpDataSpace Then

            labMessage.Text = App.StringTable.Lookup(96461)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        tmpShortLayerName = txtResult.Text()

        If Trim(tmpShortLayerName).Length = 0 Then

            labMessage.Text = App.StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If


        labMessage.Text = ""
        cmdFinish.Enabled = True

    End Sub

    ''' <summary>
    ''' Works like cmdInputLayer_Click, but for polyline layers. It shares inputDialogPath, so both
    ''' dialogs open where the last one left off. Selecting the new entry changes cmbRefLay.Text,
    ''' and its handler runs CheckEnable.
    ''' </summary>
    Private Sub cmdRefLayer_Click(sender As Object, e As EventArgs) Handles cmdRefLayer.Click

        Try

            Dim tmpGeoItem As GeoCore.GeoFileItem
            Dim tmpLayerName As String
            Dim FileDialog As New GeoCore.Tools.ValbeLix
            ' Выставляем текущую директорию для FileDialog
            Dim iPath As String = App.AppGlobals.Settings.inputDialogPath
            FileDialog.SetPath(iPath)

            FileDialog.Filter = AddressOf AcceptableRefLayers
            FileDialog.ShowDialog()

            tmpGeoItem = FileDialog.GeoFileItem

            If tmpGeoItem Is Nothing Then Exit Sub

            tmpLayerName = tmpGeoItem.FullFeatureName

            If tmpGeoItem.FileType = GeoCore.GeoFileType.FileGDB Then

                App.AppGlobals.Settings.inputDialogPath = tmpGeoItem.FullFileName
            Else

                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(tmpGeoItem.FullFileName)
            End If

            cmbRefLay.Items.Add(tmpLayerName)
            Dim i As Integer = cmbRefLay.Items.Count - 1
            cmbRefLay.SelectedIndex = i

            CheckEnable()

        Catch ex As Exception

            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts only polyline items, matching allowedRefLayerTypes, so the browsed and preloaded
    ''' reference layers share one geometry type.
    ''' </summary>
    Private Function AcceptableRefLayers(ByVal item As GeoCore.Tools.FileItem) As Boolean

        If item.GeoItem.GeoType = GeoCore.GeoType.Polyline Then
            Return True
        Else
            Return False
        End If

    End Function

    Private Sub cmbRefLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRefLay.SelectedIndexChanged

    End Sub

    Private Sub cmbRefLay_TextChanged(sender As Object, e As EventArgs) Handles cmbRefLay.TextChanged

        CheckEnable()

    End Sub
#End Region

End Class
