<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ODMatrixWizard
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
    Private components As System.ComponentModel.IContainer

    'Обязательная для конструктора форм Windows Forms
    'Может быть изменена в конструкторе форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ODMatrixWizard))
        Me.tabWiz = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.cmbBarrierDirection = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Direction = New System.Windows.Forms.Label()
        Me.txtCutOff = New System.Windows.Forms.TextBox()
        Me.cmdSelectBarrier = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.opDetail = New System.Windows.Forms.RadioButton()
        Me.opStraight = New System.Windows.Forms.RadioButton()
        Me.cmbBarrier = New System.Windows.Forms.ComboBox()
        Me.cmdDestinationLayer = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmbDestinationLay = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtTolerance = New System.Windows.Forms.TextBox()
        Me.cmdResult = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtInputNetwork = New System.Windows.Forms.TextBox()
        Me.cmdInputNetwork = New System.Windows.Forms.Button()
        Me.cmdOriginLayer = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbOriginLay = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.helpBrowser = New System.Windows.Forms.WebBrowser()
        Me.cmdFinish = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.labMessage = New System.Windows.Forms.Label()
        Me.tabWiz.SuspendLayout()
        Me.TabPage1.SuspendLayout()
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
        Me.tabWiz.Size = New System.Drawing.Size(315, 485)
        Me.tabWiz.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.AutoScroll = True
        Me.TabPage1.Controls.Add(Me.cmbBarrierDirection)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.Direction)
        Me.TabPage1.Controls.Add(Me.txtCutOff)
        Me.TabPage1.Controls.Add(Me.cmdSelectBarrier)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.cmbBarrier)
        Me.TabPage1.Controls.Add(Me.cmdDestinationLayer)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.cmbDestinationLay)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.txtResult)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.txtTolerance)
        Me.TabPage1.Controls.Add(Me.cmdResult)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.txtInputNetwork)
        Me.TabPage1.Controls.Add(Me.cmdInputNetwork)
        Me.TabPage1.Controls.Add(Me.cmdOriginLayer)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.cmbOriginLay)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(307, 459)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Проекция"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'cmbBarrierDirection
        '
        Me.cmbBarrierDirection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbBarrierDirection.FormattingEnabled = True
        Me.cmbBarrierDirection.Location = New System.Drawing.Point(130, 309)
        Me.cmbBarrierDirection.Name = "cmbBarrierDirection"
        Me.cmbBarrierDirection.Size = New System.Drawing.Size(125, 21)
        Me.cmbBarrierDirection.TabIndex = 64
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(17, 428)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(85, 13)
        Me.Label6.TabIndex = 60
        Me.Label6.Text = "Радиус поиска"
        '
        'Direction
        '
        Me.Direction.AutoSize = True
        Me.Direction.Location = New System.Drawing.Point(17, 312)
        Me.Direction.Name = "Direction"
        Me.Direction.Size = New System.Drawing.Size(107, 13)
        Me.Direction.TabIndex = 63
        Me.Direction.Text = "Направление блок."
        '
        'txtCutOff
        '
        Me.txtCutOff.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCutOff.BackColor = System.Drawing.SystemColors.Window
        Me.txtCutOff.Location = New System.Drawing.Point(130, 425)
        Me.txtCutOff.Name = "txtCutOff"
        Me.txtCutOff.Size = New System.Drawing.Size(125, 20)
        Me.txtCutOff.TabIndex = 59
        Me.txtCutOff.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmdSelectBarrier
        '
        Me.cmdSelectBarrier.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSelectBarrier.Image = CType(resources.GetObject("cmdSelectBarrier.Image"), System.Drawing.Image)
        Me.cmdSelectBarrier.Location = New System.Drawing.Point(267, 271)
        Me.cmdSelectBarrier.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdSelectBarrier.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdSelectBarrier.Name = "cmdSelectBarrier"
        Me.cmdSelectBarrier.Size = New System.Drawing.Size(23, 23)
        Me.cmdSelectBarrier.TabIndex = 62
        Me.cmdSelectBarrier.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.opDetail)
        Me.GroupBox1.Controls.Add(Me.opStraight)
        Me.GroupBox1.Location = New System.Drawing.Point(20, 340)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(235, 69)
        Me.GroupBox1.TabIndex = 58
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Правила выполнения проверки"
        '
        'opDetail
        '
        Me.opDetail.AutoSize = True
        Me.opDetail.Checked = True
        Me.opDetail.Location = New System.Drawing.Point(11, 42)
        Me.opDetail.Name = "opDetail"
        Me.opDetail.Size = New System.Drawing.Size(187, 17)
        Me.opDetail.TabIndex = 1
        Me.opDetail.TabStop = True
        Me.opDetail.Text = "Вычисление через узлы сетей"
        Me.opDetail.UseVisualStyleBackColor = True
        '
        'opStraight
        '
        Me.opStraight.AutoSize = True
        Me.opStraight.Location = New System.Drawing.Point(11, 19)
        Me.opStraight.Name = "opStraight"
        Me.opStraight.Size = New System.Drawing.Size(162, 17)
        Me.opStraight.TabIndex = 0
        Me.opStraight.Text = "Вычисление по прямой"
        Me.opStraight.UseVisualStyleBackColor = True
        '
        'cmbBarrier
        '
        Me.cmbBarrier.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbBarrier.FormattingEnabled = True
        Me.cmbBarrier.Location = New System.Drawing.Point(20, 271)
        Me.cmbBarrier.Name = "cmbBarrier"
        Me.cmbBarrier.Size = New System.Drawing.Size(235, 21)
        Me.cmbBarrier.TabIndex = 61
        '
        'cmdDestinationLayer
        '
        Me.cmdDestinationLayer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDestinationLayer.Image = CType(resources.GetObject("cmdDestinationLayer.Image"), System.Drawing.Image)
        Me.cmdDestinationLayer.Location = New System.Drawing.Point(267, 135)
        Me.cmdDestinationLayer.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdDestinationLayer.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdDestinationLayer.Name = "cmdDestinationLayer"
        Me.cmdDestinationLayer.Size = New System.Drawing.Size(23, 23)
        Me.cmdDestinationLayer.TabIndex = 57
        Me.cmdDestinationLayer.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(17, 255)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(103, 13)
        Me.Label7.TabIndex = 60
        Me.Label7.Text = "Барьерные объекты"
        '
        'cmbDestinationLay
        '
        Me.cmbDestinationLay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDestinationLay.FormattingEnabled = True
        Me.cmbDestinationLay.Location = New System.Drawing.Point(20, 135)
        Me.cmbDestinationLay.Name = "cmbDestinationLay"
        Me.cmbDestinationLay.Size = New System.Drawing.Size(235, 21)
        Me.cmbDestinationLay.TabIndex = 56
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(17, 119)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(121, 13)
        Me.Label4.TabIndex = 55
        Me.Label4.Text = "Точечный слой-цели"
        '
        'txtResult
        '
        Me.txtResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtResult.Enabled = False
        Me.txtResult.Location = New System.Drawing.Point(20, 186)
        Me.txtResult.Name = "txtResult"
        Me.txtResult.Size = New System.Drawing.Size(235, 20)
        Me.txtResult.TabIndex = 54
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(17, 225)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(83, 13)
        Me.Label5.TabIndex = 53
        Me.Label5.Text = "Радиус снапа"
        '
        'txtTolerance
        '
        Me.txtTolerance.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTolerance.BackColor = System.Drawing.SystemColors.Window
        Me.txtTolerance.Location = New System.Drawing.Point(130, 222)
        Me.txtTolerance.Name = "txtTolerance"
        Me.txtTolerance.Size = New System.Drawing.Size(125, 20)
        Me.txtTolerance.TabIndex = 52
        Me.txtTolerance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmdResult
        '
        Me.cmdResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdResult.Image = CType(Global.App.ButtonImages.Save, System.Drawing.Image)
        Me.cmdResult.Location = New System.Drawing.Point(267, 184)
        Me.cmdResult.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdResult.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdResult.Name = "cmdResult"
        Me.cmdResult.Size = New System.Drawing.Size(23, 23)
        Me.cmdResult.TabIndex = 27
        Me.cmdResult.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(17, 168)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 13)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "Выходной"
        '
        'txtInputNetwork
        '
        Me.txtInputNetwork.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtInputNetwork.Enabled = False
        Me.txtInputNetwork.Location = New System.Drawing.Point(20, 34)
        Me.txtInputNetwork.Name = "txtInputNetwork"
        Me.txtInputNetwork.Size = New System.Drawing.Size(235, 20)
        Me.txtInputNetwork.TabIndex = 16
        '
        'cmdInputNetwork
        '
        Me.cmdInputNetwork.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdInputNetwork.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdInputNetwork.Image = CType(Global.App.ButtonImages.open, System.Drawing.Image)
        Me.cmdInputNetwork.Location = New System.Drawing.Point(267, 34)
        Me.cmdInputNetwork.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdInputNetwork.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdInputNetwork.Name = "cmdInputNetwork"
        Me.cmdInputNetwork.Size = New System.Drawing.Size(23, 23)
        Me.cmdInputNetwork.TabIndex = 14
        Me.cmdInputNetwork.UseVisualStyleBackColor = True
        '
        'cmdOriginLayer
        '
        Me.cmdOriginLayer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOriginLayer.Image = CType(resources.GetObject("cmdOriginLayer.Image"), System.Drawing.Image)
        Me.cmdOriginLayer.Location = New System.Drawing.Point(267, 82)
        Me.cmdOriginLayer.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdOriginLayer.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdOriginLayer.Name = "cmdOriginLayer"
        Me.cmdOriginLayer.Size = New System.Drawing.Size(23, 23)
        Me.cmdOriginLayer.TabIndex = 10
        Me.cmdOriginLayer.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(74, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Входная сеть"
        '
        'cmbOriginLay
        '
        Me.cmbOriginLay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbOriginLay.FormattingEnabled = True
        Me.cmbOriginLay.Location = New System.Drawing.Point(20, 82)
        Me.cmbOriginLay.Name = "cmbOriginLay"
        Me.cmbOriginLay.Size = New System.Drawing.Size(235, 21)
        Me.cmbOriginLay.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 66)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(95, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Точки-источники"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.helpBrowser)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(307, 459)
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
        Me.helpBrowser.Size = New System.Drawing.Size(301, 453)
        Me.helpBrowser.TabIndex = 29
        Me.helpBrowser.TabStop = False
        '
        'cmdFinish
        '
        Me.cmdFinish.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFinish.Enabled = False
        Me.cmdFinish.Location = New System.Drawing.Point(6, 519)
        Me.cmdFinish.Name = "cmdFinish"
        Me.cmdFinish.Size = New System.Drawing.Size(184, 22)
        Me.cmdFinish.TabIndex = 0
        Me.cmdFinish.Text = "Открыть сеть"
        Me.cmdFinish.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.AutoSize = True
        Me.cmdClose.Location = New System.Drawing.Point(196, 518)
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
        Me.labMessage.Location = New System.Drawing.Point(12, 494)
        Me.labMessage.Name = "labMessage"
        Me.labMessage.Size = New System.Drawing.Size(50, 13)
        Me.labMessage.TabIndex = 21
        Me.labMessage.Text = "Сообщен"
        '
        'ODMatrixWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(320, 543)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdFinish)
        Me.Controls.Add(Me.tabWiz)
        Me.Controls.Add(Me.labMessage)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "ODMatrixWizard"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Построение матрицы назначений"
        Me.tabWiz.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tabWiz As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents cmdOriginLayer As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbOriginLay As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents cmdFinish As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents helpBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents cmdInputNetwork As System.Windows.Forms.Button
    Friend WithEvents txtInputNetwork As System.Windows.Forms.TextBox
    Friend WithEvents labMessage As System.Windows.Forms.Label
    Friend WithEvents cmdResult As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtTolerance As System.Windows.Forms.TextBox
    Friend WithEvents txtResult As System.Windows.Forms.TextBox
    Friend WithEvents cmdDestinationLayer As System.Windows.Forms.Button
    Friend WithEvents cmbDestinationLay As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtCutOff As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents opDetail As System.Windows.Forms.RadioButton
    Friend WithEvents opStraight As System.Windows.Forms.RadioButton
    Friend WithEvents cmbBarrierDirection As System.Windows.Forms.ComboBox
    Friend WithEvents Direction As System.Windows.Forms.Label
    Friend WithEvents cmdSelectBarrier As System.Windows.Forms.Button
    Friend WithEvents cmbBarrier As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label

End Class
