' A wizard form that collects a vector input layer, an output layer and a link output, then runs
' the point cleaning through CleanPoints and reports the outcome in the shared result dialog. The
' input layer comes from a list loaded at startup or from a file dialog, and both outputs come
' from save dialogs. Every change to the input or output text reruns validateTextBox, which keeps
' Finish disabled until both are filled in. The three controls cmbLay, txtResult and txtLinkResult
' carry all the state that cmdFinish_Click reads. The last dialog folders are written back to
' AppGlobals.Settings for the next use.
Imports GeoCore
Imports GeoCore.Tools
Imports App

Public Class CleanPointWizard

#Region "Members"
    Dim htmlPath As String = AppContext.Workspace.Info.DirectoryPath & "Help\CleanPointWizard.htm"
    ''' <summary>
    ''' Types passed to LayerService.LoadLayers; it must be filled before fillLayer runs in the
    ''' constructor.
    ''' </summary>
    Dim geoTypes As List(Of GeoCore.GeoType)
#End Region

    Public Sub New()
        InitializeComponent()

        ' Minimal page whose script sets document.title to the help file path, so the path reaches
        ' the browser only as the page title.
        Dim mys As String = "<?xml version=""1.0"" encoding=""utf-8""" & " ?>" & _
                               "<html>" & _
                               "<head>" & _
                               "<meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"">" & _
                               "<title></title>" & _
                               "</head>" & _
                               "<body>" & _
                               "<script> var jsTitle = " & """" & _
                               htmlPath & """" & ";" & "document.title = jsTitle; <" & "/script>" & _
                               "</body>" & _
                               "</html>"

        helpBrowser.DocumentText = mys
        ' Restricting to Vector here limits the preloaded list to vector layers, matching
        ' vecFilter in the input dialog.
        geoTypes = New List(Of GeoCore.GeoType)
        geoTypes.Add(GeoType.Vector)
        labMessage.Text = ""
        fillLayer()
    End Sub

#Region "Form Events"

    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim m_layerName As String
            Dim m_file As GeoFileItem
            Dim dlg As New ValbeLix
            Dim dialogFolder As String = AppGlobals.Settings.inputDialogPath
            dlg.SetPath(dialogFolder)
            dlg.Filter = AddressOf vecFilter
            dlg.ShowDialog()
            ' Nothing means the dialog was closed without a choice, so the combo and settings stay
            ' unchanged.
            m_file = dlg.GeoFileItem
            If m_file Is Nothing Then Exit Sub
            m_layerName = m_file.FullFeatureName
            ' For a file geodatabase the full file name itself is remembered, so the next dialog
            ' opens at that path rather than at its parent folder.
            If m_file.FileType = GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = m_file.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(m_file.FullFileName)
            End If
            ' Each pick is appended even if the same name is already listed, then selected, which
            ' also fires cmbLay_TextChanged.
            cmbLay.Items.Add(m_layerName)
            Dim lastLayer As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = lastLayer
            Call validateTextBox()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function vecFilter(ByVal file As FileItem) As Boolean
        ' Only items whose GeoType is Vector pass, so the input dialog offers vector data only.
        Return (file.GeoItem.GeoType = GeoCore.GeoType.Vector)
    End Function

    Private Function polygonFilter(ByVal file As FileItem) As Boolean
        ' Admits only file geodatabase or shapefile targets in the save dialogs.
        Return file.GeoItem.FileType = GeoCore.GeoFileType.FileGDB _
            Or file.GeoItem.FileType = GeoCore.GeoFileType.Shapefile
    End Function

    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            ' An input layer must be chosen before the output location.
            If cmbLay.Text = String.Empty Then
                Dim res As MsgBoxResult = MsgBox(StringTable.Lookup(45380), , StringTable.Lookup(10131))
                Exit Sub
            End If

            Dim m_layerName As String
            Dim m_file As GeoFileItem
            Dim dlg As New ValbeLix
            Dim dialogFolder As String = AppGlobals.Settings.outputDialogPath
            dlg.SetPath(dialogFolder)
            dlg.Filter = AddressOf polygonFilter
            m_file = dlg.Save()
            If Not m_file Is Nothing Then
                If m_file.FileType = GeoFileType.FileGDB Then
                    ' Geodatabase output becomes the geodatabase path joined to the layer name
                    ' with the text from StringTable.Lookup(5310), e.g. "C:\d\a.gdb" followed by
                    ' that text and "pts".
                    m_layerName = m_file.FullFileName & StringTable.Lookup(5310) & m_file.LayerName
                    AppGlobals.Settings.outputDialogPath = m_file.FullFileName
                Else
                    m_layerName = m_file.FullFileName
                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(m_file.FullFileName)
                End If
                ' The existence check runs only for names that pass IsValidPath; other names go on
                ' unchecked.
                If PathValidator.IsValidPath(m_layerName, "\@#$%?!&+'`,;") Then
                    Dim isValid As Boolean = LayerService.IsLayerFileValid(m_layerName)
                    If isValid = False Then
                        Dim res As MsgBoxResult = MsgBox(StringTable.Lookup(45431) & m_layerName)
                        ' An empty name makes BuildResultPath work from an empty string rather
                        ' than the rejected layer.
                        m_layerName = String.Empty 'per chiudere il flusso
                    End If
                End If
            Else
                m_layerName = String.Empty
            End If
            Dim res1 = LayerService.BuildResultPath(m_layerName)
            txtResult.Text = res1
            validateTextBox()
        Catch ex As Exception
            Dim Res As MsgBoxResult = MsgBox(ex.Message)
            ' Clearing the box fires txtResult_TextChanged, and validateTextBox then disables
            ' Finish.
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        ' Worker built with True and a looked-up string; its CleanPoints call does the actual
        ' processing.
        Dim ec As AlneRix.CYVOVOOutRun = New AlneRix.CYVOVOOutRun(True, StringTable.Lookup(23134))
        Dim inLayer As String = cmbLay.Text
        Dim outLayer As String = txtResult.Text

        Dim res As Integer
        Dim mss As String = ""

        ' Only the input layer is checked here; Finish was enabled only after validateTextBox saw
        ' both input and output filled.
        If Not InputValidator.CheckLayerSelection(inLayer, mss, "") Then
            AppContext.MainForms.ResultDialog.labRes.Text = mss
            ' The result dialog is opened at this form's top-left corner and given this form's
            ' owner, then the wizard closes and disposes itself.
            AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            AppContext.MainForms.ResultDialog.Left = Me.Left
            AppContext.MainForms.ResultDialog.Top = Me.Top
            AppContext.MainForms.ResultDialog.Owner = Me.Owner
            AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If

        Dim outLink As String = txtLinkResult.Text
        res = ec.CleanPoints(inLayer, outLayer, outLink)
        ' A return of 0 is treated as success and the output path is stored; any other value
        ' clears the stored path.
        If res = 0 Then
            ResultStore.SaveResultPath(outLayer)
            AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = ""
            AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If
        AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        AppContext.MainForms.ResultDialog.Left = Me.Left
        AppContext.MainForms.ResultDialog.Top = Me.Top
        AppContext.MainForms.ResultDialog.Owner = Me.Owner
        AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        validateTextBox()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        validateTextBox()
    End Sub

#End Region

    Private Sub validateTextBox()
        ' Checks run in order: input blank, input failing IsValidPath, output blank; the first
        ' failure sets the message and disables Finish.
        Dim cmbStrIn As String = cmbLay.Text
        ' Whitespace-only text counts as empty after Trim.
        If Trim(cmbStrIn).Length = 0 Then 'textbox empty
            labMessage.Text = "Select an input layer"
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim txtStrOut As String = txtResult.Text
        Dim boolval As Boolean
        boolval = PathValidator.IsValidPath(cmbStrIn, "\@#$%?!&+'`,;")
        If boolval = False Then
            labMessage.Text = "Layer is not in file geodatabase or map wsp"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' The link output is not checked, so Finish can be enabled with txtLinkResult empty.
        ' Example: input "pts" with output "" gives "Select an output layer".
        If Trim(txtStrOut).Length = 0 Then 'textbox empty
            labMessage.Text = "Select an output layer"
            cmdFinish.Enabled = False
            Exit Sub
        Else
            labMessage.Text = ""
            cmdFinish.Enabled = True
        End If

    End Sub

    Private Sub txtInter_TextChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub cmbInter_SelectedIndexChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub txtResult_TextChanged_1(sender As Object, e As EventArgs)
        validateTextBox()
    End Sub

    Private Sub txtMaxDist_TextChanged_1(sender As Object, e As EventArgs)
        validateTextBox()
    End Sub

    Private Sub fillLayer()
        ' The new Collection is replaced by the result of LoadLayers.
        Dim col As Collection = New Collection
        Try
            col = LayerService.LoadLayers(geoTypes)
            ' A Nothing result leaves the combo empty without a message.
            If col Is Nothing Then
                Exit Sub
            ElseIf col.Count > 0 Then
                ' Visual Basic Collection is indexed from 1, so the loop runs 1 To Count.
                For i As Integer = 1 To col.Count
                    cmbLay.Items.Add(col.Item(i))
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Same flow as cmdResult_Click, but the chosen path goes to txtLinkResult.
    ''' </summary>
    Private Sub cmdOutLink_Click(sender As Object, e As EventArgs) Handles cmdOutLink.Click
        Try
            If cmbLay.Text = String.Empty Then
                Dim res As MsgBoxResult = MsgBox(StringTable.Lookup(45380), , StringTable.Lookup(10131))
                Exit Sub
            End If

            Dim m_layerName As String
            Dim m_file As GeoFileItem
            Dim dlg As New ValbeLix
            Dim dialogFolder As String = AppGlobals.Settings.outputDialogPath
            dlg.SetPath(dialogFolder)
            dlg.Filter = AddressOf polygonFilter
            m_file = dlg.Save()
            If Not m_file Is Nothing Then
                If m_file.FileType = GeoFileType.FileGDB Then
                    m_layerName = m_file.FullFileName & StringTable.Lookup(5310) & m_file.LayerName
                    AppGlobals.Settings.outputDialogPath = m_file.FullFileName
                Else
                    m_layerName = m_file.FullFileName
                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(m_file.FullFileName)
                End If
                If PathValidator.IsValidPath(m_layerName, "\@#$%?!&+'`,;") Then
                    Dim isValid As Boolean = LayerService.IsLayerFileValid(m_layerName)
                    If isValid = False Then
                        MsgBox(StringTable.Lookup(45431) & m_layerName)
                        m_layerName = String.Empty 'per chiudere il flusso
                    End If
                End If
            Else
                m_layerName = String.Empty
            End If
            ' txtLinkResult_TextChanged does nothing, so validation is called here directly.
            Dim res1 = LayerService.BuildResultPath(m_layerName)
            txtLinkResult.Text = res1
            validateTextBox()
        Catch ex As Exception
            Dim Res As MsgBoxResult = MsgBox(ex.Message)
            ' On any error the link box is cleared rather than left with a partial path.
            txtLinkResult.Text = String.Empty
        End Try
    End Sub

    Private Sub txtMaxDist_KeyPress(sender As Object, e As KeyPressEventArgs)
        Dim s As TextBox = CType(sender, TextBox)
        Dim c As Char = e.KeyChar
        ' Setting Handled to the result of FilterKeyChar suppresses the keystroke whenever that
        ' call returns True.
        e.Handled = NativeMethods.FilterKeyChar(s, c, False)
    End Sub

    Private Sub txtMinSize_TextChanged(sender As Object, e As EventArgs)
        validateTextBox()
    End Sub

    Private Sub Label4_Click(sender As Object, e As EventArgs) Handles Label4.Click
    End Sub

    Private Sub txtLinkResult_TextChanged(sender As Object, e As EventArgs) Handles txtLinkResult.TextChanged
    End Sub


End Class
