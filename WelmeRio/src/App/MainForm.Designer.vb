Imports WelmeRio
Namespace Global.App
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.picLogo = New System.Windows.Forms.PictureBox()
        Me.pnlWizards = New System.Windows.Forms.Panel()
        Me.dgvWizards = New System.Windows.Forms.DataGridView()
        Me.wizName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.wizRun = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DataGridViewImageColumn1 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.bndPoints = New System.Windows.Forms.Button()
        Me.bndConvert = New System.Windows.Forms.Button()
        Me.bndPolygons = New System.Windows.Forms.Button()
        Me.bndPolylines = New System.Windows.Forms.Button()
        Me.bndAllocation = New System.Windows.Forms.Button()
        Me.bndGeoproc = New System.Windows.Forms.Button()
        Me.bndSampling = New System.Windows.Forms.Button()
        Me.bndFields = New System.Windows.Forms.Button()
        Me.bndLinRef = New System.Windows.Forms.Button()
        Me.bndBasic = New System.Windows.Forms.Button()
        Me.bndMisc = New System.Windows.Forms.Button()
        Me.bndInout = New System.Windows.Forms.Button()
        Me.bndNetwork = New System.Windows.Forms.Button()
        Me.grpGo = New System.Windows.Forms.GroupBox()
        Me.btnGo = New System.Windows.Forms.Button()
        Me.btnExpand = New System.Windows.Forms.Button()
        Me.btnAbout = New System.Windows.Forms.Button()
        Me.btnSettings = New System.Windows.Forms.Button()
        Me.btnLog = New System.Windows.Forms.Button()
        Me.btnRequest1 = New System.Windows.Forms.Button()
        Me.btnRegister1 = New System.Windows.Forms.Button()
        Me.grpHelp = New System.Windows.Forms.GroupBox()
        Me.pnlHelp = New System.Windows.Forms.Panel()
        Me.helpBrowser = New System.Windows.Forms.WebBrowser()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlWizards.SuspendLayout()
        CType(Me.dgvWizards, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpGo.SuspendLayout()
        Me.grpHelp.SuspendLayout()
        Me.pnlHelp.SuspendLayout()
        Me.SuspendLayout()
        '
        'picLogo
        '
        Me.picLogo.Location = New System.Drawing.Point(5, 5)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(200, 40)
        Me.picLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picLogo.TabIndex = 0
        Me.picLogo.TabStop = False
        '
        'pnlWizards
        '
        Me.pnlWizards.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlWizards.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlWizards.Controls.Add(Me.dgvWizards)
        Me.pnlWizards.Controls.Add(Me.bndPoints)
        Me.pnlWizards.Controls.Add(Me.bndConvert)
        Me.pnlWizards.Controls.Add(Me.bndPolygons)
        Me.pnlWizards.Controls.Add(Me.bndPolylines)
        Me.pnlWizards.Controls.Add(Me.bndAllocation)
        Me.pnlWizards.Controls.Add(Me.bndGeoproc)
        Me.pnlWizards.Controls.Add(Me.bndSampling)
        Me.pnlWizards.Controls.Add(Me.bndFields)
        Me.pnlWizards.Controls.Add(Me.bndLinRef)
        Me.pnlWizards.Controls.Add(Me.bndBasic)
        Me.pnlWizards.Controls.Add(Me.bndMisc)
        Me.pnlWizards.Controls.Add(Me.bndInout)
        Me.pnlWizards.Controls.Add(Me.bndNetwork)
        Me.pnlWizards.Location = New System.Drawing.Point(5, 50)
        Me.pnlWizards.Name = "pnlWizards"
        Me.pnlWizards.Size = New System.Drawing.Size(200, 425)
        Me.pnlWizards.TabIndex = 1
        '
        'dgvWizards
        '
        Me.dgvWizards.AllowUserToAddRows = False
        Me.dgvWizards.AllowUserToDeleteRows = False
        Me.dgvWizards.AllowUserToResizeRows = False
        Me.dgvWizards.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvWizards.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvWizards.ColumnHeadersVisible = False
        Me.dgvWizards.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.wizName, Me.wizRun})
        Me.dgvWizards.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvWizards.MultiSelect = False
        Me.dgvWizards.Name = "dgvWizards"
        Me.dgvWizards.ReadOnly = True
        Me.dgvWizards.RowHeadersVisible = False
        Me.dgvWizards.RowTemplate.Height = 20
        Me.dgvWizards.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvWizards.TabIndex = 0
        '
        'wizName
        '
        Me.wizName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.wizName.Name = "wizName"
        Me.wizName.ReadOnly = True
        '
        'wizRun
        '
        Me.wizRun.Name = "wizRun"
        Me.wizRun.ReadOnly = True
        Me.wizRun.Width = 24
        '
        'DataGridViewImageColumn1
        '
        Me.DataGridViewImageColumn1.Name = "DataGridViewImageColumn1"
        Me.DataGridViewImageColumn1.Width = 24
        '
        'bndPoints
        '
        Me.bndPoints.Name = "bndPoints"
        Me.bndPoints.Size = New System.Drawing.Size(198, 24)
        Me.bndPoints.TabIndex = 1
        Me.bndPoints.UseVisualStyleBackColor = True
        '
        'bndConvert
        '
        Me.bndConvert.Name = "bndConvert"
        Me.bndConvert.Size = New System.Drawing.Size(198, 24)
        Me.bndConvert.TabIndex = 2
        Me.bndConvert.UseVisualStyleBackColor = True
        '
        'bndPolygons
        '
        Me.bndPolygons.Name = "bndPolygons"
        Me.bndPolygons.Size = New System.Drawing.Size(198, 24)
        Me.bndPolygons.TabIndex = 3
        Me.bndPolygons.UseVisualStyleBackColor = True
        '
        'bndPolylines
        '
        Me.bndPolylines.Name = "bndPolylines"
        Me.bndPolylines.Size = New System.Drawing.Size(198, 24)
        Me.bndPolylines.TabIndex = 4
        Me.bndPolylines.UseVisualStyleBackColor = True
        '
        'bndAllocation
        '
        Me.bndAllocation.Name = "bndAllocation"
        Me.bndAllocation.Size = New System.Drawing.Size(198, 24)
        Me.bndAllocation.TabIndex = 5
        Me.bndAllocation.UseVisualStyleBackColor = True
        '
        'bndGeoproc
        '
        Me.bndGeoproc.Name = "bndGeoproc"
        Me.bndGeoproc.Size = New System.Drawing.Size(198, 24)
        Me.bndGeoproc.TabIndex = 6
        Me.bndGeoproc.UseVisualStyleBackColor = True
        '
        'bndSampling
        '
        Me.bndSampling.Name = "bndSampling"
        Me.bndSampling.Size = New System.Drawing.Size(198, 24)
        Me.bndSampling.TabIndex = 7
        Me.bndSampling.UseVisualStyleBackColor = True
        '
        'bndFields
        '
        Me.bndFields.Name = "bndFields"
        Me.bndFields.Size = New System.Drawing.Size(198, 24)
        Me.bndFields.TabIndex = 8
        Me.bndFields.UseVisualStyleBackColor = True
        '
        'bndLinRef
        '
        Me.bndLinRef.Name = "bndLinRef"
        Me.bndLinRef.Size = New System.Drawing.Size(198, 24)
        Me.bndLinRef.TabIndex = 9
        Me.bndLinRef.UseVisualStyleBackColor = True
        '
        'bndBasic
        '
        Me.bndBasic.Name = "bndBasic"
        Me.bndBasic.Size = New System.Drawing.Size(198, 24)
        Me.bndBasic.TabIndex = 10
        Me.bndBasic.UseVisualStyleBackColor = True
        '
        'bndMisc
        '
        Me.bndMisc.Name = "bndMisc"
        Me.bndMisc.Size = New System.Drawing.Size(198, 24)
        Me.bndMisc.TabIndex = 11
        Me.bndMisc.UseVisualStyleBackColor = True
        '
        'bndInout
        '
        Me.bndInout.Name = "bndInout"
        Me.bndInout.Size = New System.Drawing.Size(198, 24)
        Me.bndInout.TabIndex = 12
        Me.bndInout.UseVisualStyleBackColor = True
        '
        'bndNetwork
        '
        Me.bndNetwork.Name = "bndNetwork"
        Me.bndNetwork.Size = New System.Drawing.Size(198, 24)
        Me.bndNetwork.TabIndex = 13
        Me.bndNetwork.UseVisualStyleBackColor = True
        '
        'grpGo
        '
        Me.grpGo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpGo.Controls.Add(Me.btnGo)
        Me.grpGo.Controls.Add(Me.btnExpand)
        Me.grpGo.Controls.Add(Me.btnAbout)
        Me.grpGo.Controls.Add(Me.btnSettings)
        Me.grpGo.Controls.Add(Me.btnLog)
        Me.grpGo.Controls.Add(Me.btnRequest1)
        Me.grpGo.Controls.Add(Me.btnRegister1)
        Me.grpGo.Location = New System.Drawing.Point(5, 478)
        Me.grpGo.Name = "grpGo"
        Me.grpGo.Size = New System.Drawing.Size(200, 117)
        Me.grpGo.TabIndex = 2
        Me.grpGo.TabStop = False
        '
        'btnGo
        '
        Me.btnGo.Location = New System.Drawing.Point(6, 16)
        Me.btnGo.Name = "btnGo"
        Me.btnGo.Size = New System.Drawing.Size(188, 26)
        Me.btnGo.TabIndex = 0
        Me.btnGo.Text = "Go"
        Me.btnGo.UseVisualStyleBackColor = True
        '
        'btnExpand
        '
        Me.btnExpand.Location = New System.Drawing.Point(6, 48)
        Me.btnExpand.Name = "btnExpand"
        Me.btnExpand.Size = New System.Drawing.Size(26, 26)
        Me.btnExpand.TabIndex = 1
        Me.btnExpand.UseVisualStyleBackColor = True
        '
        'btnAbout
        '
        Me.btnAbout.Location = New System.Drawing.Point(36, 48)
        Me.btnAbout.Name = "btnAbout"
        Me.btnAbout.Size = New System.Drawing.Size(50, 26)
        Me.btnAbout.TabIndex = 2
        Me.btnAbout.Text = "About"
        Me.btnAbout.UseVisualStyleBackColor = True
        '
        'btnSettings
        '
        Me.btnSettings.Location = New System.Drawing.Point(90, 48)
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.Size = New System.Drawing.Size(60, 26)
        Me.btnSettings.TabIndex = 3
        Me.btnSettings.Text = "Settings"
        Me.btnSettings.UseVisualStyleBackColor = True
        '
        'btnLog
        '
        Me.btnLog.Location = New System.Drawing.Point(154, 48)
        Me.btnLog.Name = "btnLog"
        Me.btnLog.Size = New System.Drawing.Size(40, 26)
        Me.btnLog.TabIndex = 4
        Me.btnLog.Text = "Log"
        Me.btnLog.UseVisualStyleBackColor = True
        '
        'btnRequest1
        '
        Me.btnRequest1.Location = New System.Drawing.Point(6, 80)
        Me.btnRequest1.Name = "btnRequest1"
        Me.btnRequest1.Size = New System.Drawing.Size(92, 26)
        Me.btnRequest1.TabIndex = 5
        Me.btnRequest1.UseVisualStyleBackColor = True
        '
        'btnRegister1
        '
        Me.btnRegister1.Location = New System.Drawing.Point(102, 80)
        Me.btnRegister1.Name = "btnRegister1"
        Me.btnRegister1.Size = New System.Drawing.Size(92, 26)
        Me.btnRegister1.TabIndex = 6
        Me.btnRegister1.UseVisualStyleBackColor = True
        '
        'grpHelp
        '
        Me.grpHelp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpHelp.Controls.Add(Me.pnlHelp)
        Me.grpHelp.Location = New System.Drawing.Point(210, 5)
        Me.grpHelp.Name = "grpHelp"
        Me.grpHelp.Size = New System.Drawing.Size(585, 590)
        Me.grpHelp.TabIndex = 3
        Me.grpHelp.TabStop = False
        '
        'pnlHelp
        '
        Me.pnlHelp.Controls.Add(Me.helpBrowser)
        Me.pnlHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlHelp.Name = "pnlHelp"
        Me.pnlHelp.TabIndex = 0
        '
        'helpBrowser
        '
        Me.helpBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.helpBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.helpBrowser.Name = "helpBrowser"
        Me.helpBrowser.TabIndex = 0
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.picLogo)
        Me.Controls.Add(Me.pnlWizards)
        Me.Controls.Add(Me.grpGo)
        Me.Controls.Add(Me.grpHelp)
        Me.MinimumSize = New System.Drawing.Size(215, 450)
        Me.Name = "MainForm"
        Me.Text = "WelmeRio"
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlWizards.ResumeLayout(False)
        CType(Me.dgvWizards, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpGo.ResumeLayout(False)
        Me.grpHelp.ResumeLayout(False)
        Me.pnlHelp.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnSettings As Button
    Friend WithEvents DataGridViewImageColumn1 As DataGridViewImageColumn
    Friend WithEvents btnLog As Button
    Friend WithEvents helpBrowser As WebBrowser
    Public WithEvents picLogo As PictureBox
    Friend WithEvents pnlWizards As Panel
    Friend WithEvents bndPoints As Button
    Friend WithEvents bndConvert As Button
    Friend WithEvents bndPolygons As Button
    Friend WithEvents bndPolylines As Button
    Friend WithEvents dgvWizards As DataGridView
    Friend WithEvents grpGo As GroupBox
    Friend WithEvents btnGo As Button
    Friend WithEvents grpHelp As GroupBox
    Friend WithEvents pnlHelp As Panel
    Friend WithEvents bndAllocation As Button
    Friend WithEvents bndGeoproc As Button
    Friend WithEvents wizName As DataGridViewTextBoxColumn
    Friend WithEvents wizRun As DataGridViewImageColumn
    Friend WithEvents btnExpand As Button
    Friend WithEvents btnAbout As Button
    Friend WithEvents bndSampling As Button
    Friend WithEvents bndFields As Button
    Friend WithEvents bndLinRef As Button
    Friend WithEvents bndBasic As Button
    Friend WithEvents bndMisc As Button
    Friend WithEvents bndInout As Button
    Friend WithEvents btnRegister1 As Button
    Friend WithEvents btnRequest1 As Button
    Friend WithEvents bndNetwork As Button
End Class
End Namespace
