<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateTilesWizard
	Inherits System.Windows.Forms.Form

	'Форма переопределяет dispose для очистки списка компонентов.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		' Base disposal sits in Finally so the form is torn down even if disposing the container
		' throws. The container is disposed only on an explicit Dispose, never from the finalizer.
		Try
			' InitializeComponent here never assigns components, so the Nothing check keeps
			' Dispose from failing when no container was ever set.
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			' Base Form disposal also disposes child controls, which covers every control built in
			' InitializeComponent, since each one is added to the form or to one of its
			' containers.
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CreateTilesWizard))
		Me.tabWiz = New System.Windows.Forms.TabControl()
		Me.TabPage1 = New System.Windows.Forms.TabPage()
		Me.GroupBox1 = New System.Windows.Forms.GroupBox()
		Me.picShape = New System.Windows.Forms.PictureBox()
		Me.opPointy = New System.Windows.Forms.RadioButton()
		Me.opFlat = New System.Windows.Forms.RadioButton()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.cmbSizeRepresents = New System.Windows.Forms.ComboBox()
		Me.txtSizeX = New System.Windows.Forms.TextBox()
		Me.grType = New System.Windows.Forms.GroupBox()
		Me.txtMaxY = New System.Windows.Forms.TextBox()
		Me.txtMaxX = New System.Windows.Forms.TextBox()
		Me.txtMinY = New System.Windows.Forms.TextBox()
		Me.txtMinX = New System.Windows.Forms.TextBox()
		Me.labMaxY = New System.Windows.Forms.Label()
		Me.labMaxX = New System.Windows.Forms.Label()
		Me.labMinY = New System.Windows.Forms.Label()
		Me.labMinX = New System.Windows.Forms.Label()
		Me.opOrigin = New System.Windows.Forms.RadioButton()
		Me.opExtents = New System.Windows.Forms.RadioButton()
		Me.chkRefLayer = New System.Windows.Forms.CheckBox()
		Me.grRefLayer = New System.Windows.Forms.GroupBox()
		Me.cmdInputLayer = New System.Windows.Forms.Button()
		Me.cmbLay = New System.Windows.Forms.ComboBox()
		Me.labSizeX = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.lblUnits = New System.Windows.Forms.Label()
		Me.txtResult = New System.Windows.Forms.TextBox()
		Me.cmbShape = New System.Windows.Forms.ComboBox()
		Me.cmdResult = New System.Windows.Forms.Button()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.TabPage2 = New System.Windows.Forms.TabPage()
		Me.helpBrowser = New System.Windows.Forms.WebBrowser()
		Me.cmdFinish = New System.Windows.Forms.Button()
		Me.cmdClose = New System.Windows.Forms.Button()
		Me.labMessage = New System.Windows.Forms.Label()
		Me.tabWiz.SuspendLayout()
		Me.TabPage1.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		CType(Me.picShape, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.grType.SuspendLayout()
		Me.grRefLayer.SuspendLayout()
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
		Me.tabWiz.Size = New System.Drawing.Size(314, 517)
		Me.tabWiz.TabIndex = 0
		'
		'TabPage1
		'
		Me.TabPage1.AutoScroll = True
		Me.TabPage1.Controls.Add(Me.GroupBox1)
		Me.TabPage1.Controls.Add(Me.Label1)
		Me.TabPage1.Controls.Add(Me.cmbSizeRepresents)
		Me.TabPage1.Controls.Add(Me.txtSizeX)
		Me.TabPage1.Controls.Add(Me.grType)
		Me.TabPage1.Controls.Add(Me.chkRefLayer)
		Me.TabPage1.Controls.Add(Me.grRefLayer)
		Me.TabPage1.Controls.Add(Me.labSizeX)
		Me.TabPage1.Controls.Add(Me.Label3)
		Me.TabPage1.Controls.Add(Me.lblUnits)
		Me.TabPage1.Controls.Add(Me.txtResult)
		Me.TabPage1.Controls.Add(Me.cmbShape)
		Me.TabPage1.Controls.Add(Me.cmdResult)
		Me.TabPage1.Controls.Add(Me.Label2)
		Me.TabPage1.Location = New System.Drawing.Point(4, 22)
		Me.TabPage1.Name = "TabPage1"
		Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
		Me.TabPage1.Size = New System.Drawing.Size(306, 491)
		Me.TabPage1.TabIndex = 0
		Me.TabPage1.Text = "Аргументы"
		Me.TabPage1.UseVisualStyleBackColor = True
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.picShape)
		Me.GroupBox1.Controls.Add(Me.opPointy)
		Me.GroupBox1.Controls.Add(Me.opFlat)
		Me.GroupBox1.Location = New System.Drawing.Point(9, 113)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(291, 81)
		Me.GroupBox1.TabIndex = 48
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Форма"
		'
		'picShape
		'
		Me.picShape.Image = Global.App.ButtonImages.hex_flat
		Me.picShape.Location = New System.Drawing.Point(17, 38)
		Me.picShape.Name = "picShape"
		Me.picShape.Size = New System.Drawing.Size(249, 43)
		Me.picShape.TabIndex = 3
		Me.picShape.TabStop = False
		'
		'opPointy
		'
		Me.opPointy.AutoSize = True
		Me.opPointy.Location = New System.Drawing.Point(160, 15)
		Me.opPointy.Name = "opPointy"
		Me.opPointy.Size = New System.Drawing.Size(54, 17)
		Me.opPointy.TabIndex = 1
		Me.opPointy.Text = "Угол"
		Me.opPointy.UseVisualStyleBackColor = True
		'
		'opFlat
		'
		Me.opFlat.AutoSize = True
		Me.opFlat.Checked = True
		Me.opFlat.Location = New System.Drawing.Point(39, 15)
		Me.opFlat.Name = "opFlat"
		Me.opFlat.Size = New System.Drawing.Size(42, 17)
		Me.opFlat.TabIndex = 0
		Me.opFlat.TabStop = True
		Me.opFlat.Text = "Бок"
		Me.opFlat.UseVisualStyleBackColor = True
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Location = New System.Drawing.Point(17, 89)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(84, 13)
		Me.Label1.TabIndex = 47
		Me.Label1.Text = "Размер отвечает"
		'
		'cmbSizeRepresents
		'
		Me.cmbSizeRepresents.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.cmbSizeRepresents.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbSizeRepresents.FormattingEnabled = True
		Me.cmbSizeRepresents.Location = New System.Drawing.Point(116, 86)
		Me.cmbSizeRepresents.Name = "cmbSizeRepresents"
		Me.cmbSizeRepresents.Size = New System.Drawing.Size(138, 21)
		Me.cmbSizeRepresents.TabIndex = 46
		'
		'txtSizeX
		'
		Me.txtSizeX.Location = New System.Drawing.Point(116, 200)
		Me.txtSizeX.Name = "txtSizeX"
		Me.txtSizeX.Size = New System.Drawing.Size(77, 20)
		Me.txtSizeX.TabIndex = 45
		Me.txtSizeX.Text = "0"
		Me.txtSizeX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'grType
		'
		Me.grType.Controls.Add(Me.txtMaxY)
		Me.grType.Controls.Add(Me.txtMaxX)
		Me.grType.Controls.Add(Me.txtMinY)
		Me.grType.Controls.Add(Me.txtMinX)
		Me.grType.Controls.Add(Me.labMaxY)
		Me.grType.Controls.Add(Me.labMaxX)
		Me.grType.Controls.Add(Me.labMinY)
		Me.grType.Controls.Add(Me.labMinX)
		Me.grType.Controls.Add(Me.opOrigin)
		Me.grType.Controls.Add(Me.opExtents)
		Me.grType.Location = New System.Drawing.Point(9, 314)
		Me.grType.Name = "grType"
		Me.grType.Size = New System.Drawing.Size(291, 171)
		Me.grType.TabIndex = 44
		Me.grType.TabStop = False
		Me.grType.Text = "Тип координат"
		'
		'txtMaxY
		'
		Me.txtMaxY.Location = New System.Drawing.Point(132, 143)
		Me.txtMaxY.Name = "txtMaxY"
		Me.txtMaxY.Size = New System.Drawing.Size(153, 20)
		Me.txtMaxY.TabIndex = 48
		Me.txtMaxY.Text = "0"
		Me.txtMaxY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtMaxX
		'
		Me.txtMaxX.Location = New System.Drawing.Point(132, 112)
		Me.txtMaxX.Name = "txtMaxX"
		Me.txtMaxX.Size = New System.Drawing.Size(153, 20)
		Me.txtMaxX.TabIndex = 47
		Me.txtMaxX.Text = "0"
		Me.txtMaxX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtMinY
		'
		Me.txtMinY.Location = New System.Drawing.Point(132, 81)
		Me.txtMinY.Name = "txtMinY"
		Me.txtMinY.Size = New System.Drawing.Size(153, 20)
		Me.txtMinY.TabIndex = 46
		Me.txtMinY.Text = "0"
		Me.txtMinY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtMinX
		'
		Me.txtMinX.Location = New System.Drawing.Point(132, 50)
		Me.txtMinX.Name = "txtMinX"
		Me.txtMinX.Size = New System.Drawing.Size(153, 20)
		Me.txtMinX.TabIndex = 45
		Me.txtMinX.Text = "0"
		Me.txtMinX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'labMaxY
		'
		Me.labMaxY.AutoSize = True
		Me.labMaxY.Location = New System.Drawing.Point(14, 146)
		Me.labMaxY.Name = "labMaxY"
		Me.labMaxY.Size = New System.Drawing.Size(37, 13)
		Me.labMaxY.TabIndex = 44
		Me.labMaxY.Text = "Верхняя"
		'
		'labMaxX
		'
		Me.labMaxX.AutoSize = True
		Me.labMaxX.Location = New System.Drawing.Point(14, 115)
		Me.labMaxX.Name = "labMaxX"
		Me.labMaxX.Size = New System.Drawing.Size(37, 13)
		Me.labMaxX.TabIndex = 43
		Me.labMaxX.Text = "Правая"
		'
		'labMinY
		'
		Me.labMinY.AutoSize = True
		Me.labMinY.Location = New System.Drawing.Point(14, 84)
		Me.labMinY.Name = "labMinY"
		Me.labMinY.Size = New System.Drawing.Size(34, 13)
		Me.labMinY.TabIndex = 42
		Me.labMinY.Text = "Нижняя"
		'
		'labMinX
		'
		Me.labMinX.AutoSize = True
		Me.labMinX.Location = New System.Drawing.Point(14, 53)
		Me.labMinX.Name = "labMinX"
		Me.labMinX.Size = New System.Drawing.Size(34, 13)
		Me.labMinX.TabIndex = 41
		Me.labMinX.Text = "Левая"
		'
		'opOrigin
		'
		Me.opOrigin.AutoSize = True
		Me.opOrigin.Location = New System.Drawing.Point(157, 19)
		Me.opOrigin.Name = "opOrigin"
		Me.opOrigin.Size = New System.Drawing.Size(52, 17)
		Me.opOrigin.TabIndex = 1
		Me.opOrigin.Text = "Точка"
		Me.opOrigin.UseVisualStyleBackColor = True
		'
		'opExtents
		'
		Me.opExtents.AutoSize = True
		Me.opExtents.Checked = True
		Me.opExtents.Location = New System.Drawing.Point(11, 19)
		Me.opExtents.Name = "opExtents"
		Me.opExtents.Size = New System.Drawing.Size(60, 17)
		Me.opExtents.TabIndex = 0
		Me.opExtents.TabStop = True
		Me.opExtents.Text = "Экстент"
		Me.opExtents.UseVisualStyleBackColor = True
		'
		'chkRefLayer
		'
		Me.chkRefLayer.AutoSize = True
		Me.chkRefLayer.Checked = True
		Me.chkRefLayer.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkRefLayer.Location = New System.Drawing.Point(17, 235)
		Me.chkRefLayer.Name = "chkRefLayer"
		Me.chkRefLayer.Size = New System.Drawing.Size(118, 17)
		Me.chkRefLayer.TabIndex = 43
		Me.chkRefLayer.Text = "usereflayerreference"
		Me.chkRefLayer.UseVisualStyleBackColor = True
		'
		'grRefLayer
		'
		Me.grRefLayer.Controls.Add(Me.cmdInputLayer)
		Me.grRefLayer.Controls.Add(Me.cmbLay)
		Me.grRefLayer.Location = New System.Drawing.Point(9, 261)
		Me.grRefLayer.Name = "grRefLayer"
		Me.grRefLayer.Size = New System.Drawing.Size(291, 47)
		Me.grRefLayer.TabIndex = 42
		Me.grRefLayer.TabStop = False
		Me.grRefLayer.Text = "Слой"
		'
		'cmdInputLayer
		'
		Me.cmdInputLayer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdInputLayer.Image = CType(resources.GetObject("cmdInputLayer.Image"), System.Drawing.Image)
		Me.cmdInputLayer.Location = New System.Drawing.Point(262, 19)
		Me.cmdInputLayer.MaximumSize = New System.Drawing.Size(23, 23)
		Me.cmdInputLayer.MinimumSize = New System.Drawing.Size(23, 23)
		Me.cmdInputLayer.Name = "cmdInputLayer"
		Me.cmdInputLayer.Size = New System.Drawing.Size(23, 23)
		Me.cmdInputLayer.TabIndex = 10
		Me.cmdInputLayer.UseVisualStyleBackColor = True
		'
		'cmbLay
		'
		Me.cmbLay.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.cmbLay.FormattingEnabled = True
		Me.cmbLay.Location = New System.Drawing.Point(11, 19)
		Me.cmbLay.Name = "cmbLay"
		Me.cmbLay.Size = New System.Drawing.Size(234, 21)
		Me.cmbLay.TabIndex = 1
		'
		'labSizeX
		'
		Me.labSizeX.AutoSize = True
		Me.labSizeX.Location = New System.Drawing.Point(17, 203)
		Me.labSizeX.Name = "labSizeX"
		Me.labSizeX.Size = New System.Drawing.Size(47, 13)
		Me.labSizeX.TabIndex = 39
		Me.labSizeX.Text = "Размер:"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Location = New System.Drawing.Point(17, 62)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(51, 13)
		Me.Label3.TabIndex = 38
		Me.Label3.Text = "Форма:"
		'
		'lblUnits
		'
		Me.lblUnits.AutoSize = True
		Me.lblUnits.Location = New System.Drawing.Point(221, 203)
		Me.lblUnits.Name = "lblUnits"
		Me.lblUnits.Size = New System.Drawing.Size(33, 13)
		Me.lblUnits.TabIndex = 37
		Me.lblUnits.Text = "Ед.зм."
		'
		'txtResult
		'
		Me.txtResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.txtResult.Enabled = False
		Me.txtResult.Location = New System.Drawing.Point(20, 24)
		Me.txtResult.Name = "txtResult"
		Me.txtResult.Size = New System.Drawing.Size(234, 20)
		Me.txtResult.TabIndex = 16
		'
		'cmbShape
		'
		Me.cmbShape.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.cmbShape.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbShape.FormattingEnabled = True
		Me.cmbShape.Location = New System.Drawing.Point(116, 59)
		Me.cmbShape.Name = "cmbShape"
		Me.cmbShape.Size = New System.Drawing.Size(138, 21)
		Me.cmbShape.TabIndex = 25
		'
		'cmdResult
		'
		Me.cmdResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdResult.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
		Me.cmdResult.Image = CType(resources.GetObject("cmdResult.Image"), System.Drawing.Image)
		Me.cmdResult.Location = New System.Drawing.Point(271, 21)
		Me.cmdResult.MaximumSize = New System.Drawing.Size(23, 23)
		Me.cmdResult.MinimumSize = New System.Drawing.Size(23, 23)
		Me.cmdResult.Name = "cmdResult"
		Me.cmdResult.Size = New System.Drawing.Size(23, 23)
		Me.cmdResult.TabIndex = 14
		Me.cmdResult.UseVisualStyleBackColor = True
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Location = New System.Drawing.Point(17, 7)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(68, 13)
		Me.Label2.TabIndex = 2
		Me.Label2.Text = "Выходной:"
		'
		'TabPage2
		'
		Me.TabPage2.Controls.Add(Me.helpBrowser)
		Me.TabPage2.Location = New System.Drawing.Point(4, 22)
		Me.TabPage2.Name = "TabPage2"
		Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
		Me.TabPage2.Size = New System.Drawing.Size(306, 491)
		Me.TabPage2.TabIndex = 1
		Me.TabPage2.Text = "Помощь"
		Me.TabPage2.UseVisualStyleBackColor = True
		'
		'helpBrowser
		'
		Me.helpBrowser.Dock = System.Windows.Forms.DockStyle.Fill
		Me.helpBrowser.Location = New System.Drawing.Point(3, 3)
		Me.helpBrowser.Margin = New System.Windows.Forms.Padding(0)
		Me.helpBrowser.MinimumSize = New System.Drawing.Size(20, 20)
		Me.helpBrowser.Name = "helpBrowser"
		Me.helpBrowser.Size = New System.Drawing.Size(300, 485)
		Me.helpBrowser.TabIndex = 29
		Me.helpBrowser.TabStop = False
		'
		'cmdFinish
		'
		Me.cmdFinish.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdFinish.Enabled = False
		Me.cmdFinish.Location = New System.Drawing.Point(6, 551)
		Me.cmdFinish.Name = "cmdFinish"
		Me.cmdFinish.Size = New System.Drawing.Size(183, 22)
		Me.cmdFinish.TabIndex = 0
		Me.cmdFinish.Text = "Готово"
		Me.cmdFinish.UseVisualStyleBackColor = True
		'
		'cmdClose
		'
		Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdClose.AutoSize = True
		Me.cmdClose.Location = New System.Drawing.Point(195, 550)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.Size = New System.Drawing.Size(121, 23)
		Me.cmdClose.TabIndex = 1
		Me.cmdClose.Text = "Закрыть"
		Me.cmdClose.UseVisualStyleBackColor = True
		'
		'labMessage
		'
		Me.labMessage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.labMessage.AutoSize = True
		Me.labMessage.BackColor = System.Drawing.SystemColors.HighlightText
		Me.labMessage.ForeColor = System.Drawing.Color.Red
		Me.labMessage.Location = New System.Drawing.Point(12, 526)
		Me.labMessage.Name = "labMessage"
		Me.labMessage.Size = New System.Drawing.Size(50, 13)
		Me.labMessage.TabIndex = 21
		Me.labMessage.Text = "Сообщение"
		'
		'CreateTilesWizard
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.ClientSize = New System.Drawing.Size(319, 575)
		Me.Controls.Add(Me.cmdClose)
		Me.Controls.Add(Me.cmdFinish)
		Me.Controls.Add(Me.tabWiz)
		Me.Controls.Add(Me.labMessage)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(335, 300)
		Me.Name = "CreateTilesWizard"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.Text = "Создать сетку"
		Me.tabWiz.ResumeLayout(False)
		Me.TabPage1.ResumeLayout(False)
		Me.TabPage1.PerformLayout()
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		CType(Me.picShape, System.ComponentModel.ISupportInitialize).EndInit()
		Me.grType.ResumeLayout(False)
		Me.grType.PerformLayout()
		Me.grRefLayer.ResumeLayout(False)
		Me.TabPage2.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	''' <summary>
	''' These fields must stay WithEvents because the Handles clauses in the code file bind to them.
	''' Dropping the modifier breaks those handlers at compile time.
	''' </summary>
	Friend WithEvents tabWiz As System.Windows.Forms.TabControl
	Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
	Friend WithEvents cmdInputLayer As System.Windows.Forms.Button
	Friend WithEvents Label2 As System.Windows.Forms.Label
	''' <summary>
	''' cmbLay keeps the default DropDown style, unlike the DropDownList combos cmbShape and
	''' cmbSizeRepresents, so its text can be typed as well as picked.
	''' </summary>
	Friend WithEvents cmbLay As System.Windows.Forms.ComboBox
	Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
	''' <summary>
	''' cmdFinish starts disabled, so it becomes clickable only after code sets Enabled.
	''' </summary>
	Friend WithEvents cmdFinish As System.Windows.Forms.Button
	Friend WithEvents cmdClose As System.Windows.Forms.Button
	Friend WithEvents helpBrowser As System.Windows.Forms.WebBrowser
	Friend WithEvents cmdResult As System.Windows.Forms.Button
	''' <summary>
	''' txtResult is disabled, so its value can be filled only from code, not typed by the user.
	''' </summary>
	Friend WithEvents txtResult As System.Windows.Forms.TextBox
	''' <summary>
	''' labMessage sits on the form below tabWiz rather than on a tab page, so its red text stays
	''' visible whichever tab is shown.
	''' </summary>
	Friend WithEvents labMessage As System.Windows.Forms.Label
	Friend WithEvents cmbShape As System.Windows.Forms.ComboBox
	Friend WithEvents lblUnits As System.Windows.Forms.Label
	Friend WithEvents grType As System.Windows.Forms.GroupBox
	Friend WithEvents txtMaxY As System.Windows.Forms.TextBox
	Friend WithEvents txtMaxX As System.Windows.Forms.TextBox
	Friend WithEvents txtMinY As System.Windows.Forms.TextBox
	Friend WithEvents txtMinX As System.Windows.Forms.TextBox
	Friend WithEvents labMaxY As System.Windows.Forms.Label
	Friend WithEvents labMaxX As System.Windows.Forms.Label
	Friend WithEvents labMinY As System.Windows.Forms.Label
	Friend WithEvents labMinX As System.Windows.Forms.Label
	Friend WithEvents opOrigin As System.Windows.Forms.RadioButton
	''' <summary>
	''' opExtents starts checked, and all four min and max boxes start at "0".
	''' </summary>
	Friend WithEvents opExtents As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' chkRefLayer starts checked; grRefLayer is a sibling rather than a child of it, so any link
    ''' between the two has to come from code.
    ''' </summary>
    Friend WithEvents chkRefLayer As System.Windows.Forms.CheckBox
    Friend WithEvents grRefLayer As System.Windows.Forms.GroupBox
    Friend WithEvents labSizeX As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSizeX As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbSizeRepresents As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The designer image, hex_flat, matches the defaults: opFlat checked and the hextile shape
    ''' chosen in the constructor.
    ''' </summary>
    Friend WithEvents picShape As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' opPointy and opFlat share GroupBox1, so checking one unchecks the other; opFlat is the
    ''' checked default.
    ''' </summary>
    Friend WithEvents opPointy As System.Windows.Forms.RadioButton
    Friend WithEvents opFlat As System.Windows.Forms.RadioButton
End Class
