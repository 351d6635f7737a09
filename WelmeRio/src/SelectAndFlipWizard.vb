''' <summary>
''' A wizard form that collects an input polyline layer, an output location and an optional SQL
''' WHERE condition, then passes them to SelectAndFlip and reports the outcome in the shared result
''' dialog. The constructor loads the help page and fills the layer combo from the layer service.
''' The input and output buttons add entries through the ValbeLix file dialog and store the last
''' used folders in the application settings. Every change to the layer text or the result text runs
''' checkForward, which enables the expression controls and the Finish button step by step. Finish
''' checks the selection again, runs the operation, stores or clears the result path, shows the
''' dialog, then closes and disposes the form.
''' </summary>
Public Class SelectAndFlipWizard

    ''' <summary>
    ''' The path is built from the workspace directory when the instance is created, before the
    ''' constructor body runs; the constructor then adds the #AppendFeatures anchor.
    ''' </summary>
    Private _InputHelpPath As String = App.AppContext.Workspace.Info.DirectoryPath & "Help\07_Buffering.html"
    Public Sub New()

        InitializeComponent()

        ' подключаем справочник
        Dim LHelpFile As String = "file://" & _InputHelpPath & "#AppendFeatures"
        helpBrowser.Navigate(LHelpFile)

        'добавляем выбор
        inGeoTypes = New List(Of GeoCore.GeoType)
        ' Only Polyline is requested, which is the same type that ZZClass accepts in the input
        ' file dialog.
        inGeoTypes.Add(GeoCore.GeoType.Polyline)

        'настраиваем форму

        labMessage.Text = ""


        ' заполняем список слоев
        ListFill()

    End Sub

#Region " Private members "
    ''' <summary>
    ''' Set once in the constructor and read by ListFill, so it must be filled before ListFill is
    ''' called.
    ''' </summary>
    Private inGeoTypes As List(Of GeoCore.GeoType)

#End Region


#Region " Private methods "

    Private Sub ListFill()

        Dim LLayList As Collection
        LLayList = New Collection

        Try
            ' The VB Collection is 1-based, so the loop below runs from 1 to Count. Any exception
            ' while loading is shown in a message box and leaves the list empty or partly filled.
            LLayList = App.LayerService.LoadLayers(inGeoTypes)
            If LLayList IsNot Nothing Then
                ' A count of zero adds nothing; otherwise every returned item is appended after
                ' any items already in the combo.
                Select Case LLayList.Count()
                    Case 0
                        'ничего не делаем
                    Case Else
                        ' заполняем список слоев
                        Dim LCnt As Integer = LLayList.Count()
                        For i As Integer = 1 To LCnt Step 1
                            cmbLay.Items.Add(LLayList(i))
                        Next

                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub


    Private Sub cmdInputLayer_Click(ByVal sender As Object, _
                                ByVal e As System.EventArgs) _
                                Handles cmdInputLayer.Click
        Try
            ' выбираем таблицу для последующей записи
            Dim inLayerName As String
            Dim FileNameToOpen As String
            Dim LGeofileItem As GeoCore.GeoFileItem


            ' подключаем диалог выбор файл\создание нового
            Dim LsFileDialog As New GeoCore.Tools.ValbeLix

            Dim StartDir = App.AppGlobals.Settings.inputDialogPath
            LsFileDialog.SetPath(StartDir)

            LsFileDialog.Filter = AddressOf ZZClass ' фильтр по классу
            LsFileDialog.ShowDialog()

            ' GeoFileItem is read after the dialog closes; Nothing means no choice, and the
            ' handler exits without touching the list or the settings.
            LGeofileItem = LsFileDialog.GeoFileItem
            If LGeofileItem Is Nothing Then
                GoTo ExitSub
            End If

            'добавляем новый элемент в список, получаем его имя
            FileNameToOpen = LGeofileItem.FullFeatureName
            ' For FileGDB items the full file name itself becomes the next start path; for other
            ' types only its directory is kept.
            If LGeofileItem.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = LGeofileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(LGeofileItem.FullFileName)
            End If


            inLayerName = FileNameToOpen
            ' The name is added even if it is already listed, so choosing the same layer twice
            ' gives duplicate entries.
            cmbLay.Items.Add(inLayerName)

            Dim LNewIndex As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = LNewIndex
            checkForward()

ExitSub:

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Function ZZClass(ByVal p1 As GeoCore.Tools.FileItem) As Boolean
        Dim res As Boolean

        ' Input dialog filter: an item passes only when its geometry type is Polyline.
        res = p1.GeoItem.GeoType() = GeoCore.GeoType.Polyline

        ZZClass = res
    End Function

    Private Function ZZClass2(ByVal p1 As GeoCore.Tools.FileItem) As Boolean
        Dim res As Boolean

        ' Output dialog filter: FileGDB or MapInfo items pass whatever their geometry type.
        res = p1.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or _
         p1.GeoItem.FileType = GeoCore.GeoFileType.MapInfo

        ZZClass2 = res
    End Function

    Private Sub cmdResult_Click(ByVal sender As Object, _
                                ByVal e As System.EventArgs) _
                                Handles cmdResult.Click

        Try
            ' выбираем папку для дальнейшего создания слоя
            If cmbLay.Text = String.Empty Then
                ' An empty input layer stops the handler before the output dialog opens, so an
                ' output is only chosen after an input.
                MsgBox(App.StringTable.Lookup(45380), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
                GoTo ExitSub
            End If

            Dim OutputFeatureName As String
            Dim FileNameToOpen As String
            Dim LIsBaseOpen As Boolean
            Dim LGeofileItem As GeoCore.GeoFileItem


            ' подключаем диалог выбор файл\создание нового
            Dim LsFileDialog As New GeoCore.Tools.ValbeLix

            Dim StartDir = App.AppGlobals.Settings.outputDialogPath
            LsFileDialog.SetPath(StartDir)
            LsFileDialog.Filter = AddressOf ZZClass2 ' фильтр по классу

            LGeofileItem = LsFileDialog.Save()

            'добавляем новый элемент в список, получаем его имя
            If LGeofileItem IsNot Nothing Then

                ' For FileGDB the feature name inside the database is the target; for other types
                ' it is the file path.
                If LGeofileItem.FileType = GeoCore.GeoFileType.FileGDB Then
                    FileNameToOpen = LGeofileItem.FullFeatureName
                    App.AppGlobals.Settings.outputDialogPath = LGeofileItem.FullFileName
                Else
                    FileNameToOpen = LGeofileItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(LGeofileItem.FullFileName)
                End If

                ' если указанный файл уже есть, то спрашиваем что с ним делать

                Dim LCheckMessage As String = App.StringTable.Lookup(1586)
                ' IsLayerFileValid runs only when IsValidPath returns True, and a failure clears
                ' the name. A False result lets the name through unchanged.
                LIsBaseOpen = App.PathValidator.IsValidPath(FileNameToOpen, LCheckMessage)

                If LIsBaseOpen Then
                    Dim LIsLayerValid As Boolean = App.LayerService.IsLayerFileValid(FileNameToOpen)
                    If Not LIsLayerValid Then
                        Dim LErr = MsgBox(App.StringTable.Lookup(45431) & FileNameToOpen, MsgBoxStyle.OkOnly)
                        FileNameToOpen = String.Empty
                    End If
                End If
            Else
                FileNameToOpen = String.Empty
            End If
            ' Cancel or a rejected path leaves an empty name, and then the previous result is kept.
            If FileNameToOpen = String.Empty Then
                GoTo ExitSub
            End If
            ' The text box gets the path built by BuildResultPath, not the dialog value; setting
            ' it also raises TextChanged.
            OutputFeatureName = App.LayerService.BuildResultPath(FileNameToOpen)
            txtResult.Text = OutputFeatureName
            ' проверить, всё ли заполнено
            checkForward()

ExitSub:
        Catch ex As Exception
            Dim Lerr = MsgBox(ex.Message)
            ' Any exception clears the result box, which through TextChanged disables Finish
            ' again.
            txtResult.Text = String.Empty
        End Try

    End Sub

    Private Sub cmdFinish_Click(ByVal sender As Object, _
                            ByVal e As System.EventArgs) _
                            Handles cmdFinish.Click
        ' Created before validation; both exit paths reach the ExitSub label where it is released.
        Dim ef As New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))

        Dim inputDSName = cmbLay.Text
        Dim resultDSName = txtResult.Text
        Dim sqlExpression = txtExpression.Text
        Dim shortMessage As String = ""
        ' When the selection check fails, its message is shown in the result dialog and the form
        ' closes without running the operation.
        If Not App.InputValidator.CheckLayerSelection(inputDSName, shortMessage, "") Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = shortMessage
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top

            ' настраиваем сообщение на поверхность программы
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            ' The result dialog is a shared instance, so its position and owner are set again
            ' before each ShowDialog to place it over this wizard.
            Dim LMessRes = App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()

            Me.Dispose()
            GoTo ExitSub
        End If

        ' A return code of 0 counts as success and saves the result path. Any other value empties
        ' ResultStore.ResultPath and shows the failure text.
        Dim retcode As Integer = ef.SelectAndFlip(inputDSName, resultDSName, sqlExpression)

        If retcode = 0 Then

            App.ResultStore.SaveResultPath(resultDSName)
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
        End If

        ' Сообщаем пользователю

        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top

        ' настраиваем сообщение на поверхность программы
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        Dim LMessRes2 = App.AppContext.MainForms.ResultDialog.ShowDialog()
        ' Closing and then disposing ends this instance, so a new wizard is needed for another
        ' run.
        Me.Close()

        Me.Dispose()

ExitSub:
        ef = Nothing
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, _
                               ByVal e As System.EventArgs) _
                               Handles cmdClose.Click

        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' A name typed by hand is checked the same way as one picked from the list.
    ''' </summary>
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        checkForward()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        checkForward()
    End Sub

    ''' <summary>
    ''' The checks run in order: a non-blank input name, then a valid path, then a non-blank result.
    ''' Each failure sets its own message and exits. For example, a valid input with an empty result
    ''' enables expression editing but leaves Finish disabled.
    ''' </summary>
    Private Sub checkForward()

        Dim inputDSName = cmbLay.Text
        If Trim(inputDSName).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            cmdExpression.Enabled = False
            txtExpression.Enabled = False
            Exit Sub
        End If
        Dim LCheckMessage As String = App.StringTable.Lookup(1586)
        Dim Lexists As Boolean = App.PathValidator.IsValidPath(inputDSName, LCheckMessage)
        If Lexists = False Then
            labMessage.Text = App.StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            cmdExpression.Enabled = False
            txtExpression.Enabled = False
            Exit Sub
        End If

        ' The label shows the fixed start of the query, for example "SELECT * FROM roads WHERE ("
        ' for a layer named roads; txtExpression holds the condition that follows it.
        Dim SelectStart = "SELECT * FROM " & App.LayerService.GetLayerName(inputDSName) & " WHERE ("
        labSQLStart.Text = SelectStart
        cmdExpression.Enabled = True
        txtExpression.Enabled = True

        'проверяем resultname
        Dim resultDSName = txtResult.Text
        If Trim(resultDSName).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True
        Return

    End Sub


    Private Sub cmdExpression_Click(sender As Object, e As EventArgs) Handles cmdExpression.Click


        ' The builder receives the current layer text and opens at the wizard's position. A result
        ' that is blank after trimming leaves the existing expression unchanged.
        Dim fw As New App.QueryBuilderForm(cmbLay.Text)
        fw.StartPosition = FormStartPosition.Manual
        fw.Left = Me.Left
        fw.Top = Me.Top


        Dim inQuery As String = fw.GetExpressionSql()

        If Trim(inQuery).Length > 0 Then
            txtExpression.Text = inQuery


        End If

    End Sub



#End Region


End Class
