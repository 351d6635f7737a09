<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EliminatePolygonsWizard
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EliminatePolygonsWizard))
        Me.tabWiz = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.grField = New System.Windows.Forms.GroupBox()
        Me.cmbFields = New System.Windows.Forms.ComboBox()
        Me.grElimMethod = New System.Windows.Forms.GroupBox()
        Me.opField = New System.Windows.Forms.RadioButton()
        Me.opLongest = New System.Windows.Forms.RadioButton()
        Me.opLargest = New System.Windows.Forms.RadioButton()
        Me.labSelected = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.grRatio = New System.Windows.Forms.GroupBox()
        Me.cmdRatio = New System.Windows.Forms.Button()
        Me.labRatio = New System.Windows.Forms.Label()
        Me.txtRatio = New System.Windows.Forms.TextBox()
        Me.labMean = New System.Windows.Forms.Label()
        Me.labMax = New System.Windows.Forms.Label()
        Me.labMin = New System.Windows.Forms.Label()
        Me.grAtt = New System.Windows.Forms.GroupBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.cmdExpression = New System.Windows.Forms.Button()
        Me.txtExpression = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.opCircularity = New System.Windows.Forms.RadioButton()
        Me.opThickness = New System.Windows.Forms.RadioButton()
        Me.opAttribute = New System.Windows.Forms.RadioButton()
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
        Me.labSQLStart = New System.Windows.Forms.Label()
        Me.tabWiz.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.grField.SuspendLayout()
        Me.grElimMethod.SuspendLayout()
        Me.grRatio.SuspendLayout()
        Me.grAtt.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabWiz
        '
        Me.tabWiz.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabWiz.Controls.Add(Me.TabPage1)
        Me.tabWiz.Controls.Add(Me.TabPage2)
        Me.tabWiz.Location = New System.Drawing.Point(2, 6)
        Me.tabWiz.Name = "tabWiz"
        Me.tabWiz.SelectedIndex = 0
        Me.tabWiz.Size = New System.Drawing.Size(315, 470)
        Me.tabWiz.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.AutoScroll = True
        Me.TabPage1.Controls.Add(Me.grField)
        Me.TabPage1.Controls.Add(Me.grElimMethod)
        Me.TabPage1.Controls.Add(Me.labSelected)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.grRatio)
        Me.TabPage1.Controls.Add(Me.grAtt)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.txtResult)
        Me.TabPage1.Controls.Add(Me.cmdResult)
        Me.TabPage1.Controls.Add(Me.cmdInputLayer)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.cmbLay)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(307, 444)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Parameters"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'grField
        '
        Me.grField.Controls.Add(Me.cmbFields)
        Me.grField.Location = New System.Drawing.Point(9, 389)
        Me.grField.Name = "grField"
        Me.grField.Size = New System.Drawing.Size(279, 45)
        Me.grField.TabIndex = 57
        Me.grField.TabStop = False
        Me.grField.Text = "Field containing input layer name"
        Me.grField.Visible = False
        '
        'cmbFields
        '
        Me.cmbFields.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbFields.FormattingEnabled = True
        Me.cmbFields.Location = New System.Drawing.Point(10, 18)
        Me.cmbFields.Name = "cmbFields"
        Me.cmbFields.Size = New System.Drawing.Size(253, 21)
        Me.cmbFields.TabIndex = 49
        '
        'grElimMethod
        '
        Me.grElimMethod.Controls.Add(Me.opField)
        Me.grElimMethod.Controls.Add(Me.opLongest)
        Me.grElimMethod.Controls.Add(Me.opLargest)
        Me.grElimMethod.Location = New System.Drawing.Point(9, 292)
        Me.grElimMethod.Name = "grElimMethod"
        Me.grElimMethod.Size = New System.Drawing.Size(277, 89)
        Me.grElimMethod.TabIndex = 56
        Me.grElimMethod.TabStop = False
        Me.grElimMethod.Text = "Elimination method"
        '
        'opField
        '
        Me.opField.AutoSize = True
        Me.opField.Location = New System.Drawing.Point(16, 64)
        Me.opField.Name = "opField"
        Me.opField.Size = New System.Drawing.Size(199, 17)
        Me.opField.TabIndex = 29
        Me.opField.Text = "Attribute indicating merge direction"
        Me.opField.UseVisualStyleBackColor = True
        '
        'opLongest
        '
        Me.opLongest.AutoSize = True
        Me.opLongest.Location = New System.Drawing.Point(16, 41)
        Me.opLongest.Name = "opLongest"
        Me.opLongest.Size = New System.Drawing.Size(245, 17)
        Me.opLongest.TabIndex = 28
        Me.opLongest.Text = "Longest shared border (poly overlay only)"
        Me.opLongest.UseVisualStyleBackColor = True
        '
        'opLargest
        '
        Me.opLargest.AutoSize = True
        Me.opLargest.Checked = True
        Me.opLargest.Location = New System.Drawing.Point(16, 18)
        Me.opLargest.Name = "opLargest"
        Me.opLargest.Size = New System.Drawing.Size(153, 17)
        Me.opLargest.TabIndex = 27
        Me.opLargest.TabStop = True
        Me.opLargest.Text = "Area with largest feature"
        Me.opLargest.UseVisualStyleBackColor = True
        '
        'labSelected
        '
        Me.labSelected.AutoSize = True
        Me.labSelected.Location = New System.Drawing.Point(152, 270)
        Me.labSelected.Name = "labSelected"
        Me.labSelected.Size = New System.Drawing.Size(13, 13)
        Me.labSelected.TabIndex = 55
        Me.labSelected.Text = "0"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(13, 270)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(133, 13)
        Me.Label7.TabIndex = 54
        Me.Label7.Text = "Number of selected rows = "
        '
        'grRatio
        '
        Me.grRatio.Controls.Add(Me.cmdRatio)
        Me.grRatio.Controls.Add(Me.labRatio)
        Me.grRatio.Controls.Add(Me.txtRatio)
        Me.grRatio.Controls.Add(Me.labMean)
        Me.grRatio.Controls.Add(Me.labMax)
        Me.grRatio.Controls.Add(Me.labMin)
        Me.grRatio.Location = New System.Drawing.Point(9, 148)
        Me.grRatio.Name = "grRatio"
        Me.grRatio.Size = New System.Drawing.Size(292, 110)
        Me.grRatio.TabIndex = 53
        Me.grRatio.TabStop = False
        Me.grRatio.Text = "Threshold"
        Me.grRatio.Visible = False
        '
        'cmdRatio
        '
        Me.cmdRatio.Location = New System.Drawing.Point(181, 83)
        Me.cmdRatio.Name = "cmdRatio"
        Me.cmdRatio.Size = New System.Drawing.Size(101, 22)
        Me.cmdRatio.TabIndex = 30
        Me.cmdRatio.Text = "Count selected"
        Me.cmdRatio.UseVisualStyleBackColor = True
        '
        'labRatio
        '
        Me.labRatio.AutoSize = True
        Me.labRatio.Location = New System.Drawing.Point(13, 87)
        Me.labRatio.Name = "labRatio"
        Me.labRatio.Size = New System.Drawing.Size(64, 13)
        Me.labRatio.TabIndex = 29
        Me.labRatio.Text = "New value:"
        '
        'txtRatio
        '
        Me.txtRatio.Location = New System.Drawing.Point(79, 84)
        Me.txtRatio.Name = "txtRatio"
        Me.txtRatio.Size = New System.Drawing.Size(96, 20)
        Me.txtRatio.TabIndex = 28
        Me.txtRatio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labMean
        '
        Me.labMean.AutoSize = True
        Me.labMean.Location = New System.Drawing.Point(10, 61)
        Me.labMean.Name = "labMean"
        Me.labMean.Size = New System.Drawing.Size(37, 13)
        Me.labMean.TabIndex = 5
        Me.labMean.Text = "Mean:"
        '
        'labMax
        '
        Me.labMax.AutoSize = True
        Me.labMax.Location = New System.Drawing.Point(10, 39)
        Me.labMax.Name = "labMax"
        Me.labMax.Size = New System.Drawing.Size(30, 13)
        Me.labMax.TabIndex = 4
        Me.labMax.Text = "Max:"
        '
        'labMin
        '
        Me.labMin.AutoSize = True
        Me.labMin.Location = New System.Drawing.Point(10, 17)
        Me.labMin.Name = "labMin"
        Me.labMin.Size = New System.Drawing.Size(27, 13)
        Me.labMin.TabIndex = 3
        Me.labMin.Text = "Min:"
        '
        'grAtt
        '
        Me.grAtt.Controls.Add(Me.labSQLStart)
        Me.grAtt.Controls.Add(Me.Button1)
        Me.grAtt.Controls.Add(Me.cmdExpression)
        Me.grAtt.Controls.Add(Me.txtExpression)
        Me.grAtt.Location = New System.Drawing.Point(9, 148)
        Me.grAtt.Name = "grAtt"
        Me.grAtt.Size = New System.Drawing.Size(292, 110)
        Me.grAtt.TabIndex = 52
        Me.grAtt.TabStop = False
        Me.grAtt.Text = "Attribute"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(248, 63)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(38, 21)
        Me.Button1.TabIndex = 22
        Me.Button1.Text = "Count"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'cmdExpression
        '
        Me.cmdExpression.Location = New System.Drawing.Point(248, 36)
        Me.cmdExpression.Name = "cmdExpression"
        Me.cmdExpression.Size = New System.Drawing.Size(38, 21)
        Me.cmdExpression.TabIndex = 21
        Me.cmdExpression.Text = "..."
        Me.cmdExpression.UseVisualStyleBackColor = True
        '
        'txtExpression
        '
        Me.txtExpression.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtExpression.Location = New System.Drawing.Point(11, 35)
        Me.txtExpression.Multiline = True
        Me.txtExpression.Name = "txtExpression"
        Me.txtExpression.Size = New System.Drawing.Size(231, 69)
        Me.txtExpression.TabIndex = 20
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.opCircularity)
        Me.GroupBox1.Controls.Add(Me.opThickness)
        Me.GroupBox1.Controls.Add(Me.opAttribute)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 93)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(292, 45)
        Me.GroupBox1.TabIndex = 51
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Eliminate based on"
        '
        'opCircularity
        '
        Me.opCircularity.AutoSize = True
        Me.opCircularity.Location = New System.Drawing.Point(210, 22)
        Me.opCircularity.Name = "opCircularity"
        Me.opCircularity.Size = New System.Drawing.Size(70, 17)
        Me.opCircularity.TabIndex = 24
        Me.opCircularity.Text = "Circularity"
        Me.opCircularity.UseVisualStyleBackColor = True
        '
        'opThickness
        '
        Me.opThickness.AutoSize = True
        Me.opThickness.Location = New System.Drawing.Point(103, 22)
        Me.opThickness.Name = "opThickness"
        Me.opThickness.Size = New System.Drawing.Size(102, 17)
        Me.opThickness.TabIndex = 23
        Me.opThickness.Text = "Linear thickness"
        Me.opThickness.UseVisualStyleBackColor = True
        '
        'opAttribute
        '
        Me.opAttribute.AutoSize = True
        Me.opAttribute.Checked = True
        Me.opAttribute.Location = New System.Drawing.Point(7, 22)
        Me.opAttribute.Name = "opAttribute"
        Me.opAttribute.Size = New System.Drawing.Size(95, 17)
        Me.opAttribute.TabIndex = 22
        Me.opAttribute.TabStop = True
        Me.opAttribute.Text = "Feature number"
        Me.opAttribute.UseVisualStyleBackColor = True
        '
        'txtResult
        '
        Me.txtResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtResult.Enabled = False
        Me.txtResult.Location = New System.Drawing.Point(20, 63)
        Me.txtResult.Name = "txtResult"
        Me.txtResult.Size = New System.Drawing.Size(252, 20)
        Me.txtResult.TabIndex = 16
        '
        'cmdResult
        '
        Me.cmdResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdResult.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdResult.Image = CType(resources.GetObject("cmdResult.Image"), System.Drawing.Image)
        Me.cmdResult.Location = New System.Drawing.Point(278, 61)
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
        Me.cmdInputLayer.Location = New System.Drawing.Point(278, 21)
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
        Me.Label2.Location = New System.Drawing.Point(17, 46)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Output layer:"
        '
        'cmbLay
        '
        Me.cmbLay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbLay.FormattingEnabled = True
        Me.cmbLay.Location = New System.Drawing.Point(20, 21)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.Size = New System.Drawing.Size(252, 21)
        Me.cmbLay.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Input layer:"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.helpBrowser)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(307, 445)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Help"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'helpBrowser
        '
        Me.helpBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.helpBrowser.Location = New System.Drawing.Point(3, 3)
        Me.helpBrowser.Margin = New System.Windows.Forms.Padding(0)
        Me.helpBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.helpBrowser.Name = "helpBrowser"
        Me.helpBrowser.Size = New System.Drawing.Size(301, 439)
        Me.helpBrowser.TabIndex = 29
        Me.helpBrowser.TabStop = False
        '
        'cmdFinish
        '
        Me.cmdFinish.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFinish.Enabled = False
        Me.cmdFinish.Location = New System.Drawing.Point(6, 504)
        Me.cmdFinish.Name = "cmdFinish"
        Me.cmdFinish.Size = New System.Drawing.Size(184, 22)
        Me.cmdFinish.TabIndex = 0
        Me.cmdFinish.Text = "Finish"
        Me.cmdFinish.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.AutoSize = True
        Me.cmdClose.Location = New System.Drawing.Point(196, 503)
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
        Me.labMessage.Location = New System.Drawing.Point(12, 479)
        Me.labMessage.Name = "labMessage"
        Me.labMessage.Size = New System.Drawing.Size(50, 13)
        Me.labMessage.TabIndex = 21
        Me.labMessage.Text = "Message"
        '
        'labSQLStart
        '
        Me.labSQLStart.AutoSize = True
        Me.labSQLStart.Location = New System.Drawing.Point(10, 19)
        Me.labSQLStart.Name = "labSQLStart"
        Me.labSQLStart.Size = New System.Drawing.Size(39, 13)
        Me.labSQLStart.TabIndex = 23
        Me.labSQLStart.Text = "Label3"
        '
        'EliminatePolygonsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(320, 528)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdFinish)
        Me.Controls.Add(Me.tabWiz)
        Me.Controls.Add(Me.labMessage)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "EliminatePolygonsWizard"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Eliminate Polygons"
        Me.tabWiz.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.grField.ResumeLayout(False)
        Me.grElimMethod.ResumeLayout(False)
        Me.grElimMethod.PerformLayout()
        Me.grRatio.ResumeLayout(False)
        Me.grRatio.PerformLayout()
        Me.grAtt.ResumeLayout(False)
        Me.grAtt.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tabWiz As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents cmdInputLayer As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbLay As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents cmdFinish As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents helpBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents cmdResult As System.Windows.Forms.Button
    Friend WithEvents txtResult As System.Windows.Forms.TextBox
    Friend WithEvents labMessage As System.Windows.Forms.Label
    Friend WithEvents cmbFields As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents opCircularity As System.Windows.Forms.RadioButton
    Friend WithEvents opThickness As System.Windows.Forms.RadioButton
    Friend WithEvents opAttribute As System.Windows.Forms.RadioButton
    Friend WithEvents grAtt As System.Windows.Forms.GroupBox
    Friend WithEvents cmdExpression As System.Windows.Forms.Button
    Friend WithEvents txtExpression As System.Windows.Forms.TextBox
    Friend WithEvents grRatio As System.Windows.Forms.GroupBox
    Friend WithEvents cmdRatio As System.Windows.Forms.Button
    Friend WithEvents labRatio As System.Windows.Forms.Label
    Friend WithEvents txtRatio As System.Windows.Forms.TextBox
    Friend WithEvents labMean As System.Windows.Forms.Label
    Friend WithEvents labMax As System.Windows.Forms.Label
    Friend WithEvents labMin As System.Windows.Forms.Label
    Friend WithEvents labSelected As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents grField As System.Windows.Forms.GroupBox
    Friend WithEvents grElimMethod As System.Windows.Forms.GroupBox
    Friend WithEvents opField As System.Windows.Forms.RadioButton
    Friend WithEvents opLongest As System.Windows.Forms.RadioButton
    Friend WithEvents opLargest As System.Windows.Forms.RadioButton
    Friend WithEvents labSQLStart As System.Windows.Forms.Label
End Class
