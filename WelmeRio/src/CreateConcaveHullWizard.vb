' Windows Forms wizard that collects an input layer, an output layer path and a positive
' tolerance, then runs a concave hull job on them. The constructor points the help browser at a
' local HTML page and fills the layer combo box with layers of four geometry types. Every edit or
' browse result ends in fillOutField, the only place that enables the finish button and sets the
' status message. The finish handler passes the three values to CYVOVOOutRun.CreateConcaveHull,
' then records or clears the result path depending on whether the return code is zero. It then
' shows the shared result dialog over this form and closes the wizard.
Option Strict Off
Option Explicit On

Imports System.IO
Imports App
Imports GeoCore
Imports GeoCore.Tools
Imports AlneRix

Public Class CreateConcaveHullWizard

#Region "Class data"
    ''' <summary>
    ''' Path to HTML file
    ''' </summary>
    ''' <remarks></remarks>
    Private pathToFile As String
    ''' <summary>
    ''' Geometry type list
    ''' </summary>
    ''' <remarks></remarks>
    Private geoList As List(Of GeoType)
#End Region

#Region "Class initialize"
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' The help page path is built from the workspace directory with a literal backslash, so it
        ' assumes a Windows path layout.
        pathToFile = App.AppContext.Workspace.Info.DirectoryPath & "\" & "Resources\Html\CreateConcaveHullWizard.htm"
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Navigate must follow InitializeComponent because helpBrowser only exists after the
        ' designer code runs; the page path is wrapped between two string-table entries.
        Dim helpText As String = StringTable.Lookup(26263) & pathToFile & StringTable.Lookup(49699)
        Me.helpBrowser.Navigate(helpText)
        ' These four geometry types decide which layers fillComboBoxes preloads, and they match
        ' the types accepted by FilterGeoType in the browse dialog.
        geoList = New List(Of GeoType)
        geoList.Add(GeoType.Polygon)
        geoList.Add(GeoType.Polyline)
        geoList.Add(GeoType.Point)
        geoList.Add(GeoType.Multipoint)
        labMessage.Text = ""
        fillComboBoxes()

    End Sub

#End Region

    '-------------------------------------------------------------------------------
    '--- Handlers of events
    '----------------------------------------------

#Region "Handlers of events"
    ''' <summary>
    ''' Click on find button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click

        Try

            Dim dlgEt = New ValbeLix

            Dim inDir As String = AppGlobals.Settings.inputDialogPath
            dlgEt.SetPath(inDir)

            ' The filter delegate limits the browse dialog to items whose geometry is polygon,
            ' polyline, point or multipoint.
            dlgEt.Filter = AddressOf FilterGeoType

            dlgEt.ShowDialog()


            Dim geoFile = dlgEt.GeoFileItem


            ' A cancelled dialog yields no item, so the remembered browse folder and the combo box
            ' stay unchanged.
            If geoFile Is Nothing Then
                Exit Sub
            End If

            'Save path
            Dim s As String = geoFile.FullFeatureName

            ' For a file geodatabase the geodatabase path itself is remembered, while for other
            ' sources it is the parent directory, so the next browse opens at that location.
            If geoFile.FileType = GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = geoFile.FullFileName
            Else
                Dim dirN = IO.Path.GetDirectoryName(geoFile.FullFileName)
                AppGlobals.Settings.inputDialogPath = dirN
            End If

            ' The layer is appended even if it is already listed, and then selected as the last
            ' entry; selecting it changes Text, which also triggers fillOutField through the
            ' TextChanged handler.
            Dim index = cmbLay.Items.Add(s)
            Dim count As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = count
            fillOutField()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Filter of input layers by geometry type
    ''' </summary>
    ''' <param name="item"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FilterGeoType(item As FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoType.Polygon Or item.GeoItem.GeoType = GeoType.Polyline Or item.GeoItem.GeoType = GeoType.Point Or item.GeoItem.GeoType = GeoType.Multipoint
    End Function
    ''' <summary>
    ''' Filter of output layers by file type
    ''' </summary>
    ''' <param name="item"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FilterFileType(item As FileItem) As Boolean
        Return item.GeoItem.FileType = GeoFileType.FileGDB Or item.GeoItem.FileType = GeoFileType.Shapefile
    End Function
    ''' <summary>
    ''' Click on OK 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        Dim runApp As New CYVOVOOutRun(True, StringTable.Lookup(23134))
        Dim pInp As String = cmbLay.Text
        Dim pOut As String = txtResult.Text
        ' A non-numeric tolerance falls back to 0, although fillOutField keeps the finish button
        ' disabled unless the tolerance is numeric and positive.
        Dim pTolerance As Double = 0
        If IsNumeric(Trim(txtTolerance.Text)) Then
            ' With Option Strict Off the trimmed text converts implicitly to Double, for example
            ' "2.5" becomes 2.5.
            pTolerance = Trim(txtTolerance.Text)
        End If
        Dim res As Integer = runApp.CreateConcaveHull(pInp, pOut, pTolerance)
        ' Only a zero return code counts as success; any other value clears ResultPath so no stale
        ' output is kept.
        If res = 0 Then
            'New output layer
            ResultStore.SaveResultPath(pOut)
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Task has been completed successfully!"
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Errors occurred while the program was running. See VelriVan.log file."
        End If

        ' A manual start position is needed for Left and Top to take effect, which places the
        ' result dialog exactly over the wizard, owned by the wizard's own owner.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        ' The wizard is closed and disposed only after the modal result dialog returns.
        Me.Close()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Click on Close button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Layer selection event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub
    ''' <summary>
    ''' Layer index changed event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmbLay_DropDownChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        ' This handler is wired to TextChanged, so both typing a path and picking a list entry
        ' revalidate the form.
        fillOutField()
    End Sub
    ''' <summary>
    ''' Output path changed event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtOutPath_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        fillOutField()
    End Sub
    ''' <summary>
    ''' Click on select output layer button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdOutPath_Click(sender As Object, e As EventArgs) Handles cmdResult.Click

        Try

            ' An output layer can only be chosen once an input layer is set.
            If cmbLay.Text = String.Empty Then

                Dim res = MsgBox("Input layer not defined", MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
                Exit Sub
            End If

            Dim dlgEt As New ValbeLix

            Dim inDir As String = AppGlobals.Settings.outputDialogPath
            dlgEt.SetPath(inDir)

            dlgEt.Filter = AddressOf FilterFileType


            ' Save returns Nothing when cancelled, which leads below to an empty output path.
            Dim geoFile = dlgEt.Save()

            Dim newLayer As String

            If Not geoFile Is Nothing Then

                If geoFile.FileType = GeoFileType.FileGDB Then
                    ' A geodatabase output is addressed as the geodatabase path plus the layer
                    ' name, while a shapefile output is the file path alone.
                    newLayer = geoFile.FullFileName & "\" & geoFile.LayerName
                    AppGlobals.Settings.outputDialogPath = geoFile.FullFileName
                Else
                    newLayer = geoFile.FullFileName
                    Dim dirN = IO.Path.GetDirectoryName(geoFile.FullFileName)
                    AppGlobals.Settings.outputDialogPath = dirN
                End If

                Dim fileName As String = newLayer
                ' If the chosen path already exists but is not a readable GIS layer, it is
                ' rejected by emptying newLayer; a path that does not exist yet passes through as
                ' a new output.
                If PathValidator.IsValidPath(fileName, StringTable.Lookup(1586)) Then
                    Dim isGeoLay As Boolean = LayerService.IsLayerFileValid(newLayer)
                    If Not isGeoLay Then

                        Dim res = MsgBox("Ther is a non GIS file with the name" + vbCrLf + newLayer)
                        newLayer = String.Empty
                    End If
                End If

            Else
                newLayer = String.Empty
            End If

            ' Even an empty layer string goes through BuildResultPath; setting txtResult.Text also
            ' fires its TextChanged handler.
            Dim name As String = LayerService.BuildResultPath(newLayer)

            txtResult.Text = name
            fillOutField()

        Catch ex As Exception
            ' On any error the output path is cleared, so the finish button is disabled again.
            Dim res = MsgBox(ex.Message)
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub txtTolerance_TextChanged_1(sender As Object, e As EventArgs)
        fillOutField()
    End Sub
#End Region

    '-------------------------------------------------------------------------------
    '--- Controls funcs
    '----------------------------------------------

#Region "Controls funcs"

    ''' <summary>
    ''' Checks run in a fixed order: input non-blank, input exists, output non-blank, tolerance
    ''' numeric and above zero. The first failing check sets the message, disables finish and stops.
    ''' The units label is refreshed as soon as the input layer is valid, even when a later check
    ''' fails.
    ''' </summary>
    Private Sub fillOutField()

        Dim pInLay As String = cmbLay.Text

        If Trim(pInLay).Length = 0 Then
            labMessage.Text = "Input layer undefined."
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim layExists As Boolean = PathValidator.IsValidPath(pInLay, StringTable.Lookup(1586))

        If Not layExists Then
            labMessage.Text = "Input layer does not exist."
            cmdFinish.Enabled = False
            Exit Sub
        End If
        'Refresh the units of the input layer
        lblUnits1.Text = LayerService.GetLayerSrefLinearUnits(pInLay)

        Dim pOutLay As String = txtResult.Text
        If Trim(pOutLay).Length = 0 Then
            labMessage.Text = "Output layer undefined."
            cmdFinish.Enabled = False
            Exit Sub
        End If

        If IsNumeric(Trim(txtTolerance.Text)) Then
            ' The string is compared with zero as a number under Option Strict Off, so "0.5"
            ' passes while "0" and "-3" are rejected; blank text already fails IsNumeric.
            If Trim(txtTolerance.Text) <= 0 Then
                labMessage.Text = "Point tolerance must be and positive"
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            labMessage.Text = "Point tolerance must be and positive"
            cmdFinish.Enabled = False
            Exit Sub
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub
    ''' <summary>
    ''' Clik on clear selection button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmclearSelect_Click(sender As Object, e As EventArgs)

    End Sub
    Private Sub tabWiz_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs)
        fillOutField()
    End Sub

    ''' <summary>
    ''' Fill list layers box
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub fillComboBoxes()

        ' LoadLayers returns a Visual Basic Collection, which is indexed from 1, hence the loop
        ' runs from 1 to Count.
        Dim inLayList As New Collection
        Try
            inLayList = LayerService.LoadLayers(geoList)
            If Not inLayList Is Nothing Then
                If inLayList.Count > 0 Then
                    Dim count = inLayList.Count
                    For i = 1 To count
                        Me.cmbLay.Items.Add(inLayList(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub txtTolerance_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim ctrl As TextBox = DirectCast(sender, TextBox)
        Dim chr As Char = e.KeyChar
        ' When FilterKeyChar returns True the key press is marked handled and the character never
        ' reaches the text box.
        e.Handled = NativeMethods.FilterKeyChar(ctrl, chr, False)
    End Sub
    Private Sub txtTolerance_TextChanged(sender As Object, e As EventArgs) Handles txtTolerance.TextChanged
        ' Each tolerance edit revalidates the whole form so the finish button tracks the current
        ' value.
        fillOutField()
    End Sub

#End Region

End Class
