Imports WelmeRio
Namespace Global.App
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutBox
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents picLogo As System.Windows.Forms.PictureBox
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Friend WithEvents labVersion As System.Windows.Forms.Label
	Friend WithEvents labLicensed As System.Windows.Forms.Label
	Friend WithEvents labRegister0 As System.Windows.Forms.Label
	Friend WithEvents labLic0 As System.Windows.Forms.Label
	Friend WithEvents labCompany As System.Windows.Forms.Label
	Friend WithEvents labBuilt As System.Windows.Forms.Label
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents labETGT As System.Windows.Forms.Label
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents labETS As System.Windows.Forms.Label
	Friend WithEvents labRegister As System.Windows.Forms.Label
	Friend WithEvents labPurchase As System.Windows.Forms.Label
	Friend WithEvents Label9 As System.Windows.Forms.Label
	Friend WithEvents Label8 As System.Windows.Forms.Label
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents labWeb As System.Windows.Forms.Label
	Friend WithEvents labSupport As System.Windows.Forms.Label
	Friend WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents labAcknowlege As System.Windows.Forms.Label

	'NOTE: The following procedure is required by the Windows Form Designer
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.picLogo = New System.Windows.Forms.PictureBox()
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me.labCompany = New System.Windows.Forms.Label()
		Me.labVersion = New System.Windows.Forms.Label()
		Me.labBuilt = New System.Windows.Forms.Label()
		Me.GroupBox1 = New System.Windows.Forms.GroupBox()
		Me.PictureBox1 = New System.Windows.Forms.PictureBox()
		Me.labLic0 = New System.Windows.Forms.Label()
		Me.labLicensed = New System.Windows.Forms.Label()
		Me.labRegister0 = New System.Windows.Forms.Label()
		Me.labRegister = New System.Windows.Forms.Label()
		Me.labPurchase = New System.Windows.Forms.Label()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.GroupBox2 = New System.Windows.Forms.GroupBox()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.labWeb = New System.Windows.Forms.Label()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.labSupport = New System.Windows.Forms.Label()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.labETGT = New System.Windows.Forms.Label()
		Me.Label9 = New System.Windows.Forms.Label()
		Me.labETS = New System.Windows.Forms.Label()
		Me.labAcknowlege = New System.Windows.Forms.Label()
		Me.cmdOK = New System.Windows.Forms.Button()
		CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Frame1.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.SuspendLayout()
		'
		'picLogo
		'
		Me.picLogo.Location = New System.Drawing.Point(12, 12)
		Me.picLogo.Name = "picLogo"
		Me.picLogo.Size = New System.Drawing.Size(64, 64)
		Me.picLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
		Me.picLogo.TabStop = False
		'
		'Frame1
		'
		Me.Frame1.Controls.Add(Me.labCompany)
		Me.Frame1.Controls.Add(Me.labVersion)
		Me.Frame1.Controls.Add(Me.labBuilt)
		Me.Frame1.Location = New System.Drawing.Point(88, 8)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Size = New System.Drawing.Size(330, 82)
		Me.Frame1.Text = "Version"
		Me.Frame1.TabStop = False
		'
		'labCompany
		'
		Me.labCompany.AutoSize = True
		Me.labCompany.Location = New System.Drawing.Point(10, 18)
		Me.labCompany.Name = "labCompany"
		'
		'labVersion
		'
		Me.labVersion.AutoSize = True
		Me.labVersion.Location = New System.Drawing.Point(10, 38)
		Me.labVersion.Name = "labVersion"
		'
		'labBuilt
		'
		Me.labBuilt.AutoSize = True
		Me.labBuilt.Location = New System.Drawing.Point(10, 58)
		Me.labBuilt.Name = "labBuilt"
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.PictureBox1)
		Me.GroupBox1.Controls.Add(Me.labLic0)
		Me.GroupBox1.Controls.Add(Me.labLicensed)
		Me.GroupBox1.Controls.Add(Me.labRegister0)
		Me.GroupBox1.Controls.Add(Me.labRegister)
		Me.GroupBox1.Controls.Add(Me.labPurchase)
		Me.GroupBox1.Controls.Add(Me.Label4)
		Me.GroupBox1.Controls.Add(Me.Label5)
		Me.GroupBox1.Location = New System.Drawing.Point(12, 96)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(406, 112)
		Me.GroupBox1.Text = "Licence"
		Me.GroupBox1.TabStop = False
		'
		'PictureBox1
		'
		Me.PictureBox1.Location = New System.Drawing.Point(10, 22)
		Me.PictureBox1.Name = "PictureBox1"
		Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
		Me.PictureBox1.TabStop = False
		'
		'labLic0
		'
		Me.labLic0.AutoSize = True
		Me.labLic0.Location = New System.Drawing.Point(50, 22)
		Me.labLic0.Name = "labLic0"
		Me.labLic0.Text = "State:"
		'
		'labLicensed
		'
		Me.labLicensed.AutoSize = True
		Me.labLicensed.Location = New System.Drawing.Point(140, 22)
		Me.labLicensed.Name = "labLicensed"
		Me.labLicensed.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
		'
		'labRegister0
		'
		Me.labRegister0.AutoSize = True
		Me.labRegister0.Location = New System.Drawing.Point(50, 44)
		Me.labRegister0.Name = "labRegister0"
		Me.labRegister0.Text = "Registration:"
		'
		'labRegister
		'
		Me.labRegister.AutoSize = True
		Me.labRegister.Location = New System.Drawing.Point(140, 44)
		Me.labRegister.Name = "labRegister"
		'
		'labPurchase
		'
		Me.labPurchase.AutoSize = True
		Me.labPurchase.Location = New System.Drawing.Point(50, 66)
		Me.labPurchase.Name = "labPurchase"
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.Location = New System.Drawing.Point(50, 88)
		Me.Label4.Name = "Label4"
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.Location = New System.Drawing.Point(240, 88)
		Me.Label5.Name = "Label5"
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.Add(Me.Label6)
		Me.GroupBox2.Controls.Add(Me.labWeb)
		Me.GroupBox2.Controls.Add(Me.Label7)
		Me.GroupBox2.Controls.Add(Me.labSupport)
		Me.GroupBox2.Controls.Add(Me.Label8)
		Me.GroupBox2.Controls.Add(Me.labETGT)
		Me.GroupBox2.Controls.Add(Me.Label9)
		Me.GroupBox2.Controls.Add(Me.labETS)
		Me.GroupBox2.Location = New System.Drawing.Point(12, 214)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(406, 104)
		Me.GroupBox2.Text = "Contact"
		Me.GroupBox2.TabStop = False
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.Location = New System.Drawing.Point(10, 20)
		Me.Label6.Name = "Label6"
		'
		'labWeb
		'
		Me.labWeb.AutoSize = True
		Me.labWeb.Location = New System.Drawing.Point(90, 20)
		Me.labWeb.Name = "labWeb"
		'
		'Label7
		'
		Me.Label7.AutoSize = True
		Me.Label7.Location = New System.Drawing.Point(10, 40)
		Me.Label7.Name = "Label7"
		Me.Label7.Text = "Support:"
		'
		'labSupport
		'
		Me.labSupport.AutoSize = True
		Me.labSupport.Location = New System.Drawing.Point(90, 40)
		Me.labSupport.Name = "labSupport"
		'
		'Label8
		'
		Me.Label8.AutoSize = True
		Me.Label8.Location = New System.Drawing.Point(10, 60)
		Me.Label8.Name = "Label8"
		'
		'labETGT
		'
		Me.labETGT.AutoSize = True
		Me.labETGT.Location = New System.Drawing.Point(90, 60)
		Me.labETGT.Name = "labETGT"
		'
		'Label9
		'
		Me.Label9.AutoSize = True
		Me.Label9.Location = New System.Drawing.Point(10, 80)
		Me.Label9.Name = "Label9"
		'
		'labETS
		'
		Me.labETS.AutoSize = True
		Me.labETS.Location = New System.Drawing.Point(90, 80)
		Me.labETS.Name = "labETS"
		'
		'labAcknowlege
		'
		Me.labAcknowlege.AutoSize = True
		Me.labAcknowlege.Location = New System.Drawing.Point(12, 328)
		Me.labAcknowlege.Name = "labAcknowlege"
		'
		'cmdOK
		'
		Me.cmdOK.Location = New System.Drawing.Point(343, 326)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Size = New System.Drawing.Size(75, 24)
		Me.cmdOK.Text = "OK"
		Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.cmdOK.TabIndex = 0
		'
		'AboutBox
		'
		Me.AcceptButton = Me.cmdOK
		Me.CancelButton = Me.cmdOK
		Me.ClientSize = New System.Drawing.Size(430, 360)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "AboutBox"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "About"
		Me.Controls.Add(Me.picLogo)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.GroupBox1)
		Me.Controls.Add(Me.GroupBox2)
		Me.Controls.Add(Me.labAcknowlege)
		Me.Controls.Add(Me.cmdOK)
		Me.GroupBox2.ResumeLayout(False)
		Me.GroupBox2.PerformLayout()
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
End Namespace
