<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTrial
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTrial))
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnBuy = New System.Windows.Forms.Button()
        Me.webBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.lblExpired = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(482, 279)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(53, 26)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        AddHandler Me.btnClose.Click, AddressOf Me.btnClose_Click
        '
        'btnBuy
        '
        Me.btnBuy.BackColor = System.Drawing.Color.PaleGreen
        Me.btnBuy.Location = New System.Drawing.Point(29, 279)
        Me.btnBuy.Name = "btnBuy"
        Me.btnBuy.Size = New System.Drawing.Size(162, 26)
        Me.btnBuy.TabIndex = 2
        Me.btnBuy.Text = "Purchase at our online store"
        Me.btnBuy.UseVisualStyleBackColor = False
        AddHandler Me.btnBuy.Click, AddressOf Me.btnBuy_Click
        '
        'webBrowser1
        '
        Me.webBrowser1.IsWebBrowserContextMenuEnabled = False
        Me.webBrowser1.Location = New System.Drawing.Point(6, 25)
        Me.webBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.webBrowser1.Name = "webBrowser1"
        Me.webBrowser1.ScrollBarsEnabled = False
        Me.webBrowser1.Size = New System.Drawing.Size(534, 251)
        Me.webBrowser1.TabIndex = 15
        '
        'lblExpired
        '
        Me.lblExpired.AutoSize = True
        Me.lblExpired.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExpired.Location = New System.Drawing.Point(147, 9)
        Me.lblExpired.Name = "lblExpired"
        Me.lblExpired.Size = New System.Drawing.Size(187, 16)
        Me.lblExpired.TabIndex = 16
        Me.lblExpired.Text = "The XmlSplit Trial Has Expired."
        Me.lblExpired.Visible = False
        '
        'FormTrial
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.PowderBlue
        Me.ClientSize = New System.Drawing.Size(547, 314)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblExpired)
        Me.Controls.Add(Me.webBrowser1)
        Me.Controls.Add(Me.btnBuy)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormTrial"
        AddHandler Me.Load, AddressOf Me.FormTrial_Load
        AddHandler Me.Shown, AddressOf Me.FormTrial_Shown
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private btnClose As System.Windows.Forms.Button
    Private btnBuy As System.Windows.Forms.Button
    Private webBrowser1 As System.Windows.Forms.WebBrowser
    Private lblExpired As System.Windows.Forms.Label

End Class
