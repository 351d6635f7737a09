Option Explicit On

Imports WelmeRio
Imports System.Windows.Forms
Imports System.IO

Namespace Global.App
Partial Friend Class MainForm

    'performed prior load
    Public Sub New()
        MyBase.New()
        InitializeComponent()

        'Show app
        LookupStrings.LoadCaptions()
        ' Processes queued window messages before the longer setup below runs.
        Application.DoEvents()

        'Position app
        PositionApp()

        'Load parameters
        LoadParameters()

        Try
            Dim fullPath As String = ""
            ' Element 0 holds the program path, so only the first argument after it is passed on,
            ' and any further ones are ignored.
            Dim sCommandLine() As String = System.Environment.GetCommandLineArgs
            If sCommandLine.Length > 1 Then
                ' With only Case Else, this branch is always taken whenever an argument exists.
                Select Case CInt(vbTextCompare)
                    Case Else
                        fullPath = sCommandLine(1)
                        'if data carries the path, prepare list for saving
                        Call ResultStore.LoadHostLayers(fullPath)
                End Select
            End If

            InitializeBands()

            'Set the direction of the arrow in expand button
            showHelp = AppGlobals.Settings.helpDisplay
            If showHelp Then
                btnExpand.Image = ButtonImages.arrows_close
                wizardToolTip.SetToolTip(btnExpand, StringTable.Lookup(44293))
            Else
                btnExpand.Image = ButtonImages.arrows_open
                wizardToolTip.SetToolTip(btnExpand, StringTable.Lookup(44274))
            End If

            'Tooltips
            wizardToolTip.SetToolTip(btnAbout, StringTable.Lookup(16119))
            wizardToolTip.SetToolTip(btnSettings, StringTable.Lookup(44649))
            wizardToolTip.SetToolTip(btnLog, StringTable.Lookup(44690))

            'Show/set license button
            If ProductConstants.IsDemo = True Then
                btnRequest1.Visible = False
                btnRegister1.Visible = False
            Else
                btnRequest1.Visible = True
                btnRegister1.Visible = True
                If ProductConstants.IsUnlocked = True Then
                    btnRequest1.Text = StringTable.Lookup(44723)
                    btnRegister1.Text = StringTable.Lookup(44738)

                    wizardToolTip.SetToolTip(btnRequest1, StringTable.Lookup(44753))
                    wizardToolTip.SetToolTip(btnRegister1, StringTable.Lookup(44804))
                Else
                    btnRequest1.Text = StringTable.Lookup(44835)
                    btnRegister1.Text = StringTable.Lookup(25932)

                    wizardToolTip.SetToolTip(btnRequest1, StringTable.Lookup(44858))
                    wizardToolTip.SetToolTip(btnRegister1, StringTable.Lookup(44899))
                End If
            End If

            'add wizards
            Call TextTables.BuildWizardRows()

            'create licenses for the wizards
            Call TextTables.ur()

            'Load last wizard, expand, collapse, expand dgv and select the active wizard
            Dim s As String = String.Empty
            Dim sLink As String = String.Empty

            'Get language
            languageCertified = InputValidator.sa()

            ' A saved index of zero or less keeps the defaults: index 1 and the looked-up
            ' category.
            If AppGlobals.Settings.activeIndex > 0 Then
                activeWizardIndex = AppGlobals.Settings.activeIndex
                If AppGlobals.Settings.activeCategory <> String.Empty Then activeWizardCategory = AppGlobals.Settings.activeCategory

                Call ExpandBand(activeWizardIndex)

                ' The value -1 means no row is selected. It is reset both before and after
                ' selecting the active wizard.
                selectedRow = -1
                Call SelectActiveWizard(activeWizardCategory)
                dgvWizards.Dock = DockStyle.Fill
                dgvWizards.BringToFront()
                dgvWizards.Refresh()
                ' Clears the grid's highlighted row after the active wizard has been selected.
                If dgvWizards.SelectedRows.Count > 0 Then
                    dgvWizards.SelectedRows(0).Selected = False
                End If
                dgvWizards.Refresh()

                selectedRow = -1
            End If

            'Retrieve and display generic help
            Dim s1 As String = StringTable.Lookup(26263) & webPagesPath & StringTable.Lookup(44932)
            helpBrowser.Navigate(s1)

            'Define main form geometry according to wizMax, etc.
            If AppGlobals.Settings.wizMax = True Then
                Me.WindowState = FormWindowState.Maximized
            Else
                Me.WindowState = FormWindowState.Normal

                Dim screenWidth As Integer = AppContext.lvl.Screen.Bounds.Width
                Dim screenHeight As Integer = AppContext.lvl.Screen.Bounds.Height
                ' The saved position falls back to 0 if any part of the window would be
                ' off-screen. For example, with a screen 1920 wide and a saved width of 300, a
                ' saved left of 1800 (over 1620) becomes 0.
                If AppGlobals.Settings.wizLeft < 0 Or AppGlobals.Settings.wizLeft > (screenWidth - AppGlobals.Settings.wizWidth) Then
                    Me.Left = 0
                Else
                    Me.Left = AppGlobals.Settings.wizLeft

                End If
                If AppGlobals.Settings.wizTop < 0 Or AppGlobals.Settings.wizTop > (screenHeight - AppGlobals.Settings.wizHeight) Then
                    Me.Top = 0
                Else
                    Me.Top = AppGlobals.Settings.wizTop
                End If
                Me.Height = AppGlobals.Settings.wizHeight
                If showHelp = True Then
                    Me.Width = AppGlobals.Settings.wizWidth
                Else
                    ' Setting the same minimum and maximum width fixes the collapsed window at 215
                    ' wide. Only the height, 450 to 1500, can vary.
                    Me.MaximumSize = New Size(215, 1500)
                    Me.MinimumSize = New Size(215, 450)
                    Me.Width = 215
                    btnExpand.Image = ButtonImages.arrows_open

                    ' This clears every tooltip set above, and only the expand button's tooltip is
                    ' set again.
                    wizardToolTip.RemoveAll()
                    wizardToolTip.SetToolTip(btnExpand, StringTable.Lookup(44274))
                End If
            End If

        Catch ex As Exception
            ' Any exception skips the remaining steps, and construction still completes.
            MsgBox(Err.Description)
        End Try
    End Sub

    'Control wind
    Protected Overrides Sub OnDeactivate(e As System.EventArgs)
        MyBase.OnDeactivate(e)
        ' When maximized, only wizMax is stored. The previous position, size, active wizard and
        ' help state are kept.
        If Me.WindowState = FormWindowState.Maximized Then
            AppGlobals.Settings.wizMax = True
        Else
            AppGlobals.Settings.wizLeft = Me.Left
            AppGlobals.Settings.wizTop = Me.Top
            AppGlobals.Settings.wizMax = False
            AppGlobals.Settings.wizWidth = Me.Width
            AppGlobals.Settings.wizHeight = Me.Height

            AppGlobals.Settings.activeIndex = activeWizardIndex
            AppGlobals.Settings.activeCategory = activeWizardCategory
            AppGlobals.Settings.helpDisplay = showHelp
        End If

        AppGlobals.Settings.Save()
    End Sub

    Private languageCertified As Boolean            'state of language certificate
    Private selectedRow As Integer = -1         'selected row
    ''' <summary>
    ''' Field initializers run after MyBase.New and before the rest of the constructor, so this path
    ''' is already set when the help page is built.
    ''' </summary>
    Private webPagesPath As String = AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)   'Location of the web pages for the manual and arrows

    Private wizardTable As New Dictionary(Of String, String)
    Private showHelp As Boolean
    Private activeWizardIndex As Integer = 1    'active wizard index: keep wizard highlighted
    Private activeWizardCategory As String = StringTable.Lookup(10046)   'active wizard category: keep wizard highlighted
    Dim imgBtn15 As Image = ButtonImages.btn15
    Dim imgBtn25 As Image = ButtonImages.btn25
    Dim imgBtnGrey As Image = ButtonImages.btnGrey

    Dim wizardToolTip As New ToolTip   'tooltip
    Dim defaultWidth As Integer = 100
    Dim defaultHeight As Integer = 100
    Dim bands() As Button                'band buttons in band order (band index 1 to 13)

    'Position app: the saved position and size are applied by the constructor
    Private Sub PositionApp()
        Me.StartPosition = FormStartPosition.Manual
    End Sub

    'Load parameters: the user settings as last saved
    Private Sub LoadParameters()
        AppGlobals.Settings.Reload()
    End Sub

    'Band buttons in band order, with their names; the first band is open until ExpandBand opens another
    Private Sub InitializeBands()
        bands = {bndPoints, bndConvert, bndPolygons, bndPolylines, bndAllocation, bndGeoproc, bndSampling,
                 bndFields, bndLinRef, bndBasic, bndMisc, bndInout, bndNetwork}
        For i As Integer = 0 To bands.Length - 1
            bands(i).Text = TextTables.Bands(i)
            bands(i).Tag = i + 1
        Next
        ExpandBand(1)
    End Sub

    'Open band index (1-based): the bands up to it stay on top, the others go to the bottom, and the
    'wizard list between them shows the band's rows
    Private Sub ExpandBand(ByVal index As Integer)
        If index < 1 OrElse index > bands.Length Then index = 1
        activeWizardIndex = index
        pnlWizards.SuspendLayout()
        ' Docking runs from the back of the z-order to the front, so each control is brought to the
        ' front in the order it is to be docked: top bands downwards, bottom bands upwards, list last.
        For i As Integer = 1 To bands.Length
            bands(i - 1).Dock = If(i <= index, DockStyle.Top, DockStyle.Bottom)
        Next
        For i As Integer = 1 To index
            bands(i - 1).BringToFront()
        Next
        For i As Integer = bands.Length To index + 1 Step -1
            bands(i - 1).BringToFront()
        Next
        dgvWizards.Dock = DockStyle.Fill
        dgvWizards.BringToFront()
        pnlWizards.ResumeLayout()

        dgvWizards.CurrentCell = Nothing
        dgvWizards.Rows.Clear()
        For Each row As String() In TextTables.WizardRows
            If row(0) = TextTables.Bands(index - 1) Then
                ' A grey icon marks a wizard that is not in this build.
                Dim n As Integer = dgvWizards.Rows.Add(row(3), If(WizardType(row(1)) Is Nothing, imgBtnGrey, imgBtn15))
                dgvWizards.Rows(n).Tag = row
            End If
        Next
    End Sub

    'Select the row of the wizard last opened (its row name)
    Private Sub SelectActiveWizard(ByVal category As String)
        For Each r As DataGridViewRow In dgvWizards.Rows
            If CStr(r.Cells(0).Value) = category Then r.Selected = True
        Next
    End Sub

    'The wizard form class of a row, Nothing while the wizard is not in this build
    Private Function WizardType(ByVal className As String) As Type
        Return GetType(MainForm).Assembly.GetType("WelmeRio." & className)
    End Function

    'Open the wizard of a row (with its mode argument), owned by the main window
    Private Sub RunWizard(ByVal row As String())
        Dim wizard As Type = WizardType(row(1))
        If wizard Is Nothing Then
            MsgBox(row(3) & ": this wizard is not in this build yet.")
            Return
        End If
        activeWizardCategory = row(3)
        Dim frm As Form
        If row(2).Length > 0 Then
            frm = CType(Activator.CreateInstance(wizard, row(2)), Form)
        Else
            frm = CType(Activator.CreateInstance(wizard), Form)
        End If
        frm.Show(Me)
    End Sub

    Private Sub band_Click(sender As Object, e As EventArgs) Handles bndPoints.Click, bndConvert.Click, bndPolygons.Click,
            bndPolylines.Click, bndAllocation.Click, bndGeoproc.Click, bndSampling.Click, bndFields.Click, bndLinRef.Click,
            bndBasic.Click, bndMisc.Click, bndInout.Click, bndNetwork.Click
        ExpandBand(CInt(CType(sender, Button).Tag))
    End Sub

    Private Sub dgvWizards_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvWizards.CellClick
        If e.RowIndex >= 0 AndAlso e.ColumnIndex = wizRun.Index Then RunWizard(CType(dgvWizards.Rows(e.RowIndex).Tag, String()))
    End Sub

    Private Sub dgvWizards_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvWizards.CellDoubleClick
        If e.RowIndex >= 0 Then RunWizard(CType(dgvWizards.Rows(e.RowIndex).Tag, String()))
    End Sub

    Private Sub btnGo_Click(sender As Object, e As EventArgs) Handles btnGo.Click
        If dgvWizards.SelectedRows.Count > 0 Then RunWizard(CType(dgvWizards.SelectedRows(0).Tag, String()))
    End Sub

    Private Sub btnAbout_Click(sender As Object, e As EventArgs) Handles btnAbout.Click
        Using frm As New AboutBox()
            frm.ShowDialog(Me)
        End Using
    End Sub

    'the engine's settings and log screens, the same ones its ShowSettings and ShowLog open
    Private Sub btnSettings_Click(sender As Object, e As EventArgs) Handles btnSettings.Click
        Call New AlneRix.CYVOVOOutRun(False).ShowSettings()
    End Sub

    Private Sub btnLog_Click(sender As Object, e As EventArgs) Handles btnLog.Click
        Call New AlneRix.CYVOVOOutRun(False).ShowLog()
    End Sub

    'Show or hide the help pane; hidden, the window keeps the 215-wide wizard column
    Private Sub btnExpand_Click(sender As Object, e As EventArgs) Handles btnExpand.Click
        showHelp = Not showHelp
        wizardToolTip.RemoveAll()
        If showHelp Then
            Me.MaximumSize = Size.Empty
            Me.Width = If(AppGlobals.Settings.wizWidth > 215, AppGlobals.Settings.wizWidth, 800)
            btnExpand.Image = ButtonImages.arrows_close
            wizardToolTip.SetToolTip(btnExpand, StringTable.Lookup(44293))
        Else
            Me.Width = 215
            Me.MaximumSize = New Size(215, 1500)
            btnExpand.Image = ButtonImages.arrows_open
            wizardToolTip.SetToolTip(btnExpand, StringTable.Lookup(44274))
        End If
    End Sub

End Class

End Namespace
