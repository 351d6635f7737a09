<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FlipPolylinesWizard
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
    'Для ее изменения  используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FlipPolylinesWizard))
        Me.tabWiz = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.picFlip = New System.Windows.Forms.PictureBox()
        Me.opStart7 = New System.Windows.Forms.RadioButton()
        Me.opStart5 = New System.Windows.Forms.RadioButton()
        Me.opStart4 = New System.Windows.Forms.RadioButton()
        Me.opStart6 = New System.Windows.Forms.RadioButton()
        Me.opStart3 = New System.Windows.Forms.RadioButton()
        Me.opStart2 = New System.Windows.Forms.RadioButton()
        Me.opStart1 = New System.Windows.Forms.RadioButton()
        Me.opStart0 = New System.Windows.Forms.RadioButton()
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
        CType(Me.picFlip, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.tabWiz.Size = New System.Drawing.Size(318, 379)
        Me.tabWiz.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.AutoScroll = True
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.picFlip)
        Me.TabPage1.Controls.Add(Me.opStart7)
        Me.TabPage1.Controls.Add(Me.opStart5)
        Me.TabPage1.Controls.Add(Me.opStart4)
        Me.TabPage1.Controls.Add(Me.opStart6)
        Me.TabPage1.Controls.Add(Me.opStart3)
        Me.TabPage1.Controls.Add(Me.opStart2)
        Me.TabPage1.Controls.Add(Me.opStart1)
        Me.TabPage1.Controls.Add(Me.opStart0)
        Me.TabPage1.Controls.Add(Me.txtResult)
        Me.TabPage1.Controls.Add(Me.cmdResult)
        Me.TabPage1.Controls.Add(Me.cmdInputLayer)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.cmbLay)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(310, 353)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Основные параметры"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(21, 136)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(165, 13)
        Me.Label3.TabIndex = 37
        Me.Label3.Text = "Начало выходной полилинии:"
        '
        'picFlip
        '
        Me.picFlip.Image = Global.App.ButtonImages.flip_ll
        Me.picFlip.Location = New System.Drawing.Point(80, 182)
        Me.picFlip.Name = "picFlip"
        Me.picFlip.Size = New System.Drawing.Size(124, 102)
        Me.picFlip.TabIndex = 36
        Me.picFlip.TabStop = False
        '
        'opStart7
        '
        Me.opStart7.AutoSize = True
        Me.opStart7.Location = New System.Drawing.Point(210, 223)
        Me.opStart7.Name = "opStart7"
        Me.opStart7.Size = New System.Drawing.Size(46, 17)
        Me.opStart7.TabIndex = 35
        Me.opStart7.Text = "Сева"
        Me.opStart7.UseVisualStyleBackColor = True
        '
        'opStart5
        '
        Me.opStart5.AutoSize = True
        Me.opStart5.Location = New System.Drawing.Point(128, 290)
        Me.opStart5.Name = "opStart5"
        Me.opStart5.Size = New System.Drawing.Size(53, 17)
        Me.opStart5.TabIndex = 34
        Me.opStart5.Text = "Снизу"
        Me.opStart5.UseVisualStyleBackColor = True
        '
        'opStart4
        '
        Me.opStart4.AutoSize = True
        Me.opStart4.Location = New System.Drawing.Point(128, 159)
        Me.opStart4.Name = "opStart4"
        Me.opStart4.Size = New System.Drawing.Size(51, 17)
        Me.opStart4.TabIndex = 33
        Me.opStart4.Text = "Сверху"
        Me.opStart4.UseVisualStyleBackColor = True
        '
        'opStart6
        '
        Me.opStart6.AutoSize = True
        Me.opStart6.Location = New System.Drawing.Point(24, 223)
        Me.opStart6.Name = "opStart6"
        Me.opStart6.Size = New System.Drawing.Size(50, 17)
        Me.opStart6.TabIndex = 32
        Me.opStart6.Text = "Слева"
        Me.opStart6.UseVisualStyleBackColor = True
        '
        'opStart3
        '
        Me.opStart3.AutoSize = True
        Me.opStart3.Location = New System.Drawing.Point(210, 290)
        Me.opStart3.Name = "opStart3"
        Me.opStart3.Size = New System.Drawing.Size(77, 17)
        Me.opStart3.TabIndex = 31
        Me.opStart3.Text = "Справа-снизу"
        Me.opStart3.UseVisualStyleBackColor = True
        '
        'opStart2
        '
        Me.opStart2.AutoSize = True
        Me.opStart2.Location = New System.Drawing.Point(210, 159)
        Me.opStart2.Name = "opStart2"
        Me.opStart2.Size = New System.Drawing.Size(75, 17)
        Me.opStart2.TabIndex = 30
        Me.opStart2.Text = "Справа-сверху"
        Me.opStart2.UseVisualStyleBackColor = True
        '
        'opStart1
        '
        Me.opStart1.AutoSize = True
        Me.opStart1.Checked = True
        Me.opStart1.Location = New System.Drawing.Point(24, 290)
        Me.opStart1.Name = "opStart1"
        Me.opStart1.Size = New System.Drawing.Size(81, 17)
        Me.opStart1.TabIndex = 29
        Me.opStart1.TabStop = True
        Me.opStart1.Text = "Слева-снизу"
        Me.opStart1.UseVisualStyleBackColor = True
        '
        'opStart0
        '
        Me.opStart0.AutoSize = True
        Me.opStart0.Location = New System.Drawing.Point(24, 159)
        Me.opStart0.Name = "opStart0"
        Me.opStart0.Size = New System.Drawing.Size(79, 17)
        Me.opStart0.TabIndex = 28
        Me.opStart0.Text = "Слева-сверху"
        Me.opStart0.UseVisualStyleBackColor = True
        '
        'txtResult
        '
        Me.txtResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtResult.Enabled = False
        Me.txtResult.Location = New System.Drawing.Point(20, 98)
        Me.txtResult.Name = "txtResult"
        Me.txtResult.Size = New System.Drawing.Size(238, 20)
        Me.txtResult.TabIndex = 16
        '
        'cmdResult
        '
        Me.cmdResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdResult.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdResult.Image = CType(resources.GetObject("cmdResult.Image"), System.Drawing.Image)
        Me.cmdResult.Location = New System.Drawing.Point(264, 95)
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
        Me.cmdInputLayer.Location = New System.Drawing.Point(264, 43)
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
        Me.Label2.Location = New System.Drawing.Point(17, 81)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Результат:"
        '
        'cmbLay
        '
        Me.cmbLay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbLay.FormattingEnabled = True
        Me.cmbLay.Location = New System.Drawing.Point(20, 45)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.Size = New System.Drawing.Size(238, 21)
        Me.cmbLay.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Исходный:"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.helpBrowser)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(310, 353)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Справка"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'helpBrowser
        '
        Me.helpBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.helpBrowser.Location = New System.Drawing.Point(3, 3)
        Me.helpBrowser.Margin = New System.Windows.Forms.Padding(0)
        Me.helpBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.helpBrowser.Name = "helpBrowser"
        Me.helpBrowser.Size = New System.Drawing.Size(304, 347)
        Me.helpBrowser.TabIndex = 29
        Me.helpBrowser.TabStop = False
        '
        'cmdFinish
        '
        Me.cmdFinish.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFinish.Enabled = False
        Me.cmdFinish.Location = New System.Drawing.Point(6, 417)
        Me.cmdFinish.Name = "cmdFinish"
        Me.cmdFinish.Size = New System.Drawing.Size(187, 22)
        Me.cmdFinish.TabIndex = 0
        Me.cmdFinish.Text = "Выполнить"
        Me.cmdFinish.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.AutoSize = True
        Me.cmdClose.Location = New System.Drawing.Point(199, 416)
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
        Me.labMessage.Location = New System.Drawing.Point(12, 388)
        Me.labMessage.Name = "labMessage"
        Me.labMessage.Size = New System.Drawing.Size(50, 13)
        Me.labMessage.TabIndex = 23
        Me.labMessage.Text = "Сообщен"
        '
        'FlipPolylinesWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(323, 441)
        Me.Controls.Add(Me.labMessage)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdFinish)
        Me.Controls.Add(Me.tabWiz)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "FlipPolylinesWizard"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Справка"
        Me.tabWiz.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.picFlip, System.ComponentModel.ISupportInitialize).EndInit()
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
    Friend WithEvents Label3 As Label
    Friend WithEvents picFlip As PictureBox
    Friend WithEvents opStart7 As RadioButton
    Friend WithEvents opStart5 As RadioButton
    Friend WithEvents opStart4 As RadioButton
    Friend WithEvents opStart6 As RadioButton
    Friend WithEvents opStart3 As RadioButton
    Friend WithEvents opStart2 As RadioButton
    Friend WithEvents opStart1 As RadioButton
    Friend WithEvents opStart0 As RadioButton
End Class
