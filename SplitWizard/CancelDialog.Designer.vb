Partial Friend Class CancelDialog
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Private btnCancel As New System.Windows.Forms.Button
	Private Label1 As New System.Windows.Forms.Label

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.btnCancel = New System.Windows.Forms.Button
		Me.Label1 = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'btnCancel
		'
		Me.btnCancel.Location = New System.Drawing.Point(50, 50)
		Me.btnCancel.Size = New System.Drawing.Size(125, 30)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Text = "Cancel"
		AddHandler Me.btnCancel.Click, AddressOf Me.btnCancel_Click
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(50, 25)
		Me.Label1.Size = New System.Drawing.Size(75, 20)
		Me.Label1.Name = "Label1"
		Me.Label1.Text = ""
		'
		'CancelDialog
		'
		Me.ClientSize = New System.Drawing.Size(200, 118)
		Me.Name = "CancelDialog"
		Me.Text = "Processing"
		Me.ControlBox = False
		Me.CenterToParent()
		Me.KeyPreview = True
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnCancel, Me.Label1})
		Me.ResumeLayout(False)

	End Sub

End Class
