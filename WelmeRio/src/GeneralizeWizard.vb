' A wizard form that simplifies the polylines of one input layer into a result layer, using a
' positive tolerance given in the input layer's linear units. The constructor fills the input
' combo with polyline layers, and two browse buttons add an input layer or build the result path.
' Every change to the input, result or tolerance text reruns checkRun, the only place that enables
' Finish. Finish calls GeneralizePolylines, records the result path on success, and shows the
' shared result dialog before closing. The browse folders are kept in AppGlobals.Settings, so they
' carry over between runs of the dialogs.
Imports System.IO
Imports GeoCore.Tools
Imports GeoCore
Imports App

Public Class GeneralizeWizard
    ''' <summary>
    ''' Built when the field is initialised, before the constructor runs, which then navigates the
    ''' help browser to it.
    ''' </summary>
    Private helpPath As String = App.AppContext.Workspace.Info.DirectoryPath + ("/Doc/Default.htm")
    ''' <summary>
    ''' Passed to LoadLayers; only Polyline is added, so the combo is pre-filled with polyline
    ''' layers only.
    ''' </summary>
    Private gtList As List(Of GeoType)
    Public Sub New()

        ' Этот вызов является обязательным для Windows Forms конструктора.
        InitializeComponent()

        helpBrowser.Navigate(helpPath)


        gtList = New List(Of GeoType)
        gtList.Add(GeoType.Polyline)

        labMessage.Text = ""
        setInputLayerBoxItems()

    End Sub


    ''' <summary>
    ''' Cancelling the dialog leaves geoIt as Nothing and keeps the current selection. A chosen
    ''' layer is appended even if the combo already lists it, so duplicates can appear.
    ''' </summary>
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim ftDialog_new As New ValbeLix
            Dim ldir As String = AppGlobals.Settings.inputDialogPath
            ftDialog_new.SetPath(ldir)

            ftDialog_new.Filter = AddressOf PolylineFilter
            ftDialog_new.ShowDialog()
            Dim geoIt As GeoFileItem = ftDialog_new.GeoFileItem
            If geoIt Is Nothing Then
                Exit Sub
            End If


            Dim layName As String

            layName = geoIt.FullFeatureName


            ' For a GeoPackage the remembered location is the package file itself, because its
            ' layers live inside it. Otherwise it is the containing folder, e.g. C:\data\roads.shp
            ' gives C:\data.
            If geoIt.FileType = GeoFileType.GeoPackage Then
                AppGlobals.Settings.inputDialogPath = geoIt.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(geoIt.FullFileName)
            End If

            cmbLay.Items.Add(layName)
            Dim p As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = p

            ' Selecting the new item normally fires TextChanged already; this call re-checks even
            ' when the text did not change.
            checkRun()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    Private Function PolylineFilter(ByVal It As FileItem) As Boolean
        Return It.GeoItem.GeoType = GeoType.Polyline
    End Function

    Private Function PolygonFilter(ByVal It As FileItem) As Boolean
        Return It.GeoItem.FileType = GeoFileType.GeoPackage Or It.GeoItem.FileType = GeoFileType.Shapefile
    End Function

    ''' <summary>
    ''' The result path is only built once an input layer is chosen.
    ''' </summary>
    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            If cmbLay.Text = String.Empty Then
                MsgBox(StringTable.Lookup(45380), MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
                Return
            End If

            Dim newLayer As String
            Dim ftDialog_new As New ValbeLix
            Dim ldir As String = AppGlobals.Settings.outputDialogPath

            ftDialog_new.SetPath(ldir)
            ftDialog_new.Filter = AddressOf PolygonFilter

            ' Save returns Nothing on cancel, which leads to BuildResultPath being called with an
            ' empty string.
            Dim geoIt As GeoFileItem = ftDialog_new.Save()


            If geoIt IsNot Nothing Then
                If geoIt.FileType = GeoFileType.GeoPackage Then
                    ' A GeoPackage result is named as the package file, then a separator from the
                    ' string table, then the layer name.
                    newLayer = geoIt.FullFileName & StringTable.Lookup(5310) & geoIt.LayerName
                    AppGlobals.Settings.outputDialogPath = geoIt.FullFileName
                Else
                    newLayer = geoIt.FullFileName
                    AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(geoIt.FullFileName)
                End If

                ' The existing-layer check runs only for a path that passes validation. On failure
                ' the message is shown and the result is blanked.
                If PathValidator.IsValidPath(newLayer, StringTable.Lookup(1586)) Then
                    Dim ret As Boolean = LayerService.IsLayerFileValid(newLayer)
                    If ret = False Then
                        MsgBox($"Failed to delete existing layer {newLayer}")
                        newLayer = String.Empty
                    End If
                End If

            Else
                newLayer = String.Empty
            End If

            Dim newName As String = LayerService.BuildResultPath(newLayer)
            ' Setting the text raises TextChanged, so checkRun runs twice here.
            txtResult.Text = newName
            checkRun()

        Catch ex As Exception
            MsgBox(ex.Message)
            ' Blanking the result makes checkRun disable Finish.
            txtResult.Text = String.Empty
        End Try

    End Sub

    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        Dim outRun As New AlneRix.CYVOVOOutRun(True, StringTable.Lookup(23134))
        Dim inLayer As String = cmbLay.Text
        Dim outLayer As String = txtResult.Text
        Dim tol As Double = Convert.ToDouble(txtTolerance.Text)
        Dim retval As Integer = outRun.GeneralizePolylines(inLayer, outLayer, tol)
        ' A return value of 0 means success. Any other value clears the stored result path.
        If retval = 0 Then
            ResultStore.SaveResultPath(outLayer)
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Generalization has finished"
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If
        ' The result dialog opens modally at the wizard's top-left corner with the same owner. The
        ' wizard closes and is disposed only after that dialog is dismissed.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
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
        checkRun()
    End Sub



    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        checkRun()
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: input not blank, input path valid, result not blank, tolerance
    ''' numeric and above zero. The first failure sets the message, disables Finish and returns. For
    ''' example, "0" passes IsNumeric but fails tol &lt;= 0.
    ''' </summary>
    Private Sub checkRun()

        Dim inLayer As String = cmbLay.Text


        If Trim(inLayer).Length = 0 Then
            labMessage.Text = "Select input layer"
            cmdFinish.Enabled = False
            Return
        Else
            If Not PathValidator.IsValidPath(inLayer, StringTable.Lookup(1586)) Then
                labMessage.Text = StringTable.Lookup(45737)
                cmdFinish.Enabled = False
                Return

            End If
        End If

        Dim outLayer As String = txtResult.Text
        If Trim(outLayer).Length = 0 Then
            labMessage.Text = "Select result layer"
            cmdFinish.Enabled = False
            Return
        End If
        ' Units are refreshed only after both layer checks pass, so the label can lag behind an
        ' input that fails them.
        lblUnits.Text = LayerService.GetLayerSrefLinearUnits(inLayer)
        Dim tmp As String = Trim(txtTolerance.Text)
        If Not IsNumeric(tmp) Then
            labMessage.Text = "Input positive value for tolerance"
            cmdFinish.Enabled = False
            Return
        Else
            Dim tol As Double = Convert.ToDouble(tmp)
            If tol <= 0 Then
                labMessage.Text = "Input positive value for tolerance"
                cmdFinish.Enabled = False
                Return
            End If

        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

    ''' <summary>
    ''' The Collection created here is replaced by LoadLayers. It is 1-based, hence the loop from 1
    ''' to Count.
    ''' </summary>
    Private Sub setInputLayerBoxItems()
        Dim ll As New Microsoft.VisualBasic.Collection
        Try

            ll = LayerService.LoadLayers(gtList)

            ' Errors are shown in a message box; the dialog still opens, perhaps with an empty list.
            If ll Is Nothing Then Exit Sub

            If ll.Count > 0 Then
                Dim count As Integer = ll.Count
                For i As Integer = 1 To count
                    cmbLay.Items.Add(ll(i))
                Next
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub txtTolerance_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim tb As TextBox = CType(sender, TextBox)
        Dim key As Char = e.KeyChar
        ' When FilterKeyChar returns True, e.Handled suppresses the typed character.
        e.Handled = NativeMethods.FilterKeyChar(tb, key, False)
    End Sub

    Private Sub txtTolerance_TextChanged(sender As Object, e As EventArgs) Handles txtTolerance.TextChanged
        checkRun()
    End Sub
End Class
