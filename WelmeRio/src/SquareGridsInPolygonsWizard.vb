' Collects a polygon layer, an output location, a cell size and an orientation for a square-grid
' fill, and keeps Finish disabled until doEnab finds every required input present. The layer combo
' is seeded from LayerService at construction or extended through the input picker, and each
' non-empty change to its text refills the size and angle field lists through fillAngleList before
' doEnab runs again. The output picker checks the chosen target and writes a result path into
' txtResult, whose change also triggers doEnab. Finish turns the controls into arguments for
' SquareGridsInPolygons on CYVOVOOutRun, reports the outcome in the shared result dialog and then
' closes this form.
Option Explicit On
Option Infer Off

Imports AlneRix
Imports GeoCore
Imports App

''' <summary>
''' Wizard that collects an input polygon layer, an output path, a cell size and an orientation
''' angle, then runs the square-grid fill through CYVOVOOutRun and shows the outcome in the shared
''' result dialog.
''' </summary>
Public Class SquareGridsInPolygonsWizard

    ''' <summary>
    ''' Built once per instance from the workspace directory plus a looked-up suffix; the
    ''' constructor wraps it between two more looked-up strings to form the address the help browser
    ''' opens.
    ''' </summary>
    Dim helpPath As String = AppContext.Workspace.Info.DirectoryPath + StringTable.Lookup(44614)
    ''' <summary>
    ''' Geometry types handed to LayerService.LoadLayers; the constructor puts only Polygon in it.
    ''' </summary>
    Dim inpGeoTypes As List(Of GeoType)
    Public Sub New()

        'Add any initialization after InitializeComponent() call
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim str_ As String
        str_ = StringTable.Lookup(26263) & helpPath & StringTable.Lookup(106610)
        helpBrowser.Navigate(str_)

        ' Must be filled before fillLayerCombo runs below, because that call reads this list.
        inpGeoTypes = New List(Of GeoType)
        inpGeoTypes.Add(GeoType.Polygon)

        labMessage.Text = ""
        ' Four orientation modes; cmbAngleFrom_SelectedIndexChanged, doEnab and cmdFinish_Click
        ' compare the combo text against these same lookups to decide which angle control is
        ' shown, checked and passed on.
        cmbAngleFrom.Items.Add(StringTable.Lookup(68701))
        cmbAngleFrom.Items.Add(StringTable.Lookup(106099))
        cmbAngleFrom.Items.Add(StringTable.Lookup(106141))
        cmbAngleFrom.Items.Add(StringTable.Lookup(106118))
        cmbAngleFrom.Text = StringTable.Lookup(68701)

        fillLayerCombo()

    End Sub

    ''' <summary>
    ''' Lets the user pick a polygon layer that is not in the preloaded list, then appends its full
    ''' feature name to cmbLay and selects it.
    ''' </summary>
    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click

        Try

            Dim layername As String
            Dim geoFileItem_ As GeoFileItem

            Dim fileDlg As New GeoCore.Tools.ValbeLix()
            Dim pth As String = AppGlobals.Settings.inputDialogPath
            fileDlg.SetPath(pth)
            fileDlg.Filter = AddressOf FilterGeo4

            fileDlg.ShowDialog()

            geoFileItem_ = fileDlg.GeoFileItem
            ' A cancelled dialog yields Nothing and leaves both the combo and the remembered
            ' dialog path unchanged.
            If geoFileItem_ Is Nothing Then
                Return
            Else
                layername = geoFileItem_.FullFeatureName
            End If

            ' A file geodatabase is remembered by its full name, while other types keep only the
            ' parent directory; for example, a layer at C:\data\parcels.shp stores C:\data.
            If geoFileItem_.FileType = GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = geoFileItem_.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(geoFileItem_.FullFileName)
            End If

            ' There is no duplicate check, so picking the same layer twice adds a second entry.
            cmbLay.Items.Add(layername)

            Dim N As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = N

            doEnab()

        Catch ex As Exception

            MsgBox(ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Filter for the input picker: only items whose geometry is Polygon are listed.
    ''' </summary>
    Private Function FilterGeo4(pt As GeoCore.Tools.FileItem) As Boolean

        Return pt.GeoItem.GeoType = GeoType.Polygon

    End Function
    ''' <summary>
    ''' Filter for the output picker: only file-geodatabase and shapefile targets are accepted.
    ''' </summary>
    Private Function FilterShape(pt As GeoCore.Tools.FileItem) As Boolean

        Return pt.GeoItem.FileType = GeoFileType.FileGDB Or pt.GeoItem.FileType = GeoFileType.Shapefile

    End Function

    ''' <summary>
    ''' Asks for an output target and places the path built by BuildResultPath into txtResult; an
    ''' input layer must be chosen first. A cancelled dialog, or a target that passes IsValidPath
    ''' but fails IsLayerFileValid, leaves layername empty. When IsValidPath fails, the name is kept
    ''' as built and IsLayerFileValid is not consulted.
    ''' </summary>
    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click

        Try

            If cmbLay.Text = String.Empty Then
                Dim mBR As MsgBoxResult
                mBR = MsgBox(StringTable.Lookup(45380), vbOKOnly, "Cannot open Parameter file")
                Exit Sub
            End If

            Dim layername As String
            Dim result As Boolean
            Dim test As Boolean

            Dim fileDlg As New GeoCore.Tools.ValbeLix
            Dim pth As String = AppGlobals.Settings.outputDialogPath
            fileDlg.SetPath(pth)
            fileDlg.Filter = AddressOf FilterShape
            Dim gFItem As GeoFileItem

            gFItem = fileDlg.Save()
            If Not gFItem Is Nothing Then

                If gFItem.FileType = GeoFileType.FileGDB Then
                    ' A geodatabase output is addressed as the database path joined to the layer
                    ' name by a looked-up separator, while other outputs use the file path alone.
                    layername = gFItem.FullFileName + StringTable.Lookup(5310) + gFItem.LayerName
                    AppGlobals.Settings.outputDialogPath = gFItem.FullFileName
                Else
                    layername = gFItem.FullFileName
                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(gFItem.FullFileName)
                End If

                test = PathValidator.IsValidPath(layername, StringTable.Lookup(1586))

                If test = True Then
                    result = LayerService.IsLayerFileValid(layername)
                    If result = False Then
                        MsgBox(StringTable.Lookup(45431) + layername)
                        layername = String.Empty
                    End If
                End If
            Else
                layername = String.Empty
            End If

            ' Every branch reaches this point, including the empty-name cases. Setting txtResult
            ' fires txtResult_TextChanged and so doEnab.
            Dim str_res As String = LayerService.BuildResultPath(layername)

            txtResult.Text = str_res

            doEnab()


        Catch ex As Exception
            Dim mBR As MsgBoxResult
            mBR = MsgBox(ex.Message)
            ' Clearing the box re-runs doEnab, which then leaves Finish disabled whatever the
            ' layer state.
            txtResult.Text = ""
        End Try

    End Sub

    ''' <summary>
    ''' Reads the final inputs and runs the fill. The form is closed and disposed both after a
    ''' failed layer check and after a run, so it cannot be reused afterwards.
    ''' </summary>
    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click


        Dim EtWorkerS As New CYVOVOOutRun(True, "ESRI ENV")


        Dim LayerResult As String = cmbLay.Text
        Dim PrmFile As String = txtResult.Text
        Dim result As Integer
        Dim ErrS As String = ""

        ' InputValidator checks the layer once more. On failure its message appears in the shared
        ' result dialog, placed at this form's top-left corner, and the run is skipped.
        If Not InputValidator.CheckLayerSelection(LayerResult, ErrS, "") Then
            AppContext.MainForms.ResultDialog.labRes.Text = ErrS
            AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            AppContext.MainForms.ResultDialog.Left = Me.Left
            AppContext.MainForms.ResultDialog.Top = Me.Top
            AppContext.MainForms.ResultDialog.Owner = Owner
            AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If

        Dim strAngleFrom As String = cmbAngleFrom.Text

        Dim stsize As String
        Dim numsize As Double
        ' The size comes either from a field chosen in cmbSize (numsize 0) or from the typed
        ' number (stsize empty), so exactly one of the two carries it. doEnab has already required
        ' the typed value to be numeric and above zero.
        If chkSize.Checked = True Then
            stsize = cmbSize.Text
            numsize = 0.0
        Else
            numsize = Convert.ToDouble(Trim(txtSize.Text))
            stsize = String.Empty
        End If

        ' DefineAngle
        Dim stangle As String
        Dim dangle As Double
        Dim typeangle As String

        ' Each mode sends its own lookup string as typeangle. Only the field mode passes a field
        ' name in stangle, and only the numeric mode passes a value in dangle, with non-numeric
        ' text falling back to 0. The mode not tested by name, and any unmatched text, ends in the
        ' last branch.
        If strAngleFrom = StringTable.Lookup(106099) Then
            typeangle = StringTable.Lookup(106099)
            stangle = cmbAngle.Text
            dangle = 0.0
        ElseIf strAngleFrom = StringTable.Lookup(68701) Then
            typeangle = StringTable.Lookup(68701)
            If IsNumeric(Trim(txtAngle.Text)) Then
                dangle = Convert.ToDouble(Trim(txtAngle.Text))
            Else
                dangle = 0.0
            End If
            stangle = String.Empty
        ElseIf strAngleFrom = StringTable.Lookup(106118) Then
            typeangle = StringTable.Lookup(106118)
            dangle = 0.0
            stangle = String.Empty
        Else
            typeangle = StringTable.Lookup(106141)
            dangle = 0.0
            stangle = String.Empty
        End If

        Dim nfeat As Boolean = chkInside.Checked

        result = EtWorkerS.SquareGridsInPolygons(LayerResult, PrmFile, typeangle, numsize, stsize, dangle, stangle, nfeat)
        ' A return of 0 counts as success and records PrmFile through ResultStore.SaveResultPath;
        ' any other value clears ResultStore.ResultPath.
        If result = 0 Then
            ResultStore.SaveResultPath(PrmFile)
            AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = ""
            AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If

        AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        AppContext.MainForms.ResultDialog.Left = Me.Left
        AppContext.MainForms.ResultDialog.Top = Me.Top
        AppContext.MainForms.ResultDialog.Owner = Owner
        AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click

        Me.Close()

    End Sub

#Region "Layers and results"
    Private Sub cmbLay_SelectedIndexChanged1(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' The field lists depend on the layer, so they are rebuilt before doEnab checks again; a field
    ''' chosen for the previous layer is dropped.
    ''' </summary>
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        ' fillAngleList Call Here
        fillAngleList()
        doEnab()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged

        doEnab()

    End Sub

    ''' <summary>
    ''' Checks inputs in a fixed order (layer, output path, size, then the field-mode angle) and
    ''' stops at the first failure, showing its message and disabling Finish. Only when every check
    ''' passes is the message cleared and Finish enabled. A valid layer also refreshes lblUnits with
    ''' its linear units.
    ''' </summary>
    Private Sub doEnab()
        Dim lay As String = cmbLay.Text

        If Strings.Trim(lay).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        Else
            If Not PathValidator.IsValidPath(lay, StringTable.Lookup(1586)) Then
                labMessage.Text = StringTable.Lookup(45737)
                cmdFinish.Enabled = False
                Exit Sub
            Else
                lblUnits.Text = LayerService.GetLayerSrefLinearUnits(lay)
            End If

        End If

        Dim str_res As String = txtResult.Text


        If Strings.Trim(str_res).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        Else
            If chkSize.Checked = True Then
                If Strings.Trim(cmbSize.Text).Length = 0 Then
                    labMessage.Text = StringTable.Lookup(106484)
                    cmdFinish.Enabled = False
                    Exit Sub
                End If
            Else
                If IsNumeric(Strings.Trim(txtSize.Text)) Then
                    Dim dval As Double = Convert.ToDouble(Strings.Trim(txtSize.Text))
                    ' Zero and negative sizes are rejected: 0 or -5 disables Finish, while 2.5
                    ' passes.
                    If dval <= 0 Then
                        labMessage.Text = StringTable.Lookup(106543)
                        cmdFinish.Enabled = False
                        Return
                    End If
                Else
                    labMessage.Text = StringTable.Lookup(106543)
                    cmdFinish.Enabled = False
                    Return
                End If
            End If

            ' Only the field mode needs an angle entry here; the numeric mode accepts any text
            ' because cmdFinish_Click falls back to 0.
            If cmbAngleFrom.Text = StringTable.Lookup(106099) Then
                If Strings.Trim(cmbAngle.Text).Length = 0 Then
                    labMessage.Text = StringTable.Lookup(77902)
                    cmdFinish.Enabled = False
                    Exit Sub
                End If
            End If

            labMessage.Text = ""
            cmdFinish.Enabled = True
            Exit Sub
        End If

    End Sub

    Private Sub cmbSize_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSize.SelectedIndexChanged

    End Sub

    Private Sub cmbAngle_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAngle.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Handles both text and selection changes, so choosing a listed field and typing one both
    ''' re-run doEnab.
    ''' </summary>
    Private Sub cmbSize_TextChanged(sender As Object, e As EventArgs) Handles cmbSize.TextChanged, cmbSize.SelectedIndexChanged
        doEnab()
    End Sub

    Private Sub cmbAngle_TextChanged(sender As Object, e As EventArgs) Handles cmbAngle.TextChanged, cmbAngle.SelectedIndexChanged
        doEnab()
    End Sub

#End Region

#Region "FILLLISTS"

    ''' <summary>
    ''' Adds every layer LoadLayers returns for the types in inpGeoTypes; Collection is 1-based,
    ''' hence the loop from 1 to Count. A Nothing or empty result leaves the combo as it was, and
    ''' errors are only shown in a message box.
    ''' </summary>
    Private Sub fillLayerCombo()

        Dim columnList As Collection = New Collection

        Try
            columnList = LayerService.LoadLayers(inpGeoTypes)
            If Not columnList Is Nothing Then
                If columnList.Count > 0 Then
                    For i As Integer = 1 To columnList.Count
                        cmbLay.Items.Add(columnList(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region

#Region "UpdateLists"
    ''' <summary>
    ''' Loads the same field names from FieldService, using a looked-up field filter, into both
    ''' cmbSize and cmbAngle for the current layer. An empty layer name returns early and leaves
    ''' both lists untouched; otherwise both are cleared first, so a layer without matching fields
    ''' ends with empty lists.
    ''' </summary>
    Private Sub fillAngleList()
        Dim strLayerName As String = cmbLay.Text


        Dim listItems As List(Of String)

        If strLayerName.Length = 0 Then
            Exit Sub
        Else
            ' Do nothing
        End If

        cmbSize.Items.Clear()
        cmbAngle.Items.Clear()

        cmbSize.Text = ""
        cmbAngle.Text = ""

        listItems = FieldService.GetFieldNamesList(strLayerName, StringTable.Lookup(8183), False)

        If Not listItems Is Nothing Then
            For Each s As String In listItems
                cmbSize.Items.Add(s)
                cmbAngle.Items.Add(s)
            Next
        End If
    End Sub

#End Region

#Region "XYZ"

    ''' <summary>
    ''' Switches between typing a size and choosing a size field. The hidden control keeps its
    ''' value, but doEnab and cmdFinish_Click read only the one chkSize selects.
    ''' </summary>
    Private Sub chkSize_CheckedChanged(sender As Object, e As EventArgs) Handles chkSize.CheckedChanged


        If chkSize.Checked = True Then
            txtSize.Visible = False
            cmbSize.Visible = True
        Else
            txtSize.Visible = True
            cmbSize.Visible = False
        End If
        doEnab()
    End Sub

    Private Sub txtAngle_KeyPress(sender As Object, e As KeyPressEventArgs)

        Dim tb_ As TextBox = DirectCast(sender, TextBox)
        Dim str As Char = e.KeyChar
        e.Handled = NativeMethods.FilterKeyChar(tb_, str, False)

    End Sub

    Private Sub txtAngle_TextChanged(sender As Object, e As EventArgs)
        doEnab()
    End Sub

    ''' <summary>
    ''' Handles key presses for both the size and the angle boxes; FilterKeyChar decides through
    ''' e.Handled whether a key is suppressed.
    ''' </summary>
    Private Sub txtSize_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSize.KeyPress, txtAngle.KeyPress

        Dim tb_ As TextBox = DirectCast(sender, TextBox)
        Dim str As Char = e.KeyChar
        e.Handled = NativeMethods.FilterKeyChar(tb_, str, False)


    End Sub


    Private Sub txtSize_TextChanged(sender As Object, e As EventArgs) Handles txtSize.TextChanged, txtAngle.TextChanged
        doEnab()
    End Sub

    ''' <summary>
    ''' Shows the text box for the numeric mode, the field combo for the field mode and neither for
    ''' the other two, then checks again because doEnab's angle rule depends on this choice.
    ''' </summary>
    Private Sub cmbAngleFrom_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAngleFrom.SelectedIndexChanged

        If cmbAngleFrom.Text = StringTable.Lookup(68701) Then
            txtAngle.Visible = True
            cmbAngle.Visible = False
        ElseIf cmbAngleFrom.Text = StringTable.Lookup(106099) Then
            txtAngle.Visible = False
            cmbAngle.Visible = True
        Else
            txtAngle.Visible = False
            cmbAngle.Visible = False
        End If
        doEnab()

    End Sub
#End Region

End Class
