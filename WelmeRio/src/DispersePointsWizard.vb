' A wizard form that takes a surface layer, an output destination and a positive distance, runs
' point dispersal through CYVOVOOutRun, and reports the outcome in the shared ResultDialog. The
' constructor points the help browser at this operation's help file, limits the layer types to
' surfaces, and fills the layer combo. The browse buttons fill cmbLay and txtResult and remember
' the last dialog folders in AppGlobals.Settings. Any change to the layer, result or tolerance
' text runs CheckReady, which alone turns cmdFinish on or off. cmdFinish checks the input layer
' again, runs the operation, and then closes and disposes the form.
Imports App
Imports GeoCore
Imports AlneRix
Imports System.IO

Public Class DispersePointsWizard

    Private ReadOnly _operationDocFilePath As String  'Полный путь к файлу справки по данной догрузке
    Private ReadOnly _geoTypes As List(Of GeoType)    'Список доступных на входе операции объектов

    Sub New()

        ' The path is built before InitializeComponent but only used after it, when helpBrowser
        ' exists; the next statement wraps it in a looked-up prefix and suffix to form the address
        ' passed to Navigate.
        _operationDocFilePath = App.AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)
        ' Этот вызов является обязательным для конструктора.
        InitializeComponent()
        Dim helpFileNAme = StringTable.Lookup(26263) & _operationDocFilePath & StringTable.Lookup(92078)


        helpBrowser.Navigate(helpFileNAme)
        ' Only Surface is listed, and this list goes to LayerService.LoadLayers when getLayerList
        ' fills the combo.
        _geoTypes = New List(Of GeoType)
        _geoTypes.Add(GeoType.Surface)

        labMessage.Text = ""

        getLayerList()
    End Sub

    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles _
        cmdInputLayer.Click

        Try

            'Вызов диалога выбора и добавления слоя
            Dim f As GeoCore.Tools.ValbeLix = New GeoCore.Tools.ValbeLix

            Dim dialogPath As String = AppGlobals.Settings.inputDialogPath
            f.SetPath(dialogPath)

            ' The browse dialog accepts only items whose GeoItem is a Surface, the same type the
            ' combo is prefilled with.
            f.Filter = New Predicate(Of GeoCore.Tools.FileItem)(AddressOf filterGeoType)

            f.ShowDialog()
            Dim geoFileItem = f.GeoFileItem
            ' When the dialog yields no item, the combo and the remembered folder stay unchanged.
            If geoFileItem Is Nothing Then Return

            Dim fonLayer As String = geoFileItem.FullFeatureName


            ' A file geodatabase path is kept whole so the next dialog reopens inside it; for
            ' other types only the containing folder is kept.
            If geoFileItem.FileType = GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = geoFileItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(geoFileItem.FullFileName)
            End If

            'Перечитывание комбобокс
            cmbLay.Items.Add(fonLayer)
            ' Choosing a layer already in the list adds a second entry, and selecting the new last
            ' entry makes it the combo text.
            Dim lastIndex As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = lastIndex

            CheckReady()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Function filterGeoType(geoFileItem As Tools.FileItem) As Boolean

        Return (geoFileItem.GeoItem.GeoType = GeoType.Surface)

    End Function

    Private Function filterGeoFileType(geoFileItem As Tools.FileItem) As Boolean

        Return (geoFileItem.GeoItem.FileType = GeoFileType.FileGDB Or geoFileItem.GeoItem.FileType = GeoFileType.Shapefile)

    End Function

    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles _
        cmdResult.Click
        Try

            ' Without an input layer the output dialog is not opened at all.
            If cmbLay.Text = String.Empty Then MsgBox(StringTable.Lookup(45380), , StringTable.Lookup(10131)) : Exit Sub
            Dim dbName As String

            'Вызов диалога выбора и добавления слоя
            Dim fileDialog As GeoCore.Tools.ValbeLix = New GeoCore.Tools.ValbeLix
            Dim dialogPath As String = AppGlobals.Settings.outputDialogPath
            fileDialog.SetPath(dialogPath)

            fileDialog.Filter = New Predicate(Of GeoCore.Tools.FileItem)(AddressOf filterGeoFileType)
            Dim geoFileItem = fileDialog.Save
            If Not geoFileItem Is Nothing Then

                ' For a file geodatabase the target is the container path, a looked-up separator
                ' and the layer name; other types use the file path alone.
                If geoFileItem.FileType = GeoFileType.FileGDB Then
                    dbName = geoFileItem.FullFileName & StringTable.Lookup(5310) & geoFileItem.LayerName
                    AppGlobals.Settings.outputDialogPath = geoFileItem.FullFileName
                Else
                    dbName = geoFileItem.FullFileName
                    AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(geoFileItem.FullFileName)
                End If

                'Проверка наличия входного слоя в выходном
                If PathValidator.IsValidPath(dbName, StringTable.Lookup(1586)) Then
                    Dim bExists As Boolean = LayerService.IsLayerFileValid(dbName)
                    If Not bExists Then
                        MsgBox(StringTable.Lookup(45431) + dbName)
                        dbName = String.Empty
                    End If
                End If

            Else
                dbName = String.Empty
            End If

            ' The shown text comes from BuildResultPath even when dbName is empty; assigning
            ' txtResult raises TextChanged, so CheckReady runs once there and once more just
            ' below.
            Dim sTxt As String = LayerService.BuildResultPath(dbName)

            txtResult.Text = sTxt

            CheckReady()


        Catch ex As Exception

            MsgBox(ex.Message)
            ' Emptying the result box on error keeps cmdFinish disabled through CheckReady.
            txtResult.Text = String.Empty

        End Try

    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click

        Dim manager As New CYVOVOOutRun(True, StringTable.Lookup(23134))
        Dim surfFile = cmbLay.Text

        Dim retCode As Integer
        Dim outFile = txtResult.Text

        'Проверка входного слоя
        Dim checkMessage As String = ""
        ' On a failed check the message goes to the result dialog, and the form closes without
        ' running the operation.
        If Not InputValidator.CheckLayerSelection(surfFile, checkMessage, "") Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = checkMessage
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            Dim res As DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog

            Me.Close()
            Me.Dispose()
            Exit Sub
        End If


        ' CheckReady enabled Finish only for numeric, positive tolerance text, so this conversion
        ' reads text that has already passed those checks.
        Dim distance As Double = Convert.ToDouble(txtTolerance.Text)
        Dim distMethod As String
        If opRandom.Checked Then
            distMethod = StringTable.Lookup(91892) 'Random
        Else
            distMethod = StringTable.Lookup(91860)
        End If
        retCode = manager.DispersePoints(surfFile, outFile, distance, distMethod)

        ' A return code of 0 stores outFile through ResultStore.SaveResultPath; any other code
        ' clears ResultStore.ResultPath and shows a failure message.
        If retCode = 0 Then

            ResultStore.SaveResultPath(outFile)
            Dim msg As String = StringTable.Lookup(19852)
            App.AppContext.MainForms.ResultDialog.labRes.Text = msg

        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If

        ' The dialog opens at this form's top-left corner under this form's owner, because this
        ' form is closed and disposed as soon as ShowDialog returns.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()

        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        CheckReady()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged

        CheckReady()

    End Sub

    ''' <summary>
    ''' The checks run in order, and the first one that fails writes its message and disables
    ''' cmdFinish: for example, tolerance text "0" or "abc" disables it, while "2.5" enables it once
    ''' both layers pass. The units label is updated only when the input and output checks pass.
    ''' </summary>
    Private Sub CheckReady()

        'Проверка входного слоя
        Dim layerName As String = cmbLay.Text
        If Trim(layerName).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim outLayer As String = txtResult.Text
        Dim bExist = PathValidator.IsValidPath(layerName, StringTable.Lookup(1586))
        If bExist = False Then
            labMessage.Text = StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Exit Sub
        End If


        'Проверка наличия выходного слоя
        If Trim(outLayer).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        'Задание единиц измерения
        lblUnits.Text = LayerService.GetLayerSrefLinearUnits(layerName)

        'Проверка точности размещения
        Dim tolerance_ As Double
        If IsNumeric(Trim(txtTolerance.Text)) Then
            tolerance_ = Convert.ToDouble(Trim(txtTolerance.Text))
            If tolerance_ <= 0 Then
                labMessage.Text = StringTable.Lookup(91993)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            labMessage.Text = StringTable.Lookup(91993)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True

    End Sub

    Private Sub getLayerList()

        Dim col As Collection = New Collection

        ' On any error the list keeps the entries added so far, and a message box shows the error.
        Try

            ' The Collection is 1-based, hence the loop from 1 to Count; a null or empty result
            ' adds nothing.
            col = LayerService.LoadLayers(_geoTypes)
            If col IsNot Nothing Then
                If col.Count > 0 Then
                    For i As Integer = 1 To col.Count
                        cmbLay.Items.Add(col(i))
                    Next
                End If

            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub

    Private Sub txtTolerance_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTolerance.KeyPress

        Dim tb As TextBox = CType(sender, TextBox)

        Dim sym As Char = e.KeyChar
        ' Whatever FilterKeyChar returns becomes Handled, so a True result drops the typed
        ' character before it reaches the box.
        e.Handled = NativeMethods.FilterKeyChar(tb, sym, False)

    End Sub

    Private Sub txtTolerance_TextChanged(sender As Object, e As EventArgs) Handles txtTolerance.TextChanged

        ' Each edit re-validates the tolerance, so cmdFinish follows the text as it is typed.
        CheckReady()

    End Sub

End Class
