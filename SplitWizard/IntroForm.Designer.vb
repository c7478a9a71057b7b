Partial Class IntroForm
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Required designer variable.
	''' </summary>
	Private components As System.ComponentModel.IContainer

	''' <summary>
	''' Clean up any resources being used.
	''' </summary>
	''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
	Protected Overrides Sub Dispose(disposing As Boolean)
		If disposing AndAlso (components IsNot Nothing) Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	#Region "Windows Form Designer generated code"

	''' <summary>
	''' Required method for Designer support - do not modify
	''' the contents of this method with the code editor.
	''' </summary>
	Private Sub InitializeComponent()
		Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(IntroForm))
		Me.txtmsg1 = New System.Windows.Forms.TextBox()
		Me.panel1 = New System.Windows.Forms.Panel()
		Me.btnRegister = New System.Windows.Forms.Button()
		Me.txtMsg2 = New System.Windows.Forms.TextBox()
		Me.pictureBox2 = New System.Windows.Forms.PictureBox()
		Me.button1 = New System.Windows.Forms.Button()
		Me.label1 = New System.Windows.Forms.Label()
		Me.pictureBox1 = New System.Windows.Forms.PictureBox()
		Me.btnContinue = New System.Windows.Forms.Button()
		Me.panel1.SuspendLayout()
		CType(Me.pictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		' 
		' txtmsg1
		' 
		Me.txtmsg1.BackColor = System.Drawing.Color.Gainsboro
		Me.txtmsg1.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.txtmsg1.Cursor = System.Windows.Forms.Cursors.Default
		Me.txtmsg1.Font = New System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
		Me.txtmsg1.ForeColor = System.Drawing.Color.DimGray
		Me.txtmsg1.Location = New System.Drawing.Point(78, 212)
		Me.txtmsg1.Multiline = True
		Me.txtmsg1.Name = "txtmsg1"
		Me.txtmsg1.ReadOnly = True
		Me.txtmsg1.Size = New System.Drawing.Size(456, 201)
		Me.txtmsg1.TabIndex = 3
		Me.txtmsg1.Text = "text"
		' 
		' panel1
		' 
		Me.panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.panel1.Controls.Add(Me.btnRegister)
		Me.panel1.Controls.Add(Me.txtMsg2)
		Me.panel1.Controls.Add(Me.pictureBox2)
		Me.panel1.Controls.Add(Me.button1)
		Me.panel1.Controls.Add(Me.label1)
		Me.panel1.Controls.Add(Me.pictureBox1)
		Me.panel1.Controls.Add(Me.btnContinue)
		Me.panel1.Controls.Add(Me.txtmsg1)
		Me.panel1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.panel1.ForeColor = System.Drawing.SystemColors.MenuHighlight
		Me.panel1.Location = New System.Drawing.Point(0, 0)
		Me.panel1.Name = "panel1"
		Me.panel1.Size = New System.Drawing.Size(607, 583)
		Me.panel1.TabIndex = 4
		' 
		' btnRegister
		' 
		Me.btnRegister.ForeColor = System.Drawing.Color.DarkBlue
		Me.btnRegister.Location = New System.Drawing.Point(80, 536)
		Me.btnRegister.Name = "btnRegister"
		Me.btnRegister.Size = New System.Drawing.Size(123, 22)
		Me.btnRegister.TabIndex = 11
		Me.btnRegister.Text = "Customer Registration"
		Me.btnRegister.UseVisualStyleBackColor = True
		AddHandler Me.btnRegister.Click, New System.EventHandler(AddressOf Me.btnRegister_Click)
		' 
		' txtMsg2
		' 
		Me.txtMsg2.BackColor = System.Drawing.Color.Gainsboro
		Me.txtMsg2.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.txtMsg2.ForeColor = System.Drawing.SystemColors.ControlDarkDark
		Me.txtMsg2.Location = New System.Drawing.Point(83, 422)
		Me.txtMsg2.Multiline = True
		Me.txtMsg2.Name = "txtMsg2"
		Me.txtMsg2.ReadOnly = True
		Me.txtMsg2.Size = New System.Drawing.Size(477, 102)
		Me.txtMsg2.TabIndex = 10
		' 
		' pictureBox2
		' 
		Me.pictureBox2.Image = SplitWizard.Properties.Resources.SplitXml
		Me.pictureBox2.Location = New System.Drawing.Point(73, 4)
		Me.pictureBox2.Name = "pictureBox2"
		Me.pictureBox2.Size = New System.Drawing.Size(273, 97)
		Me.pictureBox2.TabIndex = 9
		Me.pictureBox2.TabStop = False
		' 
		' button1
		' 
		Me.button1.ForeColor = System.Drawing.Color.DarkBlue
		Me.button1.Location = New System.Drawing.Point(474, 536)
		Me.button1.Name = "button1"
		Me.button1.Size = New System.Drawing.Size(56, 22)
		Me.button1.TabIndex = 8
		Me.button1.Text = "Close"
		Me.button1.UseVisualStyleBackColor = True
		AddHandler Me.button1.Click, New System.EventHandler(AddressOf Me.btnClose_Click)
		' 
		' label1
		' 
		Me.label1.AutoSize = True
		Me.label1.Font = New System.Drawing.Font("Arial Black", 12.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
		Me.label1.Location = New System.Drawing.Point(79, 107)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(119, 23)
		Me.label1.TabIndex = 7
		Me.label1.Text = "Welcome to "
		' 
		' pictureBox1
		' 
		Me.pictureBox1.Image = SplitWizard.Properties.Resources.wizard
		Me.pictureBox1.Location = New System.Drawing.Point(59, 130)
		Me.pictureBox1.Name = "pictureBox1"
		Me.pictureBox1.Size = New System.Drawing.Size(495, 80)
		Me.pictureBox1.TabIndex = 6
		Me.pictureBox1.TabStop = False
		' 
		' btnContinue
		' 
		Me.btnContinue.ForeColor = System.Drawing.Color.DarkBlue
		Me.btnContinue.Location = New System.Drawing.Point(295, 536)
		Me.btnContinue.Name = "btnContinue"
		Me.btnContinue.Size = New System.Drawing.Size(95, 22)
		Me.btnContinue.TabIndex = 5
		Me.btnContinue.Text = "Continue Trial"
		Me.btnContinue.UseVisualStyleBackColor = True
		AddHandler Me.btnContinue.Click, New System.EventHandler(AddressOf Me.btnContinue_Click)
		' 
		' Intro
		' 
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0F, 13.0F)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.Gainsboro
		Me.ClientSize = New System.Drawing.Size(607, 583)
		Me.Controls.Add(Me.panel1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "Intro"
		Me.Text = "XmlSplit Wizard"
		AddHandler Me.Load, New System.EventHandler(AddressOf Me.Intro_Load)
		AddHandler Me.Shown, New System.EventHandler(AddressOf Me.Intro_Shown)
		Me.panel1.ResumeLayout(False)
		Me.panel1.PerformLayout()
		CType(Me.pictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
	End Sub

	#End Region

	Private txtmsg1 As System.Windows.Forms.TextBox
	Private panel1 As System.Windows.Forms.Panel
	Private label1 As System.Windows.Forms.Label
	Private pictureBox1 As System.Windows.Forms.PictureBox
	Private btnContinue As System.Windows.Forms.Button
	Private button1 As System.Windows.Forms.Button
	Private pictureBox2 As System.Windows.Forms.PictureBox
	Private txtMsg2 As System.Windows.Forms.TextBox
	Private btnRegister As System.Windows.Forms.Button
End Class
