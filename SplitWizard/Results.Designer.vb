Imports System.Windows.Forms

Partial Public Class Results
    Inherits Form

    Private WithEvents btnClose As Windows.Forms.Button
    Private WithEvents gbxWSH As Windows.Forms.GroupBox
    Private WithEvents btnSaveWSH As Button
    Private WithEvents txtWSH As TextBox
    Private WithEvents btnRunWSH As Button
    Private WithEvents gbxPS As Windows.Forms.GroupBox
    Private WithEvents txtPS As System.Windows.Forms.TextBox
    Private WithEvents btnRunPS As System.Windows.Forms.Button
    Private WithEvents btnSavePS As System.Windows.Forms.Button
    Private WithEvents lblWSHExitcode As System.Windows.Forms.Label
    Private WithEvents lblPSExitcode As System.Windows.Forms.Label
    Private WithEvents btnExitcodes As System.Windows.Forms.Button


    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer

    'Required method for Designer support - do not modify
    'the contents of this method with the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Results))
        Me.btnClose = New System.Windows.Forms.Button
        Me.gbxWSH = New System.Windows.Forms.GroupBox
        Me.lblWSHExitcode = New System.Windows.Forms.Label
        Me.btnRunWSH = New System.Windows.Forms.Button
        Me.btnSaveWSH = New System.Windows.Forms.Button
        Me.txtWSH = New System.Windows.Forms.TextBox
        Me.gbxPS = New System.Windows.Forms.GroupBox
        Me.lblPSExitcode = New System.Windows.Forms.Label
        Me.btnRunPS = New System.Windows.Forms.Button
        Me.btnSavePS = New System.Windows.Forms.Button
        Me.txtPS = New System.Windows.Forms.TextBox
        Me.btnExitcodes = New System.Windows.Forms.Button
        Me.gbxWSH.SuspendLayout()
        Me.gbxPS.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(478, 466)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(68, 21)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'gbxWSH
        '
        Me.gbxWSH.Controls.Add(Me.lblWSHExitcode)
        Me.gbxWSH.Controls.Add(Me.btnRunWSH)
        Me.gbxWSH.Controls.Add(Me.btnSaveWSH)
        Me.gbxWSH.Controls.Add(Me.txtWSH)
        Me.gbxWSH.Location = New System.Drawing.Point(11, 17)
        Me.gbxWSH.Name = "gbxWSH"
        Me.gbxWSH.Size = New System.Drawing.Size(535, 210)
        Me.gbxWSH.TabIndex = 6
        Me.gbxWSH.TabStop = False
        Me.gbxWSH.Text = "Windows Script Host (must be installed and configured to run scripts)"
        '
        'lblWSHExitcode
        '
        Me.lblWSHExitcode.AutoSize = True
        Me.lblWSHExitcode.Location = New System.Drawing.Point(125, 188)
        Me.lblWSHExitcode.Name = "lblWSHExitcode"
        Me.lblWSHExitcode.Size = New System.Drawing.Size(0, 13)
        Me.lblWSHExitcode.TabIndex = 4
        '
        'btnRunWSH
        '
        Me.btnRunWSH.Location = New System.Drawing.Point(441, 185)
        Me.btnRunWSH.Name = "btnRunWSH"
        Me.btnRunWSH.Size = New System.Drawing.Size(74, 21)
        Me.btnRunWSH.TabIndex = 3
        Me.btnRunWSH.Text = "Run"
        Me.btnRunWSH.UseVisualStyleBackColor = True
        '
        'btnSaveWSH
        '
        Me.btnSaveWSH.Location = New System.Drawing.Point(333, 185)
        Me.btnSaveWSH.Name = "btnSaveWSH"
        Me.btnSaveWSH.Size = New System.Drawing.Size(74, 21)
        Me.btnSaveWSH.TabIndex = 2
        Me.btnSaveWSH.Text = "Save"
        Me.btnSaveWSH.UseVisualStyleBackColor = True
        '
        'txtWSH
        '
        Me.txtWSH.Location = New System.Drawing.Point(2, 17)
        Me.txtWSH.Multiline = True
        Me.txtWSH.Name = "txtWSH"
        Me.txtWSH.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtWSH.Size = New System.Drawing.Size(530, 161)
        Me.txtWSH.TabIndex = 1
        '
        'gbxPS
        '
        Me.gbxPS.Controls.Add(Me.lblPSExitcode)
        Me.gbxPS.Controls.Add(Me.btnRunPS)
        Me.gbxPS.Controls.Add(Me.btnSavePS)
        Me.gbxPS.Controls.Add(Me.txtPS)
        Me.gbxPS.Location = New System.Drawing.Point(12, 237)
        Me.gbxPS.Name = "gbxPS"
        Me.gbxPS.Size = New System.Drawing.Size(534, 219)
        Me.gbxPS.TabIndex = 7
        Me.gbxPS.TabStop = False
        Me.gbxPS.Text = "PowerShell (must be installed and configured to run scripts)"
        '
        'lblPSExitcode
        '
        Me.lblPSExitcode.AutoSize = True
        Me.lblPSExitcode.Location = New System.Drawing.Point(133, 198)
        Me.lblPSExitcode.Name = "lblPSExitcode"
        Me.lblPSExitcode.Size = New System.Drawing.Size(0, 13)
        Me.lblPSExitcode.TabIndex = 5
        '
        'btnRunPS
        '
        Me.btnRunPS.Location = New System.Drawing.Point(443, 194)
        Me.btnRunPS.Name = "btnRunPS"
        Me.btnRunPS.Size = New System.Drawing.Size(74, 21)
        Me.btnRunPS.TabIndex = 4
        Me.btnRunPS.Text = "Run"
        Me.btnRunPS.UseVisualStyleBackColor = True
        '
        'btnSavePS
        '
        Me.btnSavePS.Location = New System.Drawing.Point(348, 193)
        Me.btnSavePS.Name = "btnSavePS"
        Me.btnSavePS.Size = New System.Drawing.Size(74, 21)
        Me.btnSavePS.TabIndex = 4
        Me.btnSavePS.Text = "Save"
        Me.btnSavePS.UseVisualStyleBackColor = True
        '
        'txtPS
        '
        Me.txtPS.Location = New System.Drawing.Point(0, 22)
        Me.txtPS.Multiline = True
        Me.txtPS.Name = "txtPS"
        Me.txtPS.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtPS.Size = New System.Drawing.Size(535, 165)
        Me.txtPS.TabIndex = 4
        '
        'btnExitcodes
        '
        Me.btnExitcodes.Location = New System.Drawing.Point(13, 466)
        Me.btnExitcodes.Name = "btnExitcodes"
        Me.btnExitcodes.Size = New System.Drawing.Size(100, 21)
        Me.btnExitcodes.TabIndex = 8
        Me.btnExitcodes.Text = "Exit Codes Help"
        Me.btnExitcodes.UseVisualStyleBackColor = True
        '
        'Results
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(564, 500)
        Me.Controls.Add(Me.btnExitcodes)
        Me.Controls.Add(Me.gbxPS)
        Me.Controls.Add(Me.gbxWSH)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "Results"
        Me.Text = "Results"
        Me.gbxWSH.ResumeLayout(False)
        Me.gbxWSH.PerformLayout()
        Me.gbxPS.ResumeLayout(False)
        Me.gbxPS.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
