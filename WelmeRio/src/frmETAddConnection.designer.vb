<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETAddConnection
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
        Me.labServer = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtConnectionName = New System.Windows.Forms.TextBox()
        Me.txtEndPoint = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.cmdAddConnection = New System.Windows.Forms.Button()
        Me.txtUser = New System.Windows.Forms.TextBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.labNumberLayers = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.labPort = New System.Windows.Forms.Label()
        Me.txtDatabase = New System.Windows.Forms.TextBox()
        Me.labDatabase = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'labServer
        '
        Me.labServer.AutoSize = True
        Me.labServer.Location = New System.Drawing.Point(26, 65)
        Me.labServer.Name = "labServer"
        Me.labServer.Size = New System.Drawing.Size(56, 13)
        Me.labServer.TabIndex = 4
        Me.labServer.Text = ",,,,,,-var-,...-"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(26, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(92, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = ",,,,,,-var-,...-:"
        '
        'txtConnectionName
        '
        Me.txtConnectionName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtConnectionName.Location = New System.Drawing.Point(29, 34)
        Me.txtConnectionName.Name = "txtConnectionName"
        Me.txtConnectionName.Size = New System.Drawing.Size(373, 20)
        Me.txtConnectionName.TabIndex = 6
        '
        'txtEndPoint
        '
        Me.txtEndPoint.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEndPoint.Location = New System.Drawing.Point(29, 81)
        Me.txtEndPoint.Name = "txtEndPoint"
        Me.txtEndPoint.Size = New System.Drawing.Size(373, 20)
        Me.txtEndPoint.TabIndex = 7
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(26, 154)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = ",,,,,,-var-,...-:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(26, 201)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = ",,,,,,-var-,...-:"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(29, 243)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(138, 22)
        Me.Button1.TabIndex = 10
        Me.Button1.Text = "Search layers"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'cmdAddConnection
        '
        Me.cmdAddConnection.Enabled = False
        Me.cmdAddConnection.Location = New System.Drawing.Point(29, 345)
        Me.cmdAddConnection.Name = "cmdAddConnection"
        Me.cmdAddConnection.Size = New System.Drawing.Size(138, 22)
        Me.cmdAddConnection.TabIndex = 11
        Me.cmdAddConnection.Text = ",,,,,,-var-,...-"
        Me.cmdAddConnection.UseVisualStyleBackColor = True
        '
        'txtUser
        '
        Me.txtUser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUser.Location = New System.Drawing.Point(29, 170)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(373, 20)
        Me.txtUser.TabIndex = 12
        '
        'txtPassword
        '
        Me.txtPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPassword.Location = New System.Drawing.Point(29, 217)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(373, 20)
        Me.txtPassword.TabIndex = 13
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.labNumberLayers)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Location = New System.Drawing.Point(29, 283)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(373, 56)
        Me.GroupBox1.TabIndex = 14
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = ",,,,,,-var-,...-"
        '
        'labNumberLayers
        '
        Me.labNumberLayers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labNumberLayers.AutoSize = True
        Me.labNumberLayers.Location = New System.Drawing.Point(93, 27)
        Me.labNumberLayers.Name = "labNumberLayers"
        Me.labNumberLayers.Size = New System.Drawing.Size(13, 13)
        Me.labNumberLayers.TabIndex = 7
        Me.labNumberLayers.Text = "0"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 27)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(81, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = ",,,,,,-var-,...-:"
        '
        'txtPort
        '
        Me.txtPort.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPort.Location = New System.Drawing.Point(330, 130)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(72, 20)
        Me.txtPort.TabIndex = 16
        '
        'labPort
        '
        Me.labPort.AutoSize = True
        Me.labPort.Location = New System.Drawing.Point(327, 114)
        Me.labPort.Name = "labPort"
        Me.labPort.Size = New System.Drawing.Size(29, 13)
        Me.labPort.TabIndex = 15
        Me.labPort.Text = "Port:"
        '
        'txtDatabase
        '
        Me.txtDatabase.Location = New System.Drawing.Point(29, 130)
        Me.txtDatabase.Name = "txtDatabase"
        Me.txtDatabase.Size = New System.Drawing.Size(277, 20)
        Me.txtDatabase.TabIndex = 18
        '
        'labDatabase
        '
        Me.labDatabase.AutoSize = True
        Me.labDatabase.Location = New System.Drawing.Point(26, 114)
        Me.labDatabase.Name = "labDatabase"
        Me.labDatabase.Size = New System.Drawing.Size(53, 13)
        Me.labDatabase.TabIndex = 17
        Me.labDatabase.Text = "Database:"
        '
        'frmETAddConnection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(414, 399)
        Me.Controls.Add(Me.txtDatabase)
        Me.Controls.Add(Me.labDatabase)
        Me.Controls.Add(Me.txtPort)
        Me.Controls.Add(Me.labPort)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.txtUser)
        Me.Controls.Add(Me.cmdAddConnection)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtEndPoint)
        Me.Controls.Add(Me.txtConnectionName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.labServer)
        Me.MinimumSize = New System.Drawing.Size(430, 39)
        Me.Name = "frmETAddConnection"
        Me.Text = "Add a new Connection"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents labServer As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents txtConnectionName As TextBox
    Friend WithEvents txtEndPoint As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Button1 As Button
    Friend WithEvents cmdAddConnection As Button
    Friend WithEvents txtUser As TextBox
    Friend WithEvents txtPassword As TextBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents labNumberLayers As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents txtPort As TextBox
    Friend WithEvents labPort As Label
    Friend WithEvents txtDatabase As TextBox
    Friend WithEvents labDatabase As Label
End Class
