<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SnapPolylineWizard
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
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

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SnapPolylineWizard))
        Me.tabWiz = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.fraOptions1 = New System.Windows.Forms.GroupBox()
        Me.opEdge = New System.Windows.Forms.RadioButton()
        Me.opInsert = New System.Windows.Forms.RadioButton()
        Me.opVertices = New System.Windows.Forms.RadioButton()
        Me.opNodes = New System.Windows.Forms.RadioButton()
        Me.chkSnapZ = New System.Windows.Forms.CheckBox()
        Me.fraOptions = New System.Windows.Forms.GroupBox()
        Me.opVE = New System.Windows.Forms.RadioButton()
        Me.opV1 = New System.Windows.Forms.RadioButton()
        Me.chkKeepSourceSref = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblUnits = New System.Windows.Forms.Label()
        Me.txtTolerance = New System.Windows.Forms.TextBox()
        Me.cmdRefLayer = New System.Windows.Forms.Button()
        Me.cmbRefLay = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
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
        Me.tabWiz.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.fraOptions1.SuspendLayout()
        Me.fraOptions.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabWiz
        '
        Me.tabWiz.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tabWiz.Controls.Add(Me.TabPage1)
        Me.tabWiz.Controls.Add(Me.TabPage2)
        Me.tabWiz.Location = New System.Drawing.Point(2, 6)
        Me.tabWiz.Name = "tabWiz"
        Me.tabWiz.SelectedIndex = 0
        Me.tabWiz.Size = New System.Drawing.Size(344, 419)
        Me.tabWiz.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.AutoScroll = True
        Me.TabPage1.Controls.Add(Me.fraOptions1)
        Me.TabPage1.Controls.Add(Me.chkSnapZ)
        Me.TabPage1.Controls.Add(Me.fraOptions)
        Me.TabPage1.Controls.Add(Me.chkKeepSourceSref)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.lblUnits)
        Me.TabPage1.Controls.Add(Me.txtTolerance)
        Me.TabPage1.Controls.Add(Me.cmdRefLayer)
        Me.TabPage1.Controls.Add(Me.cmbRefLay)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.txtResult)
        Me.TabPage1.Controls.Add(Me.cmdResult)
        Me.TabPage1.Controls.Add(Me.cmdInputLayer)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.cmbLay)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(336, 393)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Options"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'fraOptions1
        '
        Me.fraOptions1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraOptions1.Controls.Add(Me.opEdge)
        Me.fraOptions1.Controls.Add(Me.opInsert)
        Me.fraOptions1.Controls.Add(Me.opVertices)
        Me.fraOptions1.Controls.Add(Me.opNodes)
        Me.fraOptions1.Location = New System.Drawing.Point(20, 192)
        Me.fraOptions1.Name = "fraOptions1"
        Me.fraOptions1.Size = New System.Drawing.Size(310, 74)
        Me.fraOptions1.TabIndex = 42
        Me.fraOptions1.TabStop = False
        Me.fraOptions1.Text = "Options"
        '
        'opEdge
        '
        Me.opEdge.AutoSize = True
        Me.opEdge.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opEdge.Location = New System.Drawing.Point(21, 51)
        Me.opEdge.Name = "opEdge"
        Me.opEdge.Size = New System.Drawing.Size(55, 17)
        Me.opEdge.TabIndex = 3
        Me.opEdge.Text = "Edges"
        Me.opEdge.UseVisualStyleBackColor = True
        '
        'opInsert
        '
        Me.opInsert.AutoSize = True
        Me.opInsert.Checked = True
        Me.opInsert.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opInsert.Location = New System.Drawing.Point(141, 51)
        Me.opInsert.Name = "opInsert"
        Me.opInsert.Size = New System.Drawing.Size(117, 17)
        Me.opInsert.TabIndex = 2
        Me.opInsert.TabStop = True
        Me.opInsert.Text = "Insert new vertices"
        Me.opInsert.UseVisualStyleBackColor = True
        '
        'opVertices
        '
        Me.opVertices.AutoSize = True
        Me.opVertices.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opVertices.Location = New System.Drawing.Point(141, 19)
        Me.opVertices.Name = "opVertices"
        Me.opVertices.Size = New System.Drawing.Size(63, 17)
        Me.opVertices.TabIndex = 1
        Me.opVertices.Text = "Vertices"
        Me.opVertices.UseVisualStyleBackColor = True
        '
        'opNodes
        '
        Me.opNodes.AutoSize = True
        Me.opNodes.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opNodes.Location = New System.Drawing.Point(21, 20)
        Me.opNodes.Name = "opNodes"
        Me.opNodes.Size = New System.Drawing.Size(56, 17)
        Me.opNodes.TabIndex = 0
        Me.opNodes.Text = "Nodes"
        Me.opNodes.UseVisualStyleBackColor = True
        '
        'chkSnapZ
        '
        Me.chkSnapZ.AutoSize = True
        Me.chkSnapZ.Location = New System.Drawing.Point(20, 369)
        Me.chkSnapZ.Name = "chkSnapZ"
        Me.chkSnapZ.Size = New System.Drawing.Size(226, 17)
        Me.chkSnapZ.TabIndex = 41
        Me.chkSnapZ.Text = "Recalculate height for inserted vertices"
        Me.chkSnapZ.UseVisualStyleBackColor = True
        '
        'fraOptions
        '
        Me.fraOptions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraOptions.Controls.Add(Me.opVE)
        Me.fraOptions.Controls.Add(Me.opV1)
        Me.fraOptions.Location = New System.Drawing.Point(20, 272)
        Me.fraOptions.Name = "fraOptions"
        Me.fraOptions.Size = New System.Drawing.Size(310, 50)
        Me.fraOptions.TabIndex = 40
        Me.fraOptions.TabStop = False
        Me.fraOptions.Text = "Options"
        '
        'opVE
        '
        Me.opVE.AutoSize = True
        Me.opVE.Checked = True
        Me.opVE.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opVE.Location = New System.Drawing.Point(141, 20)
        Me.opVE.Name = "opVE"
        Me.opVE.Size = New System.Drawing.Size(117, 17)
        Me.opVE.TabIndex = 2
        Me.opVE.TabStop = True
        Me.opVE.Text = "From work object"
        Me.opVE.UseVisualStyleBackColor = True
        '
        'opV1
        '
        Me.opV1.AutoSize = True
        Me.opV1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opV1.Location = New System.Drawing.Point(21, 20)
        Me.opV1.Name = "opV1"
        Me.opV1.Size = New System.Drawing.Size(63, 17)
        Me.opV1.TabIndex = 0
        Me.opV1.TabStop = True
        Me.opV1.Text = "Vertices"
        Me.opV1.UseVisualStyleBackColor = True
        '
        'chkKeepSourceSref
        '
        Me.chkKeepSourceSref.AutoSize = True
        Me.chkKeepSourceSref.Checked = True
        Me.chkKeepSourceSref.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkKeepSourceSref.Location = New System.Drawing.Point(20, 337)
        Me.chkKeepSourceSref.Name = "chkKeepSourceSref"
        Me.chkKeepSourceSref.Size = New System.Drawing.Size(225, 17)
        Me.chkKeepSourceSref.TabIndex = 39
        Me.chkKeepSourceSref.Text = "Keep coordinate system of source layer"
        Me.chkKeepSourceSref.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(17, 149)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(79, 13)
        Me.Label5.TabIndex = 38
        Me.Label5.Text = "Snap tolerance"
        '
        'lblUnits
        '
        Me.lblUnits.AutoSize = True
        Me.lblUnits.Location = New System.Drawing.Point(199, 169)
        Me.lblUnits.Name = "lblUnits"
        Me.lblUnits.Size = New System.Drawing.Size(33, 13)
        Me.lblUnits.TabIndex = 36
        Me.lblUnits.Text = "meters"
        '
        'txtTolerance
        '
        Me.txtTolerance.BackColor = System.Drawing.SystemColors.Window
        Me.txtTolerance.Location = New System.Drawing.Point(20, 166)
        Me.txtTolerance.Name = "txtTolerance"
        Me.txtTolerance.Size = New System.Drawing.Size(155, 20)
        Me.txtTolerance.TabIndex = 35
        Me.txtTolerance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmdRefLayer
        '
        Me.cmdRefLayer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRefLayer.Image = CType(resources.GetObject("cmdRefLayer.Image"), System.Drawing.Image)
        Me.cmdRefLayer.Location = New System.Drawing.Point(307, 116)
        Me.cmdRefLayer.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdRefLayer.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdRefLayer.Name = "cmdRefLayer"
        Me.cmdRefLayer.Size = New System.Drawing.Size(23, 23)
        Me.cmdRefLayer.TabIndex = 33
        Me.cmdRefLayer.UseVisualStyleBackColor = True
        '
        'cmbRefLay
        '
        Me.cmbRefLay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbRefLay.FormattingEnabled = True
        Me.cmbRefLay.Location = New System.Drawing.Point(20, 118)
        Me.cmbRefLay.Name = "cmbRefLay"
        Me.cmbRefLay.Size = New System.Drawing.Size(281, 21)
        Me.cmbRefLay.TabIndex = 32
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(17, 102)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(86, 13)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "Reference layer"
        '
        'txtResult
        '
        Me.txtResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtResult.Enabled = False
        Me.txtResult.Location = New System.Drawing.Point(20, 69)
        Me.txtResult.Name = "txtResult"
        Me.txtResult.Size = New System.Drawing.Size(281, 20)
        Me.txtResult.TabIndex = 16
        '
        'cmdResult
        '
        Me.cmdResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdResult.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdResult.Image = CType(resources.GetObject("cmdResult.Image"), System.Drawing.Image)
        Me.cmdResult.Location = New System.Drawing.Point(307, 67)
        Me.cmdResult.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdResult.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdResult.Name = "cmdResult"
        Me.cmdResult.Size = New System.Drawing.Size(23, 23)
        Me.cmdResult.TabIndex = 14
        Me.cmdResult.UseVisualStyleBackColor = True
        '
        'cmdInputLayer
        '
        Me.cmdInputLayer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdInputLayer.Image = CType(resources.GetObject("cmdInputLayer.Image"), System.Drawing.Image)
        Me.cmdInputLayer.Location = New System.Drawing.Point(307, 18)
        Me.cmdInputLayer.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdInputLayer.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdInputLayer.Name = "cmdInputLayer"
        Me.cmdInputLayer.Size = New System.Drawing.Size(23, 23)
        Me.cmdInputLayer.TabIndex = 10
        Me.cmdInputLayer.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Result layer"
        '
        'cmbLay
        '
        Me.cmbLay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbLay.FormattingEnabled = True
        Me.cmbLay.Location = New System.Drawing.Point(20, 20)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.Size = New System.Drawing.Size(281, 21)
        Me.cmbLay.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Layer for generalize"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.helpBrowser)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(336, 393)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Information"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'helpBrowser
        '
        Me.helpBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.helpBrowser.Location = New System.Drawing.Point(3, 3)
        Me.helpBrowser.Margin = New System.Windows.Forms.Padding(0)
        Me.helpBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.helpBrowser.Name = "helpBrowser"
        Me.helpBrowser.Size = New System.Drawing.Size(330, 387)
        Me.helpBrowser.TabIndex = 29
        Me.helpBrowser.TabStop = False
        '
        'cmdFinish
        '
        Me.cmdFinish.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFinish.Enabled = False
        Me.cmdFinish.Location = New System.Drawing.Point(6, 457)
        Me.cmdFinish.Name = "cmdFinish"
        Me.cmdFinish.Size = New System.Drawing.Size(213, 22)
        Me.cmdFinish.TabIndex = 0
        Me.cmdFinish.Text = "Run function"
        Me.cmdFinish.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.AutoSize = True
        Me.cmdClose.Location = New System.Drawing.Point(225, 456)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(121, 23)
        Me.cmdClose.TabIndex = 1
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'labMessage
        '
        Me.labMessage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.labMessage.AutoSize = True
        Me.labMessage.BackColor = System.Drawing.SystemColors.HighlightText
        Me.labMessage.ForeColor = System.Drawing.Color.Red
        Me.labMessage.Location = New System.Drawing.Point(12, 428)
        Me.labMessage.Name = "labMessage"
        Me.labMessage.Size = New System.Drawing.Size(50, 13)
        Me.labMessage.TabIndex = 23
        Me.labMessage.Text = "message"
        '
        'SnapPolylineWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(349, 481)
        Me.Controls.Add(Me.labMessage)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdFinish)
        Me.Controls.Add(Me.tabWiz)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "SnapPolylineWizard"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Snap polyline"
        Me.tabWiz.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.fraOptions1.ResumeLayout(False)
        Me.fraOptions1.PerformLayout()
        Me.fraOptions.ResumeLayout(False)
        Me.fraOptions.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents tabWiz As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents cmdInputLayer As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents cmbLay As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents cmdFinish As Button
    Friend WithEvents cmdClose As Button
    Friend WithEvents helpBrowser As WebBrowser
    Friend WithEvents cmdResult As Button
    Friend WithEvents txtResult As TextBox
    Friend WithEvents labMessage As Label
    Friend WithEvents cmdRefLayer As Button
    Friend WithEvents cmbRefLay As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents lblUnits As Label
    Friend WithEvents txtTolerance As TextBox
    Friend WithEvents chkKeepSourceSref As CheckBox
    Friend WithEvents chkSnapZ As CheckBox
    Friend WithEvents fraOptions As GroupBox
    Friend WithEvents opVE As RadioButton
    Friend WithEvents opV1 As RadioButton
    Friend WithEvents fraOptions1 As GroupBox
    Friend WithEvents opEdge As RadioButton
    Friend WithEvents opInsert As RadioButton
    Friend WithEvents opVertices As RadioButton
    Friend WithEvents opNodes As RadioButton
End Class
