Partial Class SplitDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SplitDialog))
        Me.btnClose = New System.Windows.Forms.Button()
        Me.grpSplitMethod = New System.Windows.Forms.Panel()
        Me.lblSplitOptions = New System.Windows.Forms.Label()
        Me.panelAnyOf = New System.Windows.Forms.Panel()
        Me.chkAnyPI = New System.Windows.Forms.CheckBox()
        Me.chkAnyComment = New System.Windows.Forms.CheckBox()
        Me.chkAnyCDATA = New System.Windows.Forms.CheckBox()
        Me.label10 = New System.Windows.Forms.Label()
        Me.label4 = New System.Windows.Forms.Label()
        Me.txtNthElementName = New System.Windows.Forms.TextBox()
        Me.txtContains = New System.Windows.Forms.TextBox()
        Me.label9 = New System.Windows.Forms.Label()
        Me.rbAnyOf = New System.Windows.Forms.RadioButton()
        Me.txtNSDepth = New System.Windows.Forms.TextBox()
        Me.rbNSChanges = New System.Windows.Forms.RadioButton()
        Me.label8 = New System.Windows.Forms.Label()
        Me.txtAttributeValueDepth = New System.Windows.Forms.TextBox()
        Me.txtTagnameDepth = New System.Windows.Forms.TextBox()
        Me.txtNthElementDepth = New System.Windows.Forms.TextBox()
        Me.label5 = New System.Windows.Forms.Label()
        Me.txtAttrChange = New System.Windows.Forms.TextBox()
        Me.rbAttrValueChange = New System.Windows.Forms.RadioButton()
        Me.label1 = New System.Windows.Forms.Label()
        Me.txtNthElement = New System.Windows.Forms.TextBox()
        Me.rbTagChange = New System.Windows.Forms.RadioButton()
        Me.rbnthElement = New System.Windows.Forms.RadioButton()
        Me.toolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtRootElement = New System.Windows.Forms.TextBox()
        Me.btnIncludeFile = New System.Windows.Forms.Button()
        Me.txtIncludeFile = New System.Windows.Forms.TextBox()
        Me.txtThresholdElement = New System.Windows.Forms.TextBox()
        Me.btnAppendFile = New System.Windows.Forms.Button()
        Me.txtAppendFile = New System.Windows.Forms.TextBox()
        Me.cboEncoding = New System.Windows.Forms.ComboBox()
        Me.chkBOM = New System.Windows.Forms.CheckBox()
        Me.btnXmlSplitFile = New System.Windows.Forms.Button()
        Me.txtXmlSplitFile = New System.Windows.Forms.TextBox()
        Me.btnXmlFile = New System.Windows.Forms.Button()
        Me.txtXmlFile = New System.Windows.Forms.TextBox()
        Me.btnOutputFile = New System.Windows.Forms.Button()
        Me.txtOutputFile = New System.Windows.Forms.TextBox()
        Me.rbFullScript = New System.Windows.Forms.RadioButton()
        Me.rbCommandLine = New System.Windows.Forms.RadioButton()
        Me.cboWriteDTD = New System.Windows.Forms.ComboBox()
        Me.lblDoctype = New System.Windows.Forms.Label()
        Me.btnRoot = New System.Windows.Forms.Button()
        Me.chkHeader = New System.Windows.Forms.CheckBox()
        Me.btnSplit = New System.Windows.Forms.Button()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.grpOptional = New System.Windows.Forms.Panel()
        Me.lblOptionalItems = New System.Windows.Forms.Label()
        Me.chkAuto = New System.Windows.Forms.CheckBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.label7 = New System.Windows.Forms.Label()
        Me.label6 = New System.Windows.Forms.Label()
        Me.lblThreshold = New System.Windows.Forms.Label()
        Me.lblRoot = New System.Windows.Forms.Label()
        Me.grpScript = New System.Windows.Forms.Panel()
        Me.lblScriptOptions = New System.Windows.Forms.Label()
        Me.grpRequired = New System.Windows.Forms.Panel()
        Me.lblRequired = New System.Windows.Forms.Label()
        Me.label11 = New System.Windows.Forms.Label()
        Me.label2 = New System.Windows.Forms.Label()
        Me.lblOutputFile = New System.Windows.Forms.Label()
        Me.toolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.toolStripLabelBuy = New System.Windows.Forms.ToolStripLabel()
        Me.toolStripLabelRegister = New System.Windows.Forms.ToolStripLabel()
        Me.toolStripLabelHelp = New System.Windows.Forms.ToolStripLabel()
        Me.toolStripLabelInfo = New System.Windows.Forms.ToolStripLabel()
        Me.toolStripLabelGenerate = New System.Windows.Forms.ToolStripLabel()
        Me.statusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.FilenameLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.fragCounter = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ElementLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.grpSplitMethod.SuspendLayout()
        Me.panelAnyOf.SuspendLayout()
        Me.grpOptional.SuspendLayout()
        Me.grpScript.SuspendLayout()
        Me.grpRequired.SuspendLayout()
        Me.toolStrip1.SuspendLayout()
        Me.statusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(516, 518)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(64, 23)
        Me.btnClose.TabIndex = 35
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        AddHandler Me.btnClose.Click, AddressOf Me.btnClose_Click
        '
        'grpSplitMethod
        '
        Me.grpSplitMethod.BackColor = System.Drawing.Color.Gainsboro
        Me.grpSplitMethod.Controls.Add(Me.lblSplitOptions)
        Me.grpSplitMethod.Controls.Add(Me.panelAnyOf)
        Me.grpSplitMethod.Controls.Add(Me.label10)
        Me.grpSplitMethod.Controls.Add(Me.label4)
        Me.grpSplitMethod.Controls.Add(Me.txtNthElementName)
        Me.grpSplitMethod.Controls.Add(Me.txtContains)
        Me.grpSplitMethod.Controls.Add(Me.label9)
        Me.grpSplitMethod.Controls.Add(Me.rbAnyOf)
        Me.grpSplitMethod.Controls.Add(Me.txtNSDepth)
        Me.grpSplitMethod.Controls.Add(Me.rbNSChanges)
        Me.grpSplitMethod.Controls.Add(Me.label8)
        Me.grpSplitMethod.Controls.Add(Me.txtAttributeValueDepth)
        Me.grpSplitMethod.Controls.Add(Me.txtTagnameDepth)
        Me.grpSplitMethod.Controls.Add(Me.txtNthElementDepth)
        Me.grpSplitMethod.Controls.Add(Me.label5)
        Me.grpSplitMethod.Controls.Add(Me.txtAttrChange)
        Me.grpSplitMethod.Controls.Add(Me.rbAttrValueChange)
        Me.grpSplitMethod.Controls.Add(Me.label1)
        Me.grpSplitMethod.Controls.Add(Me.txtNthElement)
        Me.grpSplitMethod.Controls.Add(Me.rbTagChange)
        Me.grpSplitMethod.Controls.Add(Me.rbnthElement)
        Me.grpSplitMethod.Location = New System.Drawing.Point(28, 32)
        Me.grpSplitMethod.Name = "groupBox1"
        Me.grpSplitMethod.Size = New System.Drawing.Size(555, 162)
        Me.grpSplitMethod.TabIndex = 36
        Me.grpSplitMethod.Text = "Split Methods"
        AddHandler Me.grpSplitMethod.Paint, AddressOf Me.grpSplitMethod_Paint
        '
        'lblSplitOptions
        '
        Me.lblSplitOptions.AutoSize = True
        Me.lblSplitOptions.Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSplitOptions.ForeColor = System.Drawing.Color.Navy
        Me.lblSplitOptions.Location = New System.Drawing.Point(4, 3)
        Me.lblSplitOptions.Name = "lblSplitOptions"
        Me.lblSplitOptions.Size = New System.Drawing.Size(62, 15)
        Me.lblSplitOptions.TabIndex = 64
        Me.lblSplitOptions.Text = "Split Methods"
        '
        'panelAnyOf
        '
        Me.panelAnyOf.Controls.Add(Me.chkAnyPI)
        Me.panelAnyOf.Controls.Add(Me.chkAnyComment)
        Me.panelAnyOf.Controls.Add(Me.chkAnyCDATA)
        Me.panelAnyOf.Location = New System.Drawing.Point(126, 132)
        Me.panelAnyOf.Name = "panelAnyOf"
        Me.panelAnyOf.Size = New System.Drawing.Size(181, 24)
        Me.panelAnyOf.TabIndex = 63
        '
        'chkAnyPI
        '
        Me.chkAnyPI.AutoSize = True
        Me.chkAnyPI.Location = New System.Drawing.Point(143, 4)
        Me.chkAnyPI.Name = "chkAnyPI"
        Me.chkAnyPI.Size = New System.Drawing.Size(36, 17)
        Me.chkAnyPI.TabIndex = 2
        Me.chkAnyPI.Text = "PI"
        Me.toolTip1.SetToolTip(Me.chkAnyPI, "Processing Instruction")
        Me.chkAnyPI.UseVisualStyleBackColor = True
        '
        'chkAnyComment
        '
        Me.chkAnyComment.AutoSize = True
        Me.chkAnyComment.Location = New System.Drawing.Point(69, 4)
        Me.chkAnyComment.Name = "chkAnyComment"
        Me.chkAnyComment.Size = New System.Drawing.Size(70, 17)
        Me.chkAnyComment.TabIndex = 1
        Me.chkAnyComment.Text = "Comment"
        Me.toolTip1.SetToolTip(Me.chkAnyComment, "XML Comment")
        Me.chkAnyComment.UseVisualStyleBackColor = True
        '
        'chkAnyCDATA
        '
        Me.chkAnyCDATA.AutoSize = True
        Me.chkAnyCDATA.Location = New System.Drawing.Point(3, 4)
        Me.chkAnyCDATA.Name = "chkAnyCDATA"
        Me.chkAnyCDATA.Size = New System.Drawing.Size(62, 17)
        Me.chkAnyCDATA.TabIndex = 0
        Me.chkAnyCDATA.Text = "CDATA"
        Me.toolTip1.SetToolTip(Me.chkAnyCDATA, "A new split file starts when any of the checked nodetypes occurs, but only if the " & _
                "XML depth is one")
        Me.chkAnyCDATA.UseVisualStyleBackColor = True
        '
        'label10
        '
        Me.label10.AutoSize = True
        Me.label10.Location = New System.Drawing.Point(439, 137)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(50, 13)
        Me.label10.TabIndex = 62
        Me.label10.Text = "(optional)"
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Location = New System.Drawing.Point(457, 24)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(50, 13)
        Me.label4.TabIndex = 61
        Me.label4.Text = "(optional)"
        '
        'txtNthElementName
        '
        Me.txtNthElementName.BackColor = System.Drawing.Color.AliceBlue
        Me.txtNthElementName.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNthElementName.Location = New System.Drawing.Point(338, 21)
        Me.txtNthElementName.Name = "txtNthElementName"
        Me.txtNthElementName.Size = New System.Drawing.Size(118, 20)
        Me.txtNthElementName.TabIndex = 2
        Me.toolTip1.SetToolTip(Me.txtNthElementName, "Optional name of element")
        '
        'txtContains
        '
        Me.txtContains.BackColor = System.Drawing.Color.AliceBlue
        Me.txtContains.Enabled = False
        Me.txtContains.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtContains.Location = New System.Drawing.Point(369, 135)
        Me.txtContains.MaxLength = 100
        Me.txtContains.Name = "txtContains"
        Me.txtContains.Size = New System.Drawing.Size(69, 20)
        Me.txtContains.TabIndex = 9
        Me.toolTip1.SetToolTip(Me.txtContains, "Optional: specified text must occur in the selected node type(s)")
        Me.txtContains.WordWrap = False
        '
        'label9
        '
        Me.label9.AutoSize = True
        Me.label9.Location = New System.Drawing.Point(311, 136)
        Me.label9.Name = "label9"
        Me.label9.Size = New System.Drawing.Size(56, 13)
        Me.label9.TabIndex = 60
        Me.label9.Text = "containing"
        '
        'rbAnyOf
        '
        Me.rbAnyOf.AutoSize = True
        Me.rbAnyOf.Location = New System.Drawing.Point(12, 134)
        Me.rbAnyOf.Name = "rbAnyOf"
        Me.rbAnyOf.Size = New System.Drawing.Size(117, 17)
        Me.rbAnyOf.TabIndex = 58
        Me.rbAnyOf.Text = "Upon occurence of"
        Me.toolTip1.SetToolTip(Me.rbAnyOf, "Splits when any of the selected node types occurs at a depth of 1 and optionally " & _
                "containg specified text.")
        Me.rbAnyOf.UseVisualStyleBackColor = True
        AddHandler Me.rbAnyOf.CheckedChanged, AddressOf Me.rbAnyOf_CheckedChanged
        '
        'txtNSDepth
        '
        Me.txtNSDepth.Enabled = False
        Me.txtNSDepth.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNSDepth.Location = New System.Drawing.Point(220, 102)
        Me.txtNSDepth.Name = "txtNSDepth"
        Me.txtNSDepth.Size = New System.Drawing.Size(33, 20)
        Me.txtNSDepth.TabIndex = 7
        Me.txtNSDepth.Text = "1"
        Me.toolTip1.SetToolTip(Me.txtNSDepth, "Depth in the xml hierarchy(root is zero).   Read help file caution if depth is gre" & _
                "ater than 1.")
        '
        'rbNSChanges
        '
        Me.rbNSChanges.AutoSize = True
        Me.rbNSChanges.Location = New System.Drawing.Point(12, 104)
        Me.rbNSChanges.Name = "rbNSChanges"
        Me.rbNSChanges.Size = New System.Drawing.Size(214, 17)
        Me.rbNSChanges.TabIndex = 53
        Me.rbNSChanges.Text = "Upon change of namespace at depth = "
        Me.toolTip1.SetToolTip(Me.rbNSChanges, "Creates a separate auto-numbered xml file when the namespace in scope changes.")
        Me.rbNSChanges.UseVisualStyleBackColor = True
        AddHandler Me.rbNSChanges.CheckedChanged, AddressOf Me.rbNSChanges_CheckedChanged
        '
        'label8
        '
        Me.label8.AutoSize = True
        Me.label8.Location = New System.Drawing.Point(276, 25)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(63, 13)
        Me.label8.TabIndex = 49
        Me.label8.Text = "and name ="
        '
        'txtAttributeValueDepth
        '
        Me.txtAttributeValueDepth.Enabled = False
        Me.txtAttributeValueDepth.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAttributeValueDepth.Location = New System.Drawing.Point(412, 74)
        Me.txtAttributeValueDepth.Name = "txtAttributeValueDepth"
        Me.txtAttributeValueDepth.Size = New System.Drawing.Size(33, 22)
        Me.txtAttributeValueDepth.TabIndex = 5
        Me.txtAttributeValueDepth.Text = "1"
        Me.toolTip1.SetToolTip(Me.txtAttributeValueDepth, "Depth in the xml hierarchy(root is zero).   Read help file caution if depth is gre" & _
                "ater than 1.")
        '
        'txtTagnameDepth
        '
        Me.txtTagnameDepth.Enabled = False
        Me.txtTagnameDepth.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTagnameDepth.Location = New System.Drawing.Point(260, 47)
        Me.txtTagnameDepth.Name = "txtTagnameDepth"
        Me.txtTagnameDepth.Size = New System.Drawing.Size(33, 20)
        Me.txtTagnameDepth.TabIndex = 3
        Me.txtTagnameDepth.Text = "1"
        Me.toolTip1.SetToolTip(Me.txtTagnameDepth, "Depth in the xml hierarchy(root is zero).   Read help file caution if depth is gre" & _
                "ater than 1.")
        '
        'txtNthElementDepth
        '
        Me.txtNthElementDepth.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNthElementDepth.Location = New System.Drawing.Point(239, 20)
        Me.txtNthElementDepth.Name = "txtNthElementDepth"
        Me.txtNthElementDepth.Size = New System.Drawing.Size(33, 20)
        Me.txtNthElementDepth.TabIndex = 1
        Me.txtNthElementDepth.Text = "1"
        Me.toolTip1.SetToolTip(Me.txtNthElementDepth, "Depth in the xml hierarchy(root is zero).  Read help file caution if depth is gre" & _
                "ater than 1.")
        '
        'label5
        '
        Me.label5.AutoSize = True
        Me.label5.Location = New System.Drawing.Point(301, 77)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(120, 13)
        Me.label5.TabIndex = 45
        Me.label5.Text = "in elements at depth = 1"
        '
        'txtAttrChange
        '
        Me.txtAttrChange.BackColor = System.Drawing.SystemColors.Window
        Me.txtAttrChange.Enabled = False
        Me.txtAttrChange.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAttrChange.Location = New System.Drawing.Point(198, 75)
        Me.txtAttrChange.Name = "txtAttrChange"
        Me.txtAttrChange.Size = New System.Drawing.Size(99, 20)
        Me.txtAttrChange.TabIndex = 4
        Me.toolTip1.SetToolTip(Me.txtAttrChange, "Creates a separate auto-numbered xml file when the value of the named attribute ch" & _
                "anges in an Element at depth = 1.")
        Me.txtAttrChange.WordWrap = False
        '
        'rbAttrValueChange
        '
        Me.rbAttrValueChange.AutoSize = True
        Me.rbAttrValueChange.Location = New System.Drawing.Point(11, 76)
        Me.rbAttrValueChange.Name = "rbAttrValueChange"
        Me.rbAttrValueChange.Size = New System.Drawing.Size(187, 17)
        Me.rbAttrValueChange.TabIndex = 52
        Me.rbAttrValueChange.Text = "Upon change of value of attribute:"
        Me.toolTip1.SetToolTip(Me.rbAttrValueChange, "Creates a separate auto-numbered xml file when the value of the named attribute ch" & _
                "anges in an Element at specified  depth.")
        Me.rbAttrValueChange.UseVisualStyleBackColor = True
        AddHandler Me.rbAttrValueChange.CheckedChanged, AddressOf Me.rbAttrValueChange_CheckedChanged
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(134, 25)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(110, 13)
        Me.label1.TabIndex = 33
        Me.label1.Text = "th element at depth = "
        '
        'txtNthElement
        '
        Me.txtNthElement.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNthElement.Location = New System.Drawing.Point(63, 20)
        Me.txtNthElement.Name = "txtNthElement"
        Me.txtNthElement.Size = New System.Drawing.Size(73, 20)
        Me.txtNthElement.TabIndex = 0
        Me.toolTip1.SetToolTip(Me.txtNthElement, "Frequency counter for writing elements to split files.")
        '
        'rbTagChange
        '
        Me.rbTagChange.AutoSize = True
        Me.rbTagChange.Location = New System.Drawing.Point(10, 48)
        Me.rbTagChange.Name = "rbTagChange"
        Me.rbTagChange.Size = New System.Drawing.Size(253, 17)
        Me.rbTagChange.TabIndex = 51
        Me.rbTagChange.Text = "Upon change of tag name of Element at depth ="
        Me.toolTip1.SetToolTip(Me.rbTagChange, "Creates a separate auto-numbered xml file when the name changes in an Element wit" & _
                "h specified depth.")
        Me.rbTagChange.UseVisualStyleBackColor = True
        AddHandler Me.rbTagChange.CheckedChanged, AddressOf Me.rbTagChange_CheckedChanged
        '
        'rbnthElement
        '
        Me.rbnthElement.AutoSize = True
        Me.rbnthElement.Checked = True
        Me.rbnthElement.Location = New System.Drawing.Point(9, 23)
        Me.rbnthElement.Name = "rbnthElement"
        Me.rbnthElement.Size = New System.Drawing.Size(55, 17)
        Me.rbnthElement.TabIndex = 0
        Me.rbnthElement.TabStop = True
        Me.rbnthElement.Text = "Every "
        Me.toolTip1.SetToolTip(Me.rbnthElement, "Creates a separate auto-numbered xml file for every n th Fragment at specified de" & _
                "pth.")
        Me.rbnthElement.UseVisualStyleBackColor = True
        AddHandler Me.rbnthElement.CheckedChanged, AddressOf Me.rbnthElement_CheckedChanged
        '
        'txtRootElement
        '
        Me.txtRootElement.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRootElement.Location = New System.Drawing.Point(79, 20)
        Me.txtRootElement.Name = "txtRootElement"
        Me.txtRootElement.Size = New System.Drawing.Size(353, 20)
        Me.txtRootElement.TabIndex = 13
        Me.toolTip1.SetToolTip(Me.txtRootElement, "Root, or include file with root, is recommended so output files are well-formed xm" & _
                "l. Do not include markup. Entities in attribute values must be in expanded form.")
        Me.txtRootElement.WordWrap = False
        AddHandler Me.txtRootElement.TextChanged, AddressOf Me.txtRootElement_TextChanged
        '
        'btnIncludeFile
        '
        Me.btnIncludeFile.Location = New System.Drawing.Point(477, 90)
        Me.btnIncludeFile.Name = "btnIncludeFile"
        Me.btnIncludeFile.Size = New System.Drawing.Size(72, 21)
        Me.btnIncludeFile.TabIndex = 48
        Me.btnIncludeFile.TabStop = False
        Me.btnIncludeFile.Text = "Browse"
        Me.toolTip1.SetToolTip(Me.btnIncludeFile, "Select the Include file")
        Me.btnIncludeFile.UseVisualStyleBackColor = True
        AddHandler Me.btnIncludeFile.Click, AddressOf Me.btnIncludeFile_Click
        '
        'txtIncludeFile
        '
        Me.txtIncludeFile.BackColor = System.Drawing.Color.Ivory
        Me.txtIncludeFile.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIncludeFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtIncludeFile.Location = New System.Drawing.Point(71, 90)
        Me.txtIncludeFile.Name = "txtIncludeFile"
        Me.txtIncludeFile.ReadOnly = True
        Me.txtIncludeFile.Size = New System.Drawing.Size(401, 20)
        Me.txtIncludeFile.TabIndex = 15
        Me.toolTip1.SetToolTip(Me.txtIncludeFile, "Select file to insert in each split file or have one automatically created from XM" & _
                "L elements.")
        Me.txtIncludeFile.WordWrap = False
        AddHandler Me.txtIncludeFile.TextChanged, AddressOf Me.IncludeFileChanged
        '
        'txtThresholdElement
        '
        Me.txtThresholdElement.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtThresholdElement.Location = New System.Drawing.Point(105, 64)
        Me.txtThresholdElement.Name = "txtThresholdElement"
        Me.txtThresholdElement.Size = New System.Drawing.Size(342, 20)
        Me.txtThresholdElement.TabIndex = 14
        Me.toolTip1.SetToolTip(Me.txtThresholdElement, "Name of element at which to begin processing. All nodes prior to first occurence " & _
                "of this element are ignored.")
        Me.txtThresholdElement.WordWrap = False
        '
        'btnAppendFile
        '
        Me.btnAppendFile.Location = New System.Drawing.Point(477, 119)
        Me.btnAppendFile.Name = "btnAppendFile"
        Me.btnAppendFile.Size = New System.Drawing.Size(72, 21)
        Me.btnAppendFile.TabIndex = 51
        Me.btnAppendFile.TabStop = False
        Me.btnAppendFile.Text = "Browse..."
        Me.toolTip1.SetToolTip(Me.btnAppendFile, "Select the Append file")
        Me.btnAppendFile.UseVisualStyleBackColor = True
        AddHandler Me.btnAppendFile.Click, AddressOf Me.btnAppendFile_Click
        '
        'txtAppendFile
        '
        Me.txtAppendFile.BackColor = System.Drawing.Color.Ivory
        Me.txtAppendFile.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAppendFile.Location = New System.Drawing.Point(71, 117)
        Me.txtAppendFile.Name = "txtAppendFile"
        Me.txtAppendFile.ReadOnly = True
        Me.txtAppendFile.Size = New System.Drawing.Size(400, 20)
        Me.txtAppendFile.TabIndex = 16
        Me.toolTip1.SetToolTip(Me.txtAppendFile, "Contents of this file are appended to each split file")
        Me.txtAppendFile.WordWrap = False
        AddHandler Me.txtAppendFile.TextChanged, AddressOf Me.appendFileChanged
        '
        'cboEncoding
        '
        Me.cboEncoding.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboEncoding.FormattingEnabled = True
        Me.cboEncoding.Location = New System.Drawing.Point(62, 143)
        Me.cboEncoding.Name = "cboEncoding"
        Me.cboEncoding.Size = New System.Drawing.Size(78, 22)
        Me.cboEncoding.TabIndex = 17
        Me.cboEncoding.Text = "utf-8"
        Me.toolTip1.SetToolTip(Me.cboEncoding, "Encoding of each split file. Default is utf-8. BE refers to Big Endian.  If iso-8" & _
                "859-1 is specified, an XmlDeclaration with the encoding attribute is automatical" & _
                "ly written.")
        '
        'chkBOM
        '
        Me.chkBOM.AutoSize = True
        Me.chkBOM.Location = New System.Drawing.Point(157, 147)
        Me.chkBOM.Name = "chkBOM"
        Me.chkBOM.Size = New System.Drawing.Size(136, 17)
        Me.chkBOM.TabIndex = 56
        Me.chkBOM.Text = "Write byte order mark.  "
        Me.toolTip1.SetToolTip(Me.chkBOM, "If checked, writes the byte order mark for the selected encoding  in each split o" & _
                "utput file. Ignored for iso-8859-1")
        Me.chkBOM.UseVisualStyleBackColor = True
        '
        'btnXmlSplitFile
        '
        Me.btnXmlSplitFile.Location = New System.Drawing.Point(479, 72)
        Me.btnXmlSplitFile.Name = "btnXmlSplitFile"
        Me.btnXmlSplitFile.Size = New System.Drawing.Size(72, 21)
        Me.btnXmlSplitFile.TabIndex = 63
        Me.btnXmlSplitFile.TabStop = False
        Me.btnXmlSplitFile.Text = "Browse..."
        Me.toolTip1.SetToolTip(Me.btnXmlSplitFile, "Select the XmlSplit.exe  file")
        Me.btnXmlSplitFile.UseVisualStyleBackColor = True
        AddHandler Me.btnXmlSplitFile.Click, AddressOf Me.btnXmlSplitFile_Click
        '
        'txtXmlSplitFile
        '
        Me.txtXmlSplitFile.BackColor = System.Drawing.Color.Ivory
        Me.txtXmlSplitFile.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtXmlSplitFile.Location = New System.Drawing.Point(66, 71)
        Me.txtXmlSplitFile.Name = "txtXmlSplitFile"
        Me.txtXmlSplitFile.ReadOnly = True
        Me.txtXmlSplitFile.Size = New System.Drawing.Size(410, 20)
        Me.txtXmlSplitFile.TabIndex = 12
        Me.toolTip1.SetToolTip(Me.txtXmlSplitFile, "Location of  the XmlSplit executable that is called by the script")
        Me.txtXmlSplitFile.WordWrap = False
        '
        'btnXmlFile
        '
        Me.btnXmlFile.Location = New System.Drawing.Point(477, 18)
        Me.btnXmlFile.Name = "btnXmlFile"
        Me.btnXmlFile.Size = New System.Drawing.Size(72, 21)
        Me.btnXmlFile.TabIndex = 60
        Me.btnXmlFile.TabStop = False
        Me.btnXmlFile.Text = "Browse..."
        Me.toolTip1.SetToolTip(Me.btnXmlFile, "Select the XML document")
        Me.btnXmlFile.UseVisualStyleBackColor = True
        AddHandler Me.btnXmlFile.Click, AddressOf Me.BtnXmlFileClick
        '
        'txtXmlFile
        '
        Me.txtXmlFile.BackColor = System.Drawing.Color.Ivory
        Me.txtXmlFile.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtXmlFile.Location = New System.Drawing.Point(61, 18)
        Me.txtXmlFile.Name = "txtXmlFile"
        Me.txtXmlFile.ReadOnly = True
        Me.txtXmlFile.Size = New System.Drawing.Size(414, 20)
        Me.txtXmlFile.TabIndex = 10
        Me.toolTip1.SetToolTip(Me.txtXmlFile, "The XML document to be split")
        Me.txtXmlFile.WordWrap = False
        '
        'btnOutputFile
        '
        Me.btnOutputFile.Location = New System.Drawing.Point(479, 46)
        Me.btnOutputFile.Name = "btnOutputFile"
        Me.btnOutputFile.Size = New System.Drawing.Size(72, 21)
        Me.btnOutputFile.TabIndex = 57
        Me.btnOutputFile.TabStop = False
        Me.btnOutputFile.Text = "Browse..."
        Me.toolTip1.SetToolTip(Me.btnOutputFile, "Select the output file")
        Me.btnOutputFile.UseVisualStyleBackColor = True
        AddHandler Me.btnOutputFile.Click, AddressOf Me.btnOutputFile_Click
        '
        'txtOutputFile
        '
        Me.txtOutputFile.BackColor = System.Drawing.Color.Ivory
        Me.txtOutputFile.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOutputFile.Location = New System.Drawing.Point(60, 47)
        Me.txtOutputFile.Name = "txtOutputFile"
        Me.txtOutputFile.ReadOnly = True
        Me.txtOutputFile.Size = New System.Drawing.Size(417, 20)
        Me.txtOutputFile.TabIndex = 11
        Me.toolTip1.SetToolTip(Me.txtOutputFile, "Auto-numbered split files are created using the specified Output file(which does " & _
                "not need to exist) by inserting a zero-based counter in the file extension.")
        Me.txtOutputFile.WordWrap = False
        '
        'rbFullScript
        '
        Me.rbFullScript.AutoSize = True
        Me.rbFullScript.Checked = True
        Me.rbFullScript.Location = New System.Drawing.Point(18, 18)
        Me.rbFullScript.Name = "rbFullScript"
        Me.rbFullScript.Size = New System.Drawing.Size(71, 17)
        Me.rbFullScript.TabIndex = 18
        Me.rbFullScript.TabStop = True
        Me.rbFullScript.Text = "Full Script"
        Me.toolTip1.SetToolTip(Me.rbFullScript, "Creates a complete script including scripting object, execution statement, variab" & _
                "les and documentation")
        Me.rbFullScript.UseVisualStyleBackColor = True
        '
        'rbCommandLine
        '
        Me.rbCommandLine.AutoSize = True
        Me.rbCommandLine.Location = New System.Drawing.Point(107, 16)
        Me.rbCommandLine.Name = "rbCommandLine"
        Me.rbCommandLine.Size = New System.Drawing.Size(122, 17)
        Me.rbCommandLine.TabIndex = 1
        Me.rbCommandLine.Text = "Single command line"
        Me.toolTip1.SetToolTip(Me.rbCommandLine, "Creates a single command line with arguments for all specified files and options.")
        Me.rbCommandLine.UseVisualStyleBackColor = True
        '
        'cboWriteDTD
        '
        Me.cboWriteDTD.Enabled = False
        Me.cboWriteDTD.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboWriteDTD.FormattingEnabled = True
        Me.cboWriteDTD.Items.AddRange(New Object() {"Every split file", "First split file only", "No split file", "            "})
        Me.cboWriteDTD.Location = New System.Drawing.Point(421, 144)
        Me.cboWriteDTD.Name = "cboWriteDTD"
        Me.cboWriteDTD.Size = New System.Drawing.Size(128, 24)
        Me.cboWriteDTD.TabIndex = 58
        Me.toolTip1.SetToolTip(Me.cboWriteDTD, "Ignored if XML has no DOCTYPE node")
        '
        'lblDoctype
        '
        Me.lblDoctype.AutoSize = True
        Me.lblDoctype.Location = New System.Drawing.Point(295, 150)
        Me.lblDoctype.Name = "lblDoctype"
        Me.lblDoctype.Size = New System.Drawing.Size(124, 13)
        Me.lblDoctype.TabIndex = 57
        Me.lblDoctype.Text = "Write DOCTYPE node in"
        Me.lblDoctype.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.toolTip1.SetToolTip(Me.lblDoctype, "Not enabled  if XML has no DOCTYPE node")
        '
        'btnRoot
        '
        Me.btnRoot.Enabled = False
        Me.btnRoot.Location = New System.Drawing.Point(436, 21)
        Me.btnRoot.Name = "btnRoot"
        Me.btnRoot.Size = New System.Drawing.Size(114, 21)
        Me.btnRoot.TabIndex = 59
        Me.btnRoot.TabStop = False
        Me.btnRoot.Text = "Insert XML File Root"
        Me.toolTip1.SetToolTip(Me.btnRoot, "Insert root node from XML File. ")
        Me.btnRoot.UseVisualStyleBackColor = True
        AddHandler Me.btnRoot.Click, AddressOf Me.btnRoot_Click
        '
        'chkHeader
        '
        Me.chkHeader.AutoSize = True
        Me.chkHeader.Location = New System.Drawing.Point(8, 44)
        Me.chkHeader.Name = "chkHeader"
        Me.chkHeader.Size = New System.Drawing.Size(388, 17)
        Me.chkHeader.TabIndex = 60
        Me.chkHeader.Text = "Write Header Element In Each Split File( all child nodes of header are written)"
        Me.toolTip1.SetToolTip(Me.chkHeader, "Header is the first element under the root")
        Me.chkHeader.UseVisualStyleBackColor = True
        '
        'btnSplit
        '
        Me.btnSplit.Location = New System.Drawing.Point(395, 519)
        Me.btnSplit.Name = "btnSplit"
        Me.btnSplit.Size = New System.Drawing.Size(99, 23)
        Me.btnSplit.TabIndex = 67
        Me.btnSplit.TabStop = False
        Me.btnSplit.Text = "Execute Split"
        Me.toolTip1.SetToolTip(Me.btnSplit, "Begin splitting the XML file without creating or using a script")
        Me.btnSplit.UseVisualStyleBackColor = True
        AddHandler Me.btnSplit.Click, AddressOf Me.btnSplit_Click
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(238, 13)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(99, 23)
        Me.btnStart.TabIndex = 20
        Me.btnStart.TabStop = False
        Me.btnStart.Text = "Generate Script"
        Me.toolTip1.SetToolTip(Me.btnStart, "Create and display script with option to run the script")
        Me.btnStart.UseVisualStyleBackColor = True
        AddHandler Me.btnStart.Click, AddressOf Me.btnStart_Click
        '
        'grpOptional
        '
        Me.grpOptional.BackColor = System.Drawing.Color.AliceBlue
        Me.grpOptional.Controls.Add(Me.lblOptionalItems)
        Me.grpOptional.Controls.Add(Me.chkAuto)
        Me.grpOptional.Controls.Add(Me.chkHeader)
        Me.grpOptional.Controls.Add(Me.btnRoot)
        Me.grpOptional.Controls.Add(Me.cboWriteDTD)
        Me.grpOptional.Controls.Add(Me.lblDoctype)
        Me.grpOptional.Controls.Add(Me.chkBOM)
        Me.grpOptional.Controls.Add(Me.label3)
        Me.grpOptional.Controls.Add(Me.cboEncoding)
        Me.grpOptional.Controls.Add(Me.btnAppendFile)
        Me.grpOptional.Controls.Add(Me.txtAppendFile)
        Me.grpOptional.Controls.Add(Me.label7)
        Me.grpOptional.Controls.Add(Me.btnIncludeFile)
        Me.grpOptional.Controls.Add(Me.txtIncludeFile)
        Me.grpOptional.Controls.Add(Me.label6)
        Me.grpOptional.Controls.Add(Me.txtThresholdElement)
        Me.grpOptional.Controls.Add(Me.lblThreshold)
        Me.grpOptional.Controls.Add(Me.lblRoot)
        Me.grpOptional.Controls.Add(Me.txtRootElement)
        Me.grpOptional.Location = New System.Drawing.Point(28, 316)
        Me.grpOptional.Name = "groupBox3"
        Me.grpOptional.Size = New System.Drawing.Size(555, 177)
        Me.grpOptional.TabIndex = 41
        Me.grpOptional.Text = "Optional Split Parameters"
        AddHandler Me.grpOptional.Paint, AddressOf Me.grpOptional_Paint
        '
        'lblOptionalItems
        '
        Me.lblOptionalItems.AutoSize = True
        Me.lblOptionalItems.Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOptionalItems.ForeColor = System.Drawing.Color.Navy
        Me.lblOptionalItems.Location = New System.Drawing.Point(1, 3)
        Me.lblOptionalItems.Name = "lblOptionalItems"
        Me.lblOptionalItems.Size = New System.Drawing.Size(134, 15)
        Me.lblOptionalItems.TabIndex = 66
        Me.lblOptionalItems.Text = "Optional Items For Output Files"
        '
        'chkAuto
        '
        Me.chkAuto.AutoSize = True
        Me.chkAuto.Location = New System.Drawing.Point(477, 64)
        Me.chkAuto.Name = "chkAuto"
        Me.chkAuto.Size = New System.Drawing.Size(48, 17)
        Me.chkAuto.TabIndex = 61
        Me.chkAuto.Text = "Auto"
        Me.chkAuto.UseVisualStyleBackColor = True
        Me.chkAuto.Visible = False
        AddHandler Me.chkAuto.CheckedChanged, AddressOf Me.checkAuto_CheckedChanged
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(6, 146)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(52, 13)
        Me.label3.TabIndex = 55
        Me.label3.Text = "Encoding"
        Me.label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'label7
        '
        Me.label7.AutoSize = True
        Me.label7.Location = New System.Drawing.Point(6, 122)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(66, 13)
        Me.label7.TabIndex = 49
        Me.label7.Text = "Append File:"
        '
        'label6
        '
        Me.label6.AutoSize = True
        Me.label6.Location = New System.Drawing.Point(6, 95)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(64, 13)
        Me.label6.TabIndex = 46
        Me.label6.Text = "Include File:"
        '
        'lblThreshold
        '
        Me.lblThreshold.AutoSize = True
        Me.lblThreshold.Location = New System.Drawing.Point(4, 68)
        Me.lblThreshold.Name = "lblThreshold"
        Me.lblThreshold.Size = New System.Drawing.Size(98, 13)
        Me.lblThreshold.TabIndex = 44
        Me.lblThreshold.Text = "Threshold Element:"
        '
        'lblRoot
        '
        Me.lblRoot.AutoSize = True
        Me.lblRoot.Location = New System.Drawing.Point(5, 23)
        Me.lblRoot.Name = "lblRoot"
        Me.lblRoot.Size = New System.Drawing.Size(71, 13)
        Me.lblRoot.TabIndex = 41
        Me.lblRoot.Text = "Root Element"
        '
        'grpScript
        '
        Me.grpScript.BackColor = System.Drawing.Color.Cornsilk
        Me.grpScript.Controls.Add(Me.lblScriptOptions)
        Me.grpScript.Controls.Add(Me.btnStart)
        Me.grpScript.Controls.Add(Me.rbCommandLine)
        Me.grpScript.Controls.Add(Me.rbFullScript)
        Me.grpScript.Location = New System.Drawing.Point(29, 506)
        Me.grpScript.Name = "grpScript"
        Me.grpScript.Size = New System.Drawing.Size(350, 43)
        Me.grpScript.TabIndex = 65
        Me.grpScript.Text = "Script Options"
        AddHandler Me.grpScript.Paint, AddressOf Me.panel_Paint
        '
        'lblScriptOptions
        '
        Me.lblScriptOptions.AutoSize = True
        Me.lblScriptOptions.Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScriptOptions.ForeColor = System.Drawing.Color.Navy
        Me.lblScriptOptions.Location = New System.Drawing.Point(4, 1)
        Me.lblScriptOptions.Name = "lblScriptOptions"
        Me.lblScriptOptions.Size = New System.Drawing.Size(64, 15)
        Me.lblScriptOptions.TabIndex = 65
        Me.lblScriptOptions.Text = "Script Options"
        '
        'grpRequired
        '
        Me.grpRequired.BackColor = System.Drawing.Color.LightGray
        Me.grpRequired.Controls.Add(Me.lblRequired)
        Me.grpRequired.Controls.Add(Me.btnXmlSplitFile)
        Me.grpRequired.Controls.Add(Me.label11)
        Me.grpRequired.Controls.Add(Me.txtXmlSplitFile)
        Me.grpRequired.Controls.Add(Me.btnXmlFile)
        Me.grpRequired.Controls.Add(Me.label2)
        Me.grpRequired.Controls.Add(Me.txtXmlFile)
        Me.grpRequired.Controls.Add(Me.btnOutputFile)
        Me.grpRequired.Controls.Add(Me.lblOutputFile)
        Me.grpRequired.Controls.Add(Me.txtOutputFile)
        Me.grpRequired.Location = New System.Drawing.Point(28, 204)
        Me.grpRequired.Name = "grpRequired"
        Me.grpRequired.Size = New System.Drawing.Size(555, 96)
        Me.grpRequired.TabIndex = 52
        Me.grpRequired.Text = "Required Files"
        AddHandler Me.grpRequired.Paint, AddressOf Me.grpRequired_Paint
        '
        'lblRequired
        '
        Me.lblRequired.AutoSize = True
        Me.lblRequired.Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRequired.ForeColor = System.Drawing.Color.Navy
        Me.lblRequired.Location = New System.Drawing.Point(1, 2)
        Me.lblRequired.Name = "lblRequired"
        Me.lblRequired.Size = New System.Drawing.Size(67, 15)
        Me.lblRequired.TabIndex = 65
        Me.lblRequired.Text = "Required Files"
        '
        'label11
        '
        Me.label11.AutoSize = True
        Me.label11.Location = New System.Drawing.Point(4, 73)
        Me.label11.Name = "label11"
        Me.label11.Size = New System.Drawing.Size(64, 13)
        Me.label11.TabIndex = 62
        Me.label11.Text = "XmlSplit.exe"
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(2, 22)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(48, 13)
        Me.label2.TabIndex = 59
        Me.label2.Text = "XML File"
        '
        'lblOutputFile
        '
        Me.lblOutputFile.AutoSize = True
        Me.lblOutputFile.Location = New System.Drawing.Point(5, 49)
        Me.lblOutputFile.Name = "lblOutputFile"
        Me.lblOutputFile.Size = New System.Drawing.Size(58, 13)
        Me.lblOutputFile.TabIndex = 56
        Me.lblOutputFile.Text = "Output File"
        '
        'toolStrip1
        '
        Me.toolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolStripLabelBuy, Me.toolStripLabelRegister, Me.toolStripLabelHelp, Me.toolStripLabelInfo, Me.toolStripLabelGenerate})
        Me.toolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.toolStrip1.Name = "toolStrip1"
        Me.toolStrip1.Size = New System.Drawing.Size(609, 25)
        Me.toolStrip1.TabIndex = 66
        Me.toolStrip1.Text = "toolStrip1"
        AddHandler Me.toolStrip1.ItemClicked, AddressOf Me.ToolStripLabelclick
        '
        'toolStripLabelBuy
        '
        Me.toolStripLabelBuy.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.toolStripLabelBuy.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.toolStripLabelBuy.Image = Global.SplitWizard.Properties.Resources.buyxmlsplit
        Me.toolStripLabelBuy.Name = "toolStripLabelBuy"
        Me.toolStripLabelBuy.Padding = New System.Windows.Forms.Padding(0, 0, 25, 0)
        Me.toolStripLabelBuy.Size = New System.Drawing.Size(67, 22)
        Me.toolStripLabelBuy.Text = "Buy"
        Me.toolStripLabelBuy.ToolTipText = "Visit our online store"
        '
        'toolStripLabelRegister
        '
        Me.toolStripLabelRegister.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.toolStripLabelRegister.Image = Global.SplitWizard.Properties.Resources.key
        Me.toolStripLabelRegister.Name = "toolStripLabelRegister"
        Me.toolStripLabelRegister.Padding = New System.Windows.Forms.Padding(0, 0, 25, 0)
        Me.toolStripLabelRegister.Size = New System.Drawing.Size(90, 22)
        Me.toolStripLabelRegister.Text = "Register"
        Me.toolStripLabelRegister.ToolTipText = "License Registration"
        AddHandler Me.toolStripLabelRegister.Click, AddressOf Me.LicenseRegister
        '
        'toolStripLabelHelp
        '
        Me.toolStripLabelHelp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.toolStripLabelHelp.Image = Global.SplitWizard.Properties.Resources.help
        Me.toolStripLabelHelp.IsLink = True
        Me.toolStripLabelHelp.Name = "toolStripLabelHelp"
        Me.toolStripLabelHelp.Padding = New System.Windows.Forms.Padding(0, 0, 25, 0)
        Me.toolStripLabelHelp.Size = New System.Drawing.Size(41, 22)
        Me.toolStripLabelHelp.ToolTipText = "Help"
        '
        'toolStripLabelInfo
        '
        Me.toolStripLabelInfo.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.toolStripLabelInfo.Image = Global.SplitWizard.Properties.Resources.Info
        Me.toolStripLabelInfo.IsLink = True
        Me.toolStripLabelInfo.Name = "toolStripLabelInfo"
        Me.toolStripLabelInfo.Padding = New System.Windows.Forms.Padding(0, 0, 25, 0)
        Me.toolStripLabelInfo.Size = New System.Drawing.Size(41, 22)
        Me.toolStripLabelInfo.ToolTipText = "About"
        '
        'toolStripLabelGenerate
        '
        Me.toolStripLabelGenerate.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.toolStripLabelGenerate.Image = Global.SplitWizard.Properties.Resources.document
        Me.toolStripLabelGenerate.Name = "toolStripLabelGenerate"
        Me.toolStripLabelGenerate.Padding = New System.Windows.Forms.Padding(0, 0, 25, 0)
        Me.toolStripLabelGenerate.Size = New System.Drawing.Size(41, 22)
        Me.toolStripLabelGenerate.ToolTipText = "Generate Script"
        Me.toolStripLabelGenerate.Visible = False
        '
        'statusStrip1
        '
        Me.statusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FilenameLabel, Me.fragCounter, Me.ElementLabel})
        Me.statusStrip1.Location = New System.Drawing.Point(0, 552)
        Me.statusStrip1.Name = "statusStrip1"
        Me.statusStrip1.Size = New System.Drawing.Size(609, 22)
        Me.statusStrip1.TabIndex = 68
        Me.statusStrip1.Text = "statusStrip1"
        '
        'FilenameLabel
        '
        Me.FilenameLabel.Name = "FilenameLabel"
        Me.FilenameLabel.Size = New System.Drawing.Size(25, 17)
        Me.FilenameLabel.Text = "File"
        '
        'fragCounter
        '
        Me.fragCounter.Margin = New System.Windows.Forms.Padding(150, 3, 0, 2)
        Me.fragCounter.Name = "fragCounter"
        Me.fragCounter.Size = New System.Drawing.Size(87, 17)
        Me.fragCounter.Text = "Files created:  0"
        '
        'ElementLabel
        '
        Me.ElementLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ElementLabel.Margin = New System.Windows.Forms.Padding(200, 3, 0, 2)
        Me.ElementLabel.Name = "ElementLabel"
        Me.ElementLabel.Size = New System.Drawing.Size(59, 17)
        Me.ElementLabel.Text = "Reading..."
        Me.ElementLabel.Visible = False
        '
        'SplitDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(609, 574)
        Me.Controls.Add(Me.statusStrip1)
        Me.Controls.Add(Me.btnSplit)
        Me.Controls.Add(Me.toolStrip1)
        Me.Controls.Add(Me.grpRequired)
        Me.Controls.Add(Me.grpScript)
        Me.Controls.Add(Me.grpOptional)
        Me.Controls.Add(Me.grpSplitMethod)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "SplitDialog"
        Me.Text = "XmlSplit Script Wizard"
        AddHandler Load, AddressOf Me.SplitFormLoad
        AddHandler Shown, AddressOf Me.DialogSplitFormShown
        AddHandler Me.KeyUp, AddressOf Me.SplitFormKeyUp
        AddHandler FormClosing, AddressOf Me.SplitFormClosing
        AddHandler ResizeEnd, AddressOf Me.SplitFormResizeEnd
        Me.grpSplitMethod.ResumeLayout(False)
        Me.grpSplitMethod.PerformLayout()
        Me.panelAnyOf.ResumeLayout(False)
        Me.panelAnyOf.PerformLayout()
        Me.grpOptional.ResumeLayout(False)
        Me.grpOptional.PerformLayout()
        Me.grpScript.ResumeLayout(False)
        Me.grpScript.PerformLayout()
        Me.grpRequired.ResumeLayout(False)
        Me.grpRequired.PerformLayout()
        Me.toolStrip1.ResumeLayout(False)
        Me.toolStrip1.PerformLayout()
        Me.statusStrip1.ResumeLayout(False)
        Me.statusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private components As System.ComponentModel.IContainer
    Private btnClose As System.Windows.Forms.Button
    Private grpSplitMethod As System.Windows.Forms.Panel
    Private rbTagChange As System.Windows.Forms.RadioButton
    Private rbnthElement As System.Windows.Forms.RadioButton
    Private txtNthElement As System.Windows.Forms.TextBox
    Private label1 As System.Windows.Forms.Label
    Private toolTip1 As System.Windows.Forms.ToolTip
    Private txtAttrChange As System.Windows.Forms.TextBox
    Private rbAttrValueChange As System.Windows.Forms.RadioButton
    Private label5 As System.Windows.Forms.Label
    Private txtNthElementDepth As System.Windows.Forms.TextBox
    Private txtTagnameDepth As System.Windows.Forms.TextBox
    Private txtAttributeValueDepth As System.Windows.Forms.TextBox
    Private grpOptional As System.Windows.Forms.Panel
    Private lblRoot As System.Windows.Forms.Label
    Private txtRootElement As System.Windows.Forms.TextBox
    Private txtIncludeFile As System.Windows.Forms.TextBox
    Private label6 As System.Windows.Forms.Label
    Private txtThresholdElement As System.Windows.Forms.TextBox
    Private btnIncludeFile As System.Windows.Forms.Button
    Private btnAppendFile As System.Windows.Forms.Button
    Private txtAppendFile As System.Windows.Forms.TextBox
    Private label7 As System.Windows.Forms.Label
    Private label8 As System.Windows.Forms.Label
    Private rbNSChanges As System.Windows.Forms.RadioButton
    Private txtNSDepth As System.Windows.Forms.TextBox
    Private rbAnyOf As System.Windows.Forms.RadioButton
    Private label9 As System.Windows.Forms.Label
    Private txtContains As System.Windows.Forms.TextBox
    Private txtNthElementName As System.Windows.Forms.TextBox
    Private lblThreshold As System.Windows.Forms.Label
    Private label3 As System.Windows.Forms.Label
    Private cboEncoding As System.Windows.Forms.ComboBox
    Private chkBOM As System.Windows.Forms.CheckBox
    Private grpScript As System.Windows.Forms.Panel
    Private grpRequired As System.Windows.Forms.Panel
    Private btnXmlSplitFile As System.Windows.Forms.Button
    Private label11 As System.Windows.Forms.Label
    Private txtXmlSplitFile As System.Windows.Forms.TextBox
    Private btnXmlFile As System.Windows.Forms.Button
    Private label2 As System.Windows.Forms.Label
    Private txtXmlFile As System.Windows.Forms.TextBox
    Private btnOutputFile As System.Windows.Forms.Button
    Private lblOutputFile As System.Windows.Forms.Label
    Private txtOutputFile As System.Windows.Forms.TextBox
    Private rbFullScript As System.Windows.Forms.RadioButton
    Private rbCommandLine As System.Windows.Forms.RadioButton
    Private toolStrip1 As System.Windows.Forms.ToolStrip
    Private toolStripLabelHelp As System.Windows.Forms.ToolStripLabel
    Private toolStripLabelGenerate As System.Windows.Forms.ToolStripLabel
    Private toolStripLabelInfo As System.Windows.Forms.ToolStripLabel
    Private cboWriteDTD As System.Windows.Forms.ComboBox
    Private lblDoctype As System.Windows.Forms.Label
    Private btnRoot As System.Windows.Forms.Button
    Private toolStripLabelRegister As System.Windows.Forms.ToolStripLabel
    Private label10 As System.Windows.Forms.Label
    Private label4 As System.Windows.Forms.Label
    Private toolStripLabelBuy As System.Windows.Forms.ToolStripLabel
    Private chkHeader As System.Windows.Forms.CheckBox
    Private chkAuto As System.Windows.Forms.CheckBox
    Private btnSplit As System.Windows.Forms.Button
    Private FilenameLabel As System.Windows.Forms.ToolStripStatusLabel
    Private ElementLabel As System.Windows.Forms.ToolStripStatusLabel
    Private fragCounter As System.Windows.Forms.ToolStripStatusLabel
    Public statusStrip1 As System.Windows.Forms.StatusStrip
    Private btnStart As System.Windows.Forms.Button
    Private panelAnyOf As System.Windows.Forms.Panel
    Private chkAnyCDATA As System.Windows.Forms.CheckBox
    Private chkAnyComment As System.Windows.Forms.CheckBox
    Private chkAnyPI As System.Windows.Forms.CheckBox
    Private lblSplitOptions As System.Windows.Forms.Label
    Private lblOptionalItems As System.Windows.Forms.Label
    Private lblRequired As System.Windows.Forms.Label
    Private lblScriptOptions As System.Windows.Forms.Label
End Class
