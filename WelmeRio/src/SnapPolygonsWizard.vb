' Runs a dialog that collects a polygon input layer, a polyline or polygon reference layer, an
' output path and a tolerance, then snaps the polygons and reports the outcome. The constructor
' fills both layer combo boxes from the layer service, and the browse buttons add more layers
' picked in a file dialog, saving the last folder in the shared settings. Each edit to the layer
' boxes, the output box or the tolerance calls EnableFinishBtn, which runs its checks in a fixed
' order and enables Finish only when all of them pass. Finish checks the selection again, turns
' the radio buttons into method and option strings, runs the snap, and shows the shared result
' dialog at this form's position before closing.
Option Explicit On
Imports GeoCore
Imports GeoCore.Tools

Public Class SnapPolygonsWizard
    ''' <summary>
    ''' The constructor appends a looked-up string to this folder path to build the file URL for the
    ''' help page.
    ''' </summary>
    Dim etHelpPath As String = App.AppContext.Workspace.Info.DirectoryPath + "\wizhelp\tools\SnapPolygons.htm"
    ''' <summary>
    ''' Geometry types used to list candidate input layers. The constructor fills this list before
    ''' LoadLayers reads it.
    ''' </summary>
    Dim MandatoryLayerType As List(Of GeoType)
    ''' <summary>
    ''' Geometry types used to list candidate reference layers. Both polylines and polygons are
    ''' accepted here.
    ''' </summary>
    Dim MandatoryRefLayerType As List(Of GeoType)

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' Display help
        Dim urlstr As String = "file://" + etHelpPath + App.StringTable.Lookup(97753)

        ' Shows the local help page in the embedded browser as soon as the form is built.
        helpBrowser.Navigate(urlstr)

        ' Check input layers
        MandatoryLayerType = New List(Of GeoType)
        MandatoryLayerType.Add(GeoType.polygon)

        MandatoryRefLayerType = New List(Of GeoType)
        MandatoryRefLayerType.Add(GeoType.Polyline)
        MandatoryRefLayerType.Add(GeoType.polygon)
        MandatoryRefLayerType.Add(GeoType.Polyline)
        MandatoryRefLayerType.Add(GeoType.Polygon)

        labMessage.Text = ""

        ' Both type lists must be filled before these calls, because each loader passes its list
        ' to the layer service.
        Me.LoadLayers()
        Me.LoadRefLayers()
    End Sub
#Region "Input layer panel"
    ''' <summary>
    ''' Asks the layer service for layers of the mandatory types and appends each one to cmbLay. A
    ''' Nothing or empty collection leaves the box unchanged. Errors appear in a message box and are
    ''' not rethrown, so the constructor still completes.
    ''' </summary>
    Private Sub LoadLayers()
        Dim coll As New Collection
        Try
            coll = App.LayerService.LoadLayers(MandatoryLayerType)
            If Not coll Is Nothing Then
                Select Case True
                    Case coll.Count > 0
                        Dim i As Integer = coll.Count
                        ' A VB Collection is indexed from 1, so the loop runs from 1 to Count
                        ' inclusive.
                        For n As Integer = 1 To i
                            cmbLay.Items.Add(coll.Item(n))
                        Next
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Lets the user browse for an input layer, adds it to cmbLay and selects it, then revalidates
    ''' the form.
    ''' </summary>
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            ' Define dialog and get value
            Dim et As New GeoCore.Tools.ValbeLix
            Dim result As DialogResult
            Dim geotFileItem As GeoFileItem
            Dim FullFeatureName As String
            Dim inputDialogPath As String = App.AppGlobals.Settings.inputDialogPath
            et.SetPath(inputDialogPath)
            ' The dialog lists only items whose geometry is polygon.
            et.Filter = AddressOf onlySufFilter
            result = et.ShowDialog()
            geotFileItem = et.GeoFileItem
            ' Only a chosen item matters. The dialog result is read but never checked, so a
            ' missing item just leaves the form as it was.
            If geotFileItem Is Nothing Then
                Exit Sub
            End If

            ' Set full featcure name
            FullFeatureName = geotFileItem.FullFeatureName
            ' For a shapefile the full file name is saved as the next starting path. For other
            ' file types the containing folder is saved.
            If geotFileItem.FileType = GeoFileType.Shapefile Then
                App.AppGlobals.Settings.inputDialogPath = geotFileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(geotFileItem.FullFileName)
            End If

            ' Set comboBox and selection
            cmbLay.Items.Add(FullFeatureName)
            ' The new entry was appended last, so Count - 1 selects it.
            Dim idxPos As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = idxPos
            EnableFinishBtn()
        Catch exc As Exception
            MsgBox(exc.Message)
        End Try
    End Sub


    Private Function onlySufFilter(ByVal item As FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoType.polygon
    End Function

    ''' <summary>
    ''' Limits the save dialog to shapefile or GeoPackage items.
    ''' </summary>
    Private Function onlyFileFilter(ByVal item As FileItem) As Boolean
        Return (item.GeoItem.FileType = GeoFileType.Shapefile) Or (item.GeoItem.FileType = GeoFileType.GeoPackage)
    End Function

    ''' <summary>
    ''' Picks an output location and fills txtResult with a result path built from it. An input
    ''' layer must be chosen first, otherwise a message box appears and nothing changes.
    ''' </summary>
    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try

            ' Check input item
            If cmbLay.Text = String.Empty Then
                Dim res As MsgBoxResult = MsgBox(My.Resources.MsgNoLayerSelected, MsgBoxStyle.OkOnly, Title:=My.Resources.Exception)
                Exit Sub
            End If

            ' Define dialog and get value
            Dim et As New GeoCore.Tools.ValbeLix
            Dim QGItem As GeoFileItem
            Dim FullOLN, FullResult As String
            Dim Valid, oVER As Boolean
            Dim outputDialogPath As String = App.AppGlobals.Settings.outputDialogPath

            et.SetPath(outputDialogPath)
            et.Filter = AddressOf onlyFileFilter
            QGItem = et.Save()

            ' Result is an existing file. Set output layer and path
            If Not QGItem Is Nothing Then
                ' A shapefile is named by its feature name. Other types use the file name, and the
                ' folder is saved for the next dialog.
                If QGItem.FileType = GeoFileType.Shapefile Then
                    FullOLN = QGItem.FullFeatureName
                    App.AppGlobals.Settings.outputDialogPath = QGItem.FullFileName
                Else
                    FullOLN = QGItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(QGItem.FullFileName)
                End If

                ' Do not overwrite existing layers of different type
                Valid = App.PathValidator.IsValidPath(FullOLN, App.StringTable.Lookup(1586))
                ' Only a path that passes validation is checked further. If IsLayerFileValid then
                ' returns False, the user sees a cancel message and the name is cleared.
                If Valid Then
                    oVER = App.LayerService.IsLayerFileValid(FullOLN)
                    If Not oVER Then
                        MsgBox(My.Resources.saveCanceled & FullOLN)
                        FullOLN = String.Empty
                    End If
                End If
            Else
                ' No saved item leaves the name empty, and BuildResultPath below still runs on the
                ' empty string.
                FullOLN = String.Empty
            End If

            ' Suggest a layer
            FullResult = App.LayerService.BuildResultPath(FullOLN)
            ' Setting the text raises txtResult_TextChanged, and the explicit call below checks
            ' the form again either way.
            txtResult.Text = FullResult
            EnableFinishBtn()
        Catch exc As Exception
            ' On any error the output box is cleared, which disables Finish through its
            ' TextChanged handler.
            Dim res As MsgBoxResult = MsgBox(exc.Message)
            txtResult.Text = String.Empty

        End Try
    End Sub

#End Region 'Input layer tab
#Region "BUTTONS"
    ''' <summary>
    ''' Collects the form values, runs the snap through outRun, and reports the result in the shared
    ''' result dialog. The wizard is closed and disposed on every path that gets past the selection
    ''' check.
    ''' </summary>
    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click

        Dim outRun As New AlneRix.CYVOVOOutRun(True, "Snap polygons wizard")


        ' Manage input params
        Dim inLay As String = cmbLay.Text
        Dim refLay As String = cmbRefLay.Text
        Dim outLay As String = txtResult.Text
        Dim message As String = ""

        ' Check before run
        If Not App.InputValidator.CheckLayerSelection(inLay, message, refLay) Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = message
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If

        ' Init other parameters
        Dim tol As Double = Convert.ToDouble(txtTolerance.Text)
        Dim method As String
        ' The first two radio buttons select Vertex or Edge. Any other state, including neither
        ' being checked, falls through to EdgeInsert.
        If opVertices.Checked Then
            method = "Vertex"
        ElseIf opEdge.Checked Then
            method = "Edge"
        Else
            method = "EdgeInsert"
        End If

        Dim opt As String
        ' The option is Vertex only when opV1 is checked. Otherwise it is OVER.
        If opV1.Checked Then
            opt = "Vertex"
        Else
            opt = "OVER"
        End If

        Dim usez As Boolean = chkSnapZ.Checked

        ' Run snap
        Dim retI As Integer = outRun.SnapPolygons(inLay, refLay, outLay, tol, method, opt, usez)

        ' Message
        If retI = 0 Then
            ' A return value of 0 counts as success and stores the output path. Any other value
            ' clears the stored result path and shows the failure text.
            App.ResultStore.SaveResultPath(outLay)
            App.AppContext.MainForms.ResultDialog.labRes.Text = My.Resources.msgReturnOk
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = My.Resources.reEx
        End If

        ' Places the result dialog at the wizard's top-left corner with the same owner and shows
        ' it modally. The wizard closes only after the dialog is dismissed.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Closes the wizard without running anything and without calling Dispose.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
#End Region 'buttons

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        EnableFinishBtn()
    End Sub
    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        EnableFinishBtn()
    End Sub

    ''' <summary>
    ''' Checks run in this order: input layer present and valid, output path present, reference
    ''' layer present and valid, then tolerance. The first failure writes its message to labMessage,
    ''' disables Finish and returns, so only one warning is shown at a time. Finish is enabled only
    ''' when every check passes.
    ''' </summary>
    Private Sub EnableFinishBtn()

        ' Check input. Disable Finish if checks are negative
        Dim layer As String = cmbLay.Text
        Dim rLayer, type As String
        Dim dTol As Double
        If Trim(layer).Length = 0 Then
            labMessage.Text = My.Resources.warnSelectLayer
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If Not App.PathValidator.IsValidPath(layer, App.StringTable.Lookup(1586)) Then
            labMessage.Text = My.Resources.layerNoValid
            cmdFinish.Enabled = False
            Exit Sub

        End If

        rLayer = txtResult.Text
        If Trim(rLayer).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If Trim(cmbRefLay.Text).Length = 0 Then
            labMessage.Text = My.Resources.NoRefLayerSelected

            cmdFinish.Enabled = False
            Exit Sub
        End If
        If Not App.PathValidator.IsValidPath(cmbRefLay.Text, App.StringTable.Lookup(1586)) Then
            labMessage.Text = My.Resources.refLayerNoValid

            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' The units label is updated only once both layer paths have passed validation.
        lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(layer)


        ' Check Tolerance
        If IsNumeric(Trim(txtTolerance.Text)) Then
            dTol = Convert.ToDouble(Trim(txtTolerance.Text))
            If dTol <= 0 Then
                labMessage.Text = My.Resources.warnInsertToleranceValue
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            labMessage.Text = My.Resources.warnInsertToleranceValue

            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' The reference layer's geometry type comes back as a string and is compared with the enum
        ' name.
        type = App.LayerService.GetLayerGeoType(cmbRefLay.Text)

        ' The options frame is hidden for a polygon reference and shown for any other type, such
        ' as polyline.
        If type = GeoType.polygon.ToString Or type = GeoType.Polygon.ToString Then
            fraOptions.Visible = False
        Else
            fraOptions.Visible = True
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

    ''' <summary>
    ''' Works like the input browse button but uses onlyRefFilter and fills cmbRefLay. It reads and
    ''' writes the same inputDialogPath setting, so the two browsers share their last folder.
    ''' </summary>
    Private Sub cmdRefLayer_Click(sender As Object, e As EventArgs) Handles cmdRefLayer.Click
        Try
            ' Define dialog and get value
            Dim et As New GeoCore.Tools.ValbeLix
            Dim result As DialogResult
            Dim geotFileItem As GeoFileItem
            Dim FullFeatureName As String
            Dim inputDialogPath As String = App.AppGlobals.Settings.inputDialogPath
            et.SetPath(inputDialogPath)
            et.Filter = AddressOf onlyRefFilter
            result = et.ShowDialog()
            geotFileItem = et.GeoFileItem
            If geotFileItem Is Nothing Then
                Exit Sub
            End If

            ' Set full featcure name
            FullFeatureName = geotFileItem.FullFeatureName
            If geotFileItem.FileType = GeoFileType.Shapefile Then
                App.AppGlobals.Settings.inputDialogPath = geotFileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(geotFileItem.FullFileName)
            End If

            ' Set comboBox and selection
            cmbRefLay.Items.Add(FullFeatureName)
            Dim idxPos As Integer = cmbRefLay.Items.Count - 1
            cmbRefLay.SelectedIndex = idxPos
            EnableFinishBtn()

        Catch exc As Exception
            MsgBox(exc.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Accepts reference items whose geometry is polyline or polygon.
    ''' </summary>
    Private Function onlyRefFilter(ByVal item As FileItem) As Boolean
        Return (item.GeoItem.GeoType = GeoType.Polyline) Or (item.GeoItem.GeoType = GeoType.Polygon) Or
                (item.GeoItem.GeoType = GeoType.polygon) Or (item.GeoItem.GeoType = GeoType.Polyline)
    End Function
    Private Sub cmbRefLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRefLay.SelectedIndexChanged

    End Sub
    ''' <summary>
    ''' Same as LoadLayers but uses the reference type list and fills cmbRefLay.
    ''' </summary>
    Private Sub LoadRefLayers()
        Dim coll As New Collection
        Try
            coll = App.LayerService.LoadLayers(MandatoryRefLayerType)
            If Not coll Is Nothing Then
                Select Case True
                    Case coll.Count > 0
                        Dim i As Integer = coll.Count
                        For n As Integer = 1 To i
                            cmbRefLay.Items.Add(coll.Item(n))
                        Next
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub cmbRefLay_TextChanged(sender As Object, e As EventArgs) Handles cmbRefLay.TextChanged
        EnableFinishBtn()
    End Sub

    Private Sub txtTolerance_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim toleranceBox As TextBox = CType(sender, TextBox)
        Dim charInput As Char = e.KeyChar
        ' The shared key filter decides which characters are allowed. When it returns True,
        ' e.Handled is set and the keystroke is dropped from the tolerance box.
        e.Handled = App.NativeMethods.FilterKeyChar(toleranceBox, charInput, False)

    End Sub

    Private Sub txtTolerance_TextChanged(sender As Object, e As EventArgs) Handles txtTolerance.TextChanged
        ' Every tolerance edit revalidates the form, so Finish turns off as soon as the value
        ' stops being a positive number.
        EnableFinishBtn()

    End Sub
End Class
