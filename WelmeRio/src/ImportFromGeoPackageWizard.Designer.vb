<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportFromGeoPackageWizard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImportFromGeoPackageWizard))
        Me.tabWiz = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.panDissolve = New System.Windows.Forms.Panel()
        Me.cmdAll = New System.Windows.Forms.Button()
        Me.pFlexGrid = New System.Windows.Forms.DataGridView()
        Me.cmbLayers = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.RemoveRowButton = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.cmdResult = New System.Windows.Forms.Button()
        Me.cmdInputLayer = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbLay = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.helpBrowser = New System.Windows.Forms.WebBrowser()
        Me.cmdFinish = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.labMessage = New System.Windows.Forms.Label()
        Me.fileOpenDialog = New System.Windows.Forms.OpenFileDialog()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tabWiz.SuspendLayout
        Me.TabPage1.SuspendLayout
        Me.panDissolve.SuspendLayout
        CType(Me.pFlexGrid,System.ComponentModel.ISupportInitialize).BeginInit
        Me.TabPage2.SuspendLayout
        Me.SuspendLayout
        '
        'tabWiz
        '
        Me.tabWiz.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.tabWiz.Controls.Add(Me.TabPage1)
        Me.tabWiz.Controls.Add(Me.TabPage2)
        Me.tabWiz.Location = New System.Drawing.Point(2, 6)
        Me.tabWiz.Name = "tabWiz"
        Me.tabWiz.SelectedIndex = 0
        Me.tabWiz.Size = New System.Drawing.Size(364, 338)
        Me.tabWiz.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.AutoScroll = true
        Me.TabPage1.Controls.Add(Me.panDissolve)
        Me.TabPage1.Controls.Add(Me.txtResult)
        Me.TabPage1.Controls.Add(Me.cmdResult)
        Me.TabPage1.Controls.Add(Me.cmdInputLayer)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.cmbLay)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(356, 312)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = " Source and result"
        Me.TabPage1.UseVisualStyleBackColor = true
        '
        'panDissolve
        '
        Me.panDissolve.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.panDissolve.Controls.Add(Me.cmdAll)
        Me.panDissolve.Controls.Add(Me.pFlexGrid)
        Me.panDissolve.Controls.Add(Me.cmbLayers)
        Me.panDissolve.Controls.Add(Me.Label5)
        Me.panDissolve.Controls.Add(Me.RemoveRowButton)
        Me.panDissolve.Location = New System.Drawing.Point(20, 95)
        Me.panDissolve.Name = "panDissolve"
        Me.panDissolve.Size = New System.Drawing.Size(330, 207)
        Me.panDissolve.TabIndex = 28
        '
        'cmdAll
        '
        Me.cmdAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmdAll.Location = New System.Drawing.Point(269, 21)
        Me.cmdAll.Name = "cmdAll"
        Me.cmdAll.Size = New System.Drawing.Size(58, 22)
        Me.cmdAll.TabIndex = 36
        Me.cmdAll.Text = "All"
        Me.cmdAll.UseVisualStyleBackColor = true
        '
        'pFlexGrid
        '
        Me.pFlexGrid.AllowUserToAddRows = false
        Me.pFlexGrid.AllowUserToResizeRows = false
        Me.pFlexGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.pFlexGrid.ColumnHeadersHeight = 20
        Me.pFlexGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.pFlexGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2})
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.pFlexGrid.DefaultCellStyle = DataGridViewCellStyle8
        Me.pFlexGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.pFlexGrid.Location = New System.Drawing.Point(3, 50)
        Me.pFlexGrid.MultiSelect = false
        Me.pFlexGrid.Name = "pFlexGrid"
        Me.pFlexGrid.RowHeadersVisible = false
        Me.pFlexGrid.RowTemplate.Height = 18
        Me.pFlexGrid.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.pFlexGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.pFlexGrid.Size = New System.Drawing.Size(298, 154)
        Me.pFlexGrid.TabIndex = 35
        '
        'cmbLayers
        '
        Me.cmbLayers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmbLayers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLayers.FormattingEnabled = true
        Me.cmbLayers.Location = New System.Drawing.Point(3, 23)
        Me.cmbLayers.Name = "cmbLayers"
        Me.cmbLayers.Size = New System.Drawing.Size(260, 21)
        Me.cmbLayers.TabIndex = 32
        '
        'Label5
        '
        Me.Label5.AutoSize = true
        Me.Label5.Location = New System.Drawing.Point(2, 7)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(123, 13)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = "Available layers and fields"
        '
        'RemoveRowButton
        '
        Me.RemoveRowButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.RemoveRowButton.BackColor = System.Drawing.SystemColors.Control
        Me.RemoveRowButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.RemoveRowButton.Enabled = false
        Me.RemoveRowButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.RemoveRowButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RemoveRowButton.Image = Global.App.ButtonImages.delete
        Me.RemoveRowButton.Location = New System.Drawing.Point(302, 49)
        Me.RemoveRowButton.Name = "cmd1"
        Me.RemoveRowButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RemoveRowButton.Size = New System.Drawing.Size(25, 25)
        Me.RemoveRowButton.TabIndex = 30
        Me.RemoveRowButton.UseVisualStyleBackColor = false
        '
        'txtResult
        '
        Me.txtResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.txtResult.Enabled = false
        Me.txtResult.Location = New System.Drawing.Point(20, 69)
        Me.txtResult.Name = "txtResult"
        Me.txtResult.Size = New System.Drawing.Size(301, 20)
        Me.txtResult.TabIndex = 16
        '
        'cmdResult
        '
        Me.cmdResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmdResult.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdResult.Image = CType(resources.GetObject("cmdResult.Image"),System.Drawing.Image)
        Me.cmdResult.Location = New System.Drawing.Point(327, 66)
        Me.cmdResult.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdResult.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdResult.Name = "cmdResult"
        Me.cmdResult.Size = New System.Drawing.Size(23, 23)
        Me.cmdResult.TabIndex = 14
        Me.cmdResult.UseVisualStyleBackColor = true
        '
        'cmdInputLayer
        '
        Me.cmdInputLayer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmdInputLayer.Image = CType(resources.GetObject("cmdInputLayer.Image"),System.Drawing.Image)
        Me.cmdInputLayer.Location = New System.Drawing.Point(327, 21)
        Me.cmdInputLayer.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdInputLayer.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdInputLayer.Name = "cmdInputLayer"
        Me.cmdInputLayer.Size = New System.Drawing.Size(23, 23)
        Me.cmdInputLayer.TabIndex = 10
        Me.cmdInputLayer.UseVisualStyleBackColor = true
        '
        'Label2
        '
        Me.Label2.AutoSize = true
        Me.Label2.Location = New System.Drawing.Point(17, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(192, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Result GeoPackage (created if not exists)"
        '
        'cmbLay
        '
        Me.cmbLay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmbLay.FormattingEnabled = true
        Me.cmbLay.Location = New System.Drawing.Point(20, 23)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.Size = New System.Drawing.Size(301, 21)
        Me.cmbLay.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.Location = New System.Drawing.Point(17, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Source file"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.helpBrowser)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(297, 312)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Help"
        Me.TabPage2.UseVisualStyleBackColor = true
        '
        'helpBrowser
        '
        Me.helpBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.helpBrowser.Location = New System.Drawing.Point(3, 3)
        Me.helpBrowser.Margin = New System.Windows.Forms.Padding(0)
        Me.helpBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.helpBrowser.Name = "helpBrowser"
        Me.helpBrowser.Size = New System.Drawing.Size(291, 306)
        Me.helpBrowser.TabIndex = 29
        Me.helpBrowser.TabStop = false
        '
        'cmdFinish
        '
        Me.cmdFinish.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmdFinish.Enabled = false
        Me.cmdFinish.Location = New System.Drawing.Point(6, 372)
        Me.cmdFinish.Name = "cmdFinish"
        Me.cmdFinish.Size = New System.Drawing.Size(233, 22)
        Me.cmdFinish.TabIndex = 0
        Me.cmdFinish.Text = "Finish"
        Me.cmdFinish.UseVisualStyleBackColor = true
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmdClose.AutoSize = true
        Me.cmdClose.Location = New System.Drawing.Point(245, 371)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(121, 23)
        Me.cmdClose.TabIndex = 1
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = true
        '
        'labMessage
        '
        Me.labMessage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.labMessage.AutoSize = true
        Me.labMessage.BackColor = System.Drawing.SystemColors.HighlightText
        Me.labMessage.ForeColor = System.Drawing.Color.Red
        Me.labMessage.Location = New System.Drawing.Point(12, 347)
        Me.labMessage.Name = "labMessage"
        Me.labMessage.Size = New System.Drawing.Size(50, 13)
        Me.labMessage.TabIndex = 21
        Me.labMessage.Text = "Message"
        '
        'fileOpenDialog
        '
        Me.fileOpenDialog.FileName = "fdata"
        '
        'Column1
        '
        Me.Column1.HeaderText = "LayerName"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = true
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column1.Width = 200
        '
        'Column2
        '
        Me.Column2.HeaderText = "FieldName"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = true
        Me.Column2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column2.Width = 80
        '
        'ImportFromGeoPackageWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96!, 96!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(369, 396)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdFinish)
        Me.Controls.Add(Me.tabWiz)
        Me.Controls.Add(Me.labMessage)
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.MinimumSize = New System.Drawing.Size(385, 300)
        Me.Name = "ImportFromGeoPackageWizard"
        Me.ShowIcon = false
        Me.ShowInTaskbar = false
        Me.Text = "Import from GeoPackage"
        Me.tabWiz.ResumeLayout(false)
        Me.TabPage1.ResumeLayout(false)
        Me.TabPage1.PerformLayout
        Me.panDissolve.ResumeLayout(false)
        Me.panDissolve.PerformLayout
        CType(Me.pFlexGrid,System.ComponentModel.ISupportInitialize).EndInit
        Me.TabPage2.ResumeLayout(false)
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub

    Friend WithEvents tabWiz As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents cmdInputLayer As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents cmbLay As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents cmdFinish As Button
    Friend WithEvents cmdClose As Button
    Friend WithEvents helpBrowser As WebBrowser
    Friend WithEvents cmdResult As Button
    Friend WithEvents txtResult As TextBox
    Friend WithEvents labMessage As Label
    Friend WithEvents panDissolve As Panel
    Public WithEvents RemoveRowButton As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents cmbLayers As ComboBox
    Friend WithEvents pFlexGrid As DataGridView
    Friend WithEvents fileOpenDialog As OpenFileDialog
    Friend WithEvents cmdAll As Button
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
End Class
