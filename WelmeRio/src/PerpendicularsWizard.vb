' A Windows Forms wizard that collects a polyline source layer, a polygon reference layer, an
' output path and a positive tolerance, then runs PerpendicularsToPolylines on a CYVOVOOutRun
' object and reports the outcome in the shared result dialog. The constructor fills both combos
' from the layer service by geometry type, and the browse buttons append a picked layer and select
' it. Text changes on the source combo, reference combo, result box and tolerance box all run
' VerifyDialogs, which is the only code here that sets cmdFinish.Enabled. The browse handlers
' write the last location back into shared settings, so the next dialog opens there.
Imports GeoCore
Imports GeoCore.Tools
Imports AlneRix
Imports System.IO

Public Class PerpendicularsWizard

#Region " Declarations "
    ''' <summary>
    ''' Built once, when the form is created, by appending the relative help path to the workspace
    ''' directory path exactly as it is.
    ''' </summary>
    Private  _HelpFile As String = App.AppContext.Workspace.Info.DirectoryPath & "Help\GeoWizards.htm"
    ''' <summary>
    ''' Geometry types passed to LoadLayers for the source combo; the constructor puts only Polyline
    ''' in it.
    ''' </summary>
    Dim lstLayersOutput As List(Of GeoType)
    ''' <summary>
    ''' Geometry types passed to LoadLayers for the reference combo; the constructor puts only
    ''' Polygon in it.
    ''' </summary>
    Dim lstLayersReference As List(Of GeoType)
#End Region

#Region " Public Functions and Procedures "

    Public Sub New()
        InitializeComponent()

        ' Turns the local help path into a file URI with a section anchor, so the embedded browser
        ' opens at the wizard's own section.
        Dim href As String = "file:///" & _HelpFile & "#_Toc450649085"
        Me.helpBrowser.Navigate(href)

        ' Both type lists must exist before LoadOutputLayers and LoadReferenceLayers run, because
        ' those methods pass them to LoadLayers.
        lstLayersOutput = New List(Of GeoType)
        lstLayersOutput.Add(GeoCore.GeoType.Polyline)

        lstLayersReference = New List(Of GeoType)
        lstLayersReference.Add(GeoCore.GeoType.Polygon)

        labMessage.Text = ""

        LoadOutputLayers()
        LoadReferenceLayers()

    End Sub

#End Region

#Region " Private Functions and Procedures "

    Private Sub LoadOutputLayers()
        Dim cLayers As Collection = New Collection
        Try
            ' Items are appended after anything already in cmbLay.
            cLayers = App.LayerService.LoadLayers(lstLayersOutput)
            If cLayers IsNot Nothing AndAlso cLayers.Count > 0 Then
                Dim index As Integer
                Dim lCount As Integer = cLayers.Count
                ' VB Collection indexes start at 1. An empty or null result adds nothing, and any
                ' error is shown in a message box, leaving the combo as far as it got.
                For index = 1 To lCount
                    Me.cmbLay.Items.Add(cLayers(index))
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors LoadOutputLayers but fills cmbRefLay from the polygon list; the nested checks give
    ''' the same result on a null or empty collection, which is to add nothing.
    ''' </summary>
    Private Sub LoadReferenceLayers()
        Dim cLayers As Collection = New Collection

        Try
            cLayers = App.LayerService.LoadLayers(lstLayersReference)
            If cLayers IsNot Nothing Then

                If cLayers.Count > 0 Then
                    Dim index As Integer
                    Dim lCount As Integer = cLayers.Count

                    For index = 1 To lCount
                        Me.cmbRefLay.Items.Add(cLayers(index))
                    Next
                End If

            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim fDialog As ValbeLix = New ValbeLix
            Dim dialogPath As String = App.AppGlobals.Settings.inputDialogPath
            fDialog.SetPath(dialogPath)
            fDialog.Filter = AddressOf FilterByGeoType
            Dim res = fDialog.ShowDialog()

            ' The handler stops only when GeoFileItem is Nothing.
            Dim finfo As GeoFileItem = fDialog.GeoFileItem

            If finfo Is Nothing Then Exit Sub

            Dim layerName As String = finfo.FullFeatureName

            ' A FileGDB stores its full file name, and any other type stores its folder, so
            ' C:\data\roads.shp saves C:\data as the next starting path.
            If finfo.FileType = GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = finfo.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(finfo.FullFileName)
            End If

            ' The name is appended even if the combo already lists it, and the new last entry is
            ' then selected.
            Me.cmbLay.Items.Add(layerName)
            Dim index As Integer = Me.cmbLay.Items.Count - 1

            Me.cmbLay.SelectedIndex = index

            ' Called explicitly so the checks also run when the selection leaves the text
            ' unchanged and no TextChanged is raised.
            VerifyDialogs()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Picker filter for the source layer: it accepts only items whose geometry is Polyline.
    ''' </summary>
    Private Function FilterByGeoType(item As FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoType.Polyline
    End Function

    ''' <summary>
    ''' Picker filter for the output: it accepts an item only when its file type is FileGDB, and
    ''' geometry type is not looked at.
    ''' </summary>
    Private Function FilterByGeoTypePolyOrFile(item As FileItem) As Boolean
        Return (item.GeoItem.FileType = GeoFileType.FileGDB) Or (item.GeoItem.FileType = GeoFileType.FileGDB)
    End Function
    
    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            ' A source layer must be chosen first; otherwise a string-table message is shown and
            ' no save dialog opens.
            If Me.cmbLay.Text = String.Empty Then
                Dim result As MsgBoxResult = MsgBox(App.StringTable.Lookup(45380), , App.StringTable.Lookup(10131))
                Return
            End If

            Dim layerName As String
            Dim layType1 As Boolean

            Dim fDialog As ValbeLix = New ValbeLix
            Dim dialogPath As String = App.AppGlobals.Settings.outputDialogPath
            fDialog.SetPath(dialogPath)
            fDialog.Filter = AddressOf FilterByGeoTypePolyOrFile

            Dim finfo As GeoFileItem = fDialog.Save()

            If finfo IsNot Nothing Then
                ' A FileGDB output is named by its feature name and keeps its full file name as
                ' the next path; any other output is named by its file name and keeps its folder.
                If finfo.FileType = GeoCore.GeoFileType.FileGDB Then

                    layerName = finfo.FullFeatureName
                    App.AppGlobals.Settings.outputDialogPath = finfo.FullFileName
                Else

                    layerName = finfo.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(finfo.FullFileName)
                End If

                ' The layer file is checked only when the name passes IsValidPath. A name that
                ' fails that check keeps its value and goes on to BuildResultPath.
                layType1 = App.PathValidator.IsValidPath(layerName, App.StringTable.Lookup(1586))

                If layType1 Then
                    Dim result As Boolean = App.LayerService.IsLayerFileValid(layerName)

                    'Не существует
                    If Not result Then
                        Dim msg$ = App.StringTable.Lookup(45431) & layerName
                        MsgBox(msg, , )
                        layerName = String.Empty
                    End If
                End If
            Else
                layerName = String.Empty
            End If

            ' Runs for every outcome, including an empty layerName from a cancelled dialog or a
            ' failed file check. Writing txtResult raises TextChanged and revalidates.
            Dim lay2 As String = App.LayerService.BuildResultPath(layerName)
            Me.txtResult.Text = lay2

            VerifyDialogs()

        Catch ex As Exception
            MsgBox(ex.Message)
            Me.txtResult.Text = String.Empty
        End Try
        
    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click

        Dim outRun As AlneRix.CYVOVOOutRun = New CYVOVOOutRun(True, "Warning")

        Dim sourceLayer As String = Me.cmbLay.Text

        Dim centerLayer As String = Me.cmbRefLay.Text

        Dim outputLayer As String = Me.txtResult.Text

        Dim mess$ = ""

        ' If the selection check fails, mess holds the reason. The result dialog then shows it and
        ' the wizard closes, rather than returning to editing.
        If App.InputValidator.CheckLayerSelection(sourceLayer, mess, centerLayer) = False Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = mess
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            Dim s As Windows.Forms.DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Return
        End If
        ' Finish is enabled only after VerifyDialogs has found this text numeric and above zero.
        Dim tolerance = Convert.ToDouble(Me.txtTolerance.Text)

        ' The same checkbox also decides whose units VerifyDialogs displays: the source layer's
        ' when checked, the reference layer's otherwise.
        Dim perpendInt As Boolean = chkKeepSourceSref.Checked

        Dim res As Integer = outRun.PerpendicularsToPolylines(sourceLayer, centerLayer, outputLayer, tolerance, perpendInt)

        ' A return of 0 saves the output path to ResultStore; any other value clears
        ' ResultStore.ResultPath and shows a different message.
        If res = 0 Then
            App.ResultStore.SaveResultPath(outputLayer)
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
        End If

        ' The dialog's top-left corner is placed on the wizard's and it shares the wizard's owner;
        ' once the modal dialog returns, the wizard is closed and disposed.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        Dim scl As Windows.Forms.DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub
    
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        VerifyDialogs()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        VerifyDialogs()
    End Sub

    ''' <summary>
    ''' Runs its checks in a fixed order, and the first failure sets labMessage, disables Finish and
    ''' returns. The order is: source not blank, source path valid, result not blank, reference not
    ''' blank, reference path valid, then units refresh, then tolerance.
    ''' </summary>
    Private Sub VerifyDialogs()
        Dim lay1 As String = Me.cmbLay.Text

        If Trim(lay1).Length = 0 Then
            Me.labMessage.Text = App.StringTable.Lookup(45692)
            Me.cmdFinish.Enabled = False
            Return
        End If
        'Проверяем входной слой для сохранения.
        If App.PathValidator.IsValidPath(lay1, App.StringTable.Lookup(1586)) = False Then
            Me.labMessage.Text = App.StringTable.Lookup(45737)
            Me.cmdFinish.Enabled = False
            Return
        End If

        Dim lay4 As String = Me.txtResult.Text

        If Trim(lay4).Length = 0 Then
            Me.labMessage.Text = App.StringTable.Lookup(45796)
            Me.cmdFinish.Enabled = False
            Return
        End If

        Dim lay3 As String = Me.cmbRefLay.Text
        If Trim(Me.cmbRefLay.Text).Length = 0 Then
            Me.labMessage.Text = App.StringTable.Lookup(51033)
            Me.cmdFinish.Enabled = False
            Return
        End If
        'Проверяем входной слой для сохранения.
        If App.PathValidator.IsValidPath(lay3, App.StringTable.Lookup(1586)) = False Then
            Me.labMessage.Text = App.StringTable.Lookup(51092)
            Me.cmdFinish.Enabled = False
            Return
        End If

        ' The units label is refreshed only once both layers pass, so a later tolerance failure
        ' still leaves the updated units on screen.
        If chkKeepSourceSref.Checked Then
            Me.lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(lay1)
        Else
            Me.lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(lay3)
        End If

        'Проверка длины отрезка
        If IsNumeric(Trim(Me.txtTolerance.Text)) Then
            Dim l As Double = Convert.ToDouble(Trim(Me.txtTolerance.Text))
            If l <= 0 Then
                Me.labMessage.Text = App.StringTable.Lookup(47655)
                Me.cmdFinish.Enabled = False
                Return
            End If
        Else
            Me.labMessage.Text = App.StringTable.Lookup(47655)
            Me.cmdFinish.Enabled = False
            Return
        End If

        Me.labMessage.Text = ""
        Me.cmdFinish.Enabled = True

    End Sub

    Private Sub txtTolerance_TextChanged(sender As Object, e As EventArgs) Handles txtTolerance.TextChanged
        VerifyDialogs()
    End Sub

    ''' <summary>
    ''' Works like cmdInputLayer_Click, but with the polygon filter and cmbRefLay. It shares
    ''' inputDialogPath with the source browse, so choosing a reference layer changes where the
    ''' source dialog opens next.
    ''' </summary>
    Private Sub cmdRefLayer_Click(sender As Object, e As EventArgs) Handles cmdRefLayer.Click
        Try
            Dim fDialog As ValbeLix = New ValbeLix
            Dim dialogPath As String = App.AppGlobals.Settings.inputDialogPath
            fDialog.SetPath(dialogPath)
            fDialog.Filter = AddressOf FilterByGeoTypeMulti_G
            Dim res = fDialog.ShowDialog()

            Dim finfo As GeoFileItem = fDialog.GeoFileItem

            If finfo Is Nothing Then Exit Sub

            Dim layerName As String = finfo.FullFeatureName

            If finfo.FileType = GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = finfo.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(finfo.FullFileName)
            End If

            Me.cmbRefLay.Items.Add(layerName)
            Dim index As Integer = Me.cmbRefLay.Items.Count - 1
            Me.cmbRefLay.SelectedIndex = index
            VerifyDialogs()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Picker filter for the reference layer: it accepts only items whose geometry is Polygon.
    ''' </summary>
    Private Function FilterByGeoTypeMulti_G(item As FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoType.Polygon
    End Function

    Private Sub cmbRefLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRefLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Reference changes revalidate, just as source, result and tolerance changes do.
    ''' </summary>
    Private Sub cmbRefLay_TextChanged(sender As Object, e As EventArgs) Handles cmbRefLay.TextChanged
        VerifyDialogs()
    End Sub

    Private Sub txtTolerance_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim txtBox As TextBox = CType(sender, TextBox)
        Dim arrowsAllowed As Boolean = False
        Dim ch As Char = e.KeyChar
        ' Setting e.Handled to True keeps the character out of the box, so every key for which
        ' FilterKeyChar returns True is dropped.
        e.Handled = App.NativeMethods.FilterKeyChar(txtBox, ch, arrowsAllowed)
    End Sub

    ''' <summary>
    ''' Only refreshes lblUnits and does not call VerifyDialogs, so the state of Finish is
    ''' untouched. It returns silently if either layer is blank or fails IsValidPath.
    ''' </summary>
    Private Sub chkKeepSourceSref_CheckedChanged(sender As Object, e As EventArgs) Handles chkKeepSourceSref.CheckedChanged
        Try
            If Trim(Me.cmbLay.Text).Length = 0 Or
              Trim(Me.cmbRefLay.Text).Length = 0 Then
                Return
            End If

            Dim lay1 As String = Me.cmbLay.Text
            Dim lay3 As String = Me.cmbRefLay.Text

            'Проверяем входной слой для сохранения.
            If App.PathValidator.IsValidPath(lay1, App.StringTable.Lookup(1586)) = False Then
                Return
            End If

            'Проверяем входной слой для сохранения.
            If App.PathValidator.IsValidPath(lay3, App.StringTable.Lookup(1586)) = False Then
                Return
            End If

            ' A checked box shows the source layer's linear units, and an unchecked one shows the
            ' reference layer's, matching VerifyDialogs.
            If chkKeepSourceSref.Checked Then
                Dim unit1 = App.LayerService.GetLayerSrefLinearUnits(lay1)
                Me.lblUnits.Text = unit1
            Else
                Dim unit2 = App.LayerService.GetLayerSrefLinearUnits(lay3)
                Me.lblUnits.Text = unit2
            End If

        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
