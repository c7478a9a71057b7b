' A Windows Forms wizard that collects the settings for splitting an XML file. It can build a
' command line, or VBScript and PowerShell scripts, that run XmlSplit.exe, or it can pass the same
' settings to SplitExecute. The Start button calls checkselections, which validates the form and
' copies trimmed values into private fields. It then calls CommandLineOptions, which turns those
' fields and the controls into the shared WSHcommand and PScommand strings and opens the Results
' form. The Split button runs the same checkselections and copies the fields into SplitExecute's
' shared members. Paths are restored from a config file on load and saved on closing, and an
' unregistered copy checks file size and split counts against IntroForm limits.
Imports System.IO
Imports System.Xml

Public Class SplitDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds one VBScript assignment line per option, each followed by an apostrophe comment, for
    ''' example d=2  ' depth. It is cleared by btnStart_Click and placed under the Variable
    ''' assignments heading of the generated script.
    ''' </summary>
    Private scriptFields As String = String.Empty  'variable declarations and assignments
    ''' <summary>
    ''' Starts as a comment line followed by "Dim ", and each option appends its letter and a comma.
    ''' The last comma is removed before use, giving for example Dim c,d,f,o,s,w,x.
    ''' </summary>
    Private scriptDeclarations As String = String.Empty  'list of variable names
    ''' <summary>
    ''' The PowerShell counterpart of scriptFields, using $-prefixed names and # comments. File
    ''' paths are wrapped in single quotes inside the double-quoted value, so paths with spaces
    ''' survive invoke-expression.
    ''' </summary>
    Private PSscriptFields As String = String.Empty  'variable declarations and assignments
    Private scriptName As String = String.Empty
    Private includeText As String = String.Empty
    ''' <summary>
    ''' thresholdElement, outputFileName, appendFileName and elementName are copied from their text
    ''' boxes by checkselections. An empty value leaves the matching option out of the command.
    ''' </summary>
    Private thresholdElement As String = String.Empty
    Private outputFileName As String = String.Empty
    Private appendFileName As String = String.Empty
    Private appendText As String = String.Empty
    Private elementName As String = String.Empty
    ''' <summary>
    ''' Holds the root start-tag contents without angle brackets, for example items id="7". It is
    ''' written by GetRoot, btnRoot_Click and txtRootElement_TextChanged, so the last of these to
    ''' run wins.
    ''' </summary>
    Private rootElement As String = String.Empty
    ''' <summary>
    ''' Only the element name before the first space, so items id="7" gives items. checkselections
    ''' recomputes it only when rootElement is not empty.
    ''' </summary>
    Private rootEndTag As String = String.Empty
    ''' <summary>
    ''' Set by checkselections: "1" for utf-8 or blank text, "2" for utf-16, "3" for iso-8859-1 and
    ''' "4" for utf-16 BE. Any other text leaves the previous value in place.
    ''' </summary>
    Private encodingCode As String = "" 'integer to pass to XmlSplit
    Private xmlfilename As String = String.Empty

    ''' <summary>
    ''' Kept between runs so repeated Start clicks reuse one Results window; CommandLineOptions
    ''' replaces it only when it is Nothing or disposed.
    ''' </summary>
    Private resultsform As Results

    ''' <summary>
    ''' These shared registration values are read by the trial checks throughout this form.
    ''' LicenseRegister clears regcode before RegForm is shown and goes on only if regcode is
    ''' non-empty afterwards.
    ''' </summary>
    Friend Shared licensedTo As String = String.Empty
    Friend Shared IsRegistered As Boolean = False
    Friend Shared IsRegisteredOnline As Boolean = False
    Friend Shared regcode As String = String.Empty
    'Flag controlling whether to generate complete script or just a command line
    Friend Shared IsFullScript As Boolean = False
    'Commands to be passed to a new process
    Friend Shared WSHcommand As String = String.Empty
    Friend Shared PScommand As String = String.Empty
    ''' <summary>
    ''' Collects diagnostic text from the catch in CommandLineOptions and from
    ''' UnhandledThreadExceptionHandler before an ErrorReport dialog is shown. It is only ever
    ''' appended to here.
    ''' </summary>
    Friend Shared errorTrace As String = String.Empty

    ''' <summary>
    ''' includeFile follows the include text box on every change through IncludeFileChanged and is
    ''' trimmed again in checkselections. autoInclude mirrors chkAuto. The two include element names
    ''' are only read in this file, as conditions for the /l and /m options.
    ''' </summary>
    Friend Shared includeFile As String = String.Empty
    Friend Shared firstIncludeElement As String = String.Empty
    Friend Shared lastIncludeElement As String = String.Empty
    Friend Shared autoInclude As Boolean = False

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Load handler that sets control defaults before the stored paths are read, so saved values
    ''' override the defaults. An unregistered copy gets an evaluation suffix on the title.
    ''' </summary>
    Private Sub SplitFormLoad(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not IsRegistered Then Me.Text = Me.Text & " Trial. For Evaluation Use Only"

        ' One ContextMenuStrip is shared by the include and append boxes, and all four items go to
        ' EditMenuItem_Click, which tells them apart by their text.
        Dim contextMenuStrip1 As ContextMenuStrip = Nothing
        Dim includeMenuItem_Copy As New ToolStripMenuItem("Copy", Nothing, AddressOf EditMenuItem_Click)
        Dim includeMenuItem_Cut As New ToolStripMenuItem("Cut", Nothing, AddressOf EditMenuItem_Click)
        Dim includeMenuItem_Paste As New ToolStripMenuItem("Paste", Nothing, AddressOf EditMenuItem_Click)
        Dim includeMenuItem_SelectAll As New ToolStripMenuItem("Select All", Nothing, AddressOf EditMenuItem_Click)
        contextMenuStrip1 = New ContextMenuStrip()
        contextMenuStrip1.Items.Add(includeMenuItem_Copy)
        contextMenuStrip1.Items.Add(includeMenuItem_Cut)
        contextMenuStrip1.Items.Add(includeMenuItem_Paste)
        contextMenuStrip1.Items.Add(includeMenuItem_SelectAll)
        txtIncludeFile.ContextMenuStrip = contextMenuStrip1
        txtAppendFile.ContextMenuStrip = contextMenuStrip1

        ' With KeyPreview on, SplitFormKeyUp receives F1 even while a text box or button has
        ' focus.
        Me.KeyPreview = True

        Me.CenterToParent()
        ' Checking this radio button raises rbnthElement_CheckedChanged, which enables the
        ' frequency, depth and element name boxes for the default split method.
        rbnthElement.Checked = True

        ' Index 0 is a blank entry, which CommandLineOptions treats as no /c option. Selecting
        ' index 1 makes utf-8 the default, which adds /c=1.
        cboEncoding.Items.Add("")
        cboEncoding.Items.Add("utf-8")
        cboEncoding.Items.Add("utf-16")
        cboEncoding.Items.Add("utf-16 BE")
        cboEncoding.Items.Add("iso-8859-1")
        cboEncoding.SelectedIndex = 1
        cboWriteDTD.SelectedIndex = 0
        ' The node-type boxes stay disabled until rbAnyOf_CheckedChanged enables them.
        chkAnyCDATA.Enabled = False
        chkAnyComment.Enabled = False
        chkAnyPI.Enabled = False

        ' Runs after the defaults so that saved paths fill the text boxes; a stored XML path also
        ' enables btnRoot.
        ReadConfigXmlFile()

        If IsRegistered Then
            toolStripLabelBuy.Visible = False
            toolStripLabelRegister.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Start handler. The builders are cleared here because CommandLineOptions only appends to
    ''' them, so a second click would otherwise repeat every option.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        WSHcommand = String.Empty
        PScommand = String.Empty
        scriptFields = String.Empty
        PSscriptFields = String.Empty
        scriptDeclarations = "' Variable declarations" & System.Environment.NewLine & "Dim "

        ' The order matters: checkselections fills encodingCode, rootElement, outputFileName and
        ' the other fields that CommandLineOptions reads.
        If Not checkselections() Then Return

        CommandLineOptions()

        ' The trial checks run only after the command has been built and the Results form shown. A
        ' count equal to maxUseCount gives a notice; a greater count hides this form, shows
        ' FormTrial with lblExpired, then closes.
        If Not IsRegistered AndAlso IntroForm.GetSplitCount() = IntroForm.maxUseCount Then
            System.Windows.Forms.MessageBox.Show("Please note: there is one split operation left in the trial.")
            Return
        End If

        If Not IsRegistered AndAlso IntroForm.GetSplitCount() > IntroForm.maxUseCount Then
            Me.Visible = False
            Dim formT As FormTrial = New FormTrial
            formT.Controls("lblExpired").Visible = True
            formT.ShowDialog()
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Checks the form in a fixed order and returns False at the first failure after a message.
    ''' Fields assigned before that point keep their new values.
    ''' </summary>
    Private Function checkselections() As Boolean
        ' A blank encoding text maps to "1", like utf-8. The blank entry still adds no /c option,
        ' because CommandLineOptions tests SelectedIndex, not this code.
        If cboEncoding.Text.Trim = "utf-8" OrElse String.IsNullOrEmpty(cboEncoding.Text.Trim) Then
            encodingCode = "1"
        ElseIf cboEncoding.Text.Trim = "utf-16" Then
            encodingCode = "2"
        ElseIf cboEncoding.Text.Trim = "iso-8859-1" Then
            encodingCode = "3"
        ElseIf cboEncoding.Text.Trim = "utf-16 BE" Then
            encodingCode = "4"
        End If

        If String.IsNullOrEmpty(txtRootElement.Text.Trim) Then
            Dim reply As DialogResult = MessageBox.Show("No root element specified: Split files MAY not be well-formed XML. Proceed anyway?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            If reply = DialogResult.No Then
                Return False
            End If
        ElseIf Not String.IsNullOrEmpty(txtRootElement.Text.Trim) Then
            rootElement = txtRootElement.Text.Trim
            ' The root text is made an empty element inside a fixed outer element, so items id="7"
            ' becomes a one-element fragment for ValidateRoot to parse; text such as a&b makes the
            ' parse fail.
            Dim testroot As String = String.Concat("<ax49g1><", rootElement, "/></ax49g1>")
            If Not ValidateRoot(testroot, False) Then
                Return False
            End If
        End If


        ' Example: items id="7" gives rootEndTag items, while a bare name is used as is.
        If Not String.IsNullOrEmpty(rootElement) Then
            If rootElement.Contains(" ") Then
                rootEndTag = rootElement.Substring(0, rootElement.IndexOf(" "))
            Else
                rootEndTag = rootElement
            End If

        End If

        If String.IsNullOrEmpty(txtXmlFile.Text) Then
            MessageBox.Show("XML document full path name required", "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        If String.IsNullOrEmpty(txtXmlSplitFile.Text) Then
            MessageBox.Show("XmlSplit.exe file full path name required", "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        outputFileName = txtOutputFile.Text.Trim
        If String.IsNullOrEmpty(outputFileName) Then
            MessageBox.Show("Output file full path name required", "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        ' Each split method has its own required boxes: frequency for nth element and attribute
        ' name for attribute change. Only the selected method's depth box is checked next, and
        ' rbAnyOf needs no depth.
        If rbnthElement.Checked AndAlso String.IsNullOrEmpty(txtNthElement.Text) Then
            MessageBox.Show("Frequency required for selected split method", "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        If rbAttrValueChange.Checked AndAlso String.IsNullOrEmpty(txtAttrChange.Text) Then
            MessageBox.Show("Attribute name is required", "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        If (rbnthElement.Checked AndAlso String.IsNullOrEmpty(txtNthElementDepth.Text)) OrElse (rbTagChange.Checked AndAlso String.IsNullOrEmpty(txtTagnameDepth.Text)) OrElse (rbAttrValueChange.Checked AndAlso String.IsNullOrEmpty(txtAttributeValueDepth.Text)) OrElse (rbNSChanges.Checked AndAlso String.IsNullOrEmpty(txtNSDepth.Text)) Then
            MessageBox.Show("A depth value is required", "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        If autoInclude AndAlso String.IsNullOrEmpty(txtThresholdElement.Text) Then
            Dim reply As DialogResult = MessageBox.Show("Threshold element is recommended when an include file is automatically created to prevent duplication. OK to proceed?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            If reply = DialogResult.No Then
                Return False
            End If
        End If

        If autoInclude AndAlso firstIncludeElement = rootElement Then
            MessageBox.Show("The First Include Element is the root of the XML file which is not allowed.", "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        'include file check when auto-create is unchecked in the parameter options
        If Not chkAuto.Checked AndAlso Not String.IsNullOrEmpty(includeFile) AndAlso Not File.Exists(includeFile) Then
            MessageBox.Show("Warning: Auto-create Include File is unchecked. The specified Include File does not exist. Clear the Include File name if you do not want an Include File in the split files.", "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        ' From here the validated values are copied into fields. includeFile is trimmed again, and
        ' the include and append texts are read only when those files exist.
        thresholdElement = txtThresholdElement.Text.Trim
        includeFile = txtIncludeFile.Text.Trim  'required
        If File.Exists(includeFile) Then
            includeText = GetIncludeText()
        End If

        appendFileName = txtAppendFile.Text.Trim
        If File.Exists(appendFileName) Then appendText = GetAppendText()

        elementName = txtNthElementName.Text

        ' Only the output path is passed with IsOutput True, so only it is probed for write
        ' access. The other three calls return True for any path.
        If Not CheckWriteFile(txtXmlFile.Text, False) Then
            MessageBox.Show("Access to a file has been denied. Select a different file." + System.Environment.NewLine + txtXmlFile.Text)
            Return False
        End If

        If Not CheckWriteFile(txtOutputFile.Text, True) Then
            MessageBox.Show("Access to a file has been denied. Select a different file. " + System.Environment.NewLine + txtOutputFile.Text)
            Return False
        End If


        If Not CheckWriteFile(txtAppendFile.Text, False) Then
            MessageBox.Show("Access to a file has been denied. Select a different file. " + System.Environment.NewLine + txtAppendFile.Text)
            Return False
        End If

        If Not CheckWriteFile(txtIncludeFile.Text, False) Then
            MessageBox.Show("Access to a file has been denied. Select a different file. " + System.Environment.NewLine + txtIncludeFile.Text)
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Builds the XmlSplit options in fixed letter order: a, b, c, d, e, f, g, h, i, l, m, n, o, p,
    ''' r, s, t, w, x. In command-line mode each option is appended to WSHcommand as /letter=value.
    ''' In full-script mode each option adds a reference to WSHcommand and PScommand, an assignment
    ''' to scriptFields and PSscriptFields, and its letter to scriptDeclarations. At the end these
    ''' pieces are assembled into whole scripts. It always finishes by showing the Results form,
    ''' even after an early Return or a caught exception.
    ''' </summary>
    Private Sub CommandLineOptions()

        Try
            ' In a full script the executable path becomes a quoted VBScript string. For
            ' PowerShell, a path with spaces uses the call operator, as in "& 'C:\Program
            ' Files\A\XmlSplit.exe' . A path without spaces starts a string concatenation, as in
            ' "C:\A\XmlSplit.exe" + " . Both forms are closed by the single quote character
            ' appended after $cmd= near the end.
            If rbFullScript.Checked Then
                WSHcommand = """" & txtXmlSplitFile.Text & """"
                If txtXmlSplitFile.Text.Contains(" ") Then
                    PScommand = """& '" & txtXmlSplitFile.Text & "' "
                Else
                    PScommand = """" & txtXmlSplitFile.Text & """ + """
                End If
            Else
                WSHcommand = txtXmlSplitFile.Text
            End If

            ' This first JoinCodeLine ends the executable's line, so each option that follows
            ' starts a new continued VBScript line.
            JoinCodeLine()

            If rbAttrValueChange.Checked Then
                If String.IsNullOrEmpty(txtAttrChange.Text) Then
                    MessageBox.Show("Attribute name required for selected split method")
                    Return
                End If

                If rbFullScript.Checked Then
                    ' In full-script mode each option becomes a continued VBScript line such as &
                    ' " /a=" & a _ and a PowerShell token such as /a=$a. The value itself goes
                    ' only into the assignment lines.
                    WSHcommand &= " & """
                    WSHcommand &= " /a="" & a"
                    scriptFields &= "a= """ & txtAttrChange.Text & """"
                    scriptFields &= "  ' attribute name" & System.Environment.NewLine
                    PScommand &= "/a=$a"
                    PSscriptFields &= "$a=""" & txtAttrChange.Text & """"
                    PSscriptFields &= "  # attribute" & System.Environment.NewLine
                Else
                    WSHcommand &= " /a=" & txtAttrChange.Text
                End If

                JoinCodeLine()
                scriptDeclarations &= "a,"

            End If

            If chkBOM.Checked Then
                If rbFullScript.Checked Then
                    WSHcommand &= " & """
                    WSHcommand &= " /b="" & b"
                    scriptFields &= "b=2"
                    scriptFields &= "  ' write byte order mark" & System.Environment.NewLine
                    PScommand &= "/b=$b"
                    PSscriptFields &= "$b=2"
                    PSscriptFields &= "  # byte order mark" & System.Environment.NewLine
                Else
                    WSHcommand &= " /b=2"
                End If
                JoinCodeLine()
                scriptDeclarations &= "b,"
            End If

            ' The /c option is added only when a non-blank encoding is selected, so the default
            ' utf-8 selection adds /c=1 and the blank entry adds nothing.
            If Not cboEncoding.SelectedIndex <= 0 Then
                If rbFullScript.Checked Then
                    WSHcommand &= " & """
                    WSHcommand &= " /c="" & c"
                    scriptFields &= "c=" & encodingCode
                    scriptFields &= "  ' encoding code" & System.Environment.NewLine
                    PScommand &= "/c=$c"
                    PSscriptFields &= "$c=""" & encodingCode & """"
                    PSscriptFields &= "  # encoding code" & System.Environment.NewLine
                Else
                    WSHcommand &= " /c=" & encodingCode
                End If
                JoinCodeLine()
                scriptDeclarations &= "c,"
            End If

            ' All four depth-based methods emit the same /d reference; only the text box that
            ' supplies the value differs.
            If rbFullScript.Checked Then
                If rbnthElement.Checked Then
                    WSHcommand &= " & """
                    WSHcommand &= " /d="" & d"
                ElseIf rbTagChange.Checked Then
                    WSHcommand &= " & """
                    WSHcommand &= " /d="" & d"
                ElseIf rbAttrValueChange.Checked Then
                    WSHcommand &= " & """
                    WSHcommand &= " /d="" & d"
                ElseIf rbNSChanges.Checked Then
                    WSHcommand &= " & """
                    WSHcommand &= " /d="" & d"
                End If

                If rbnthElement.Checked Then
                    scriptFields &= "d=" & txtNthElementDepth.Text
                ElseIf rbTagChange.Checked Then
                    scriptFields &= "d=" & txtTagnameDepth.Text
                ElseIf rbAttrValueChange.Checked Then
                    scriptFields &= "d=" & txtAttributeValueDepth.Text
                ElseIf rbNSChanges.Checked Then
                    scriptFields &= "d=" & txtNSDepth.Text
                End If

                If rbnthElement.Checked Then
                    PScommand += "/d=$d"
                ElseIf rbTagChange.Checked Then
                    PScommand += "/d=$d"
                ElseIf rbAttrValueChange.Checked Then
                    PScommand += "/d=$d"
                ElseIf rbNSChanges.Checked Then
                    PScommand += "/d=$d"
                End If

                If rbnthElement.Checked Then
                    PSscriptFields &= "$d=" & txtNthElementDepth.Text
                ElseIf rbTagChange.Checked Then
                    PSscriptFields &= "$d=" & txtTagnameDepth.Text
                ElseIf rbAttrValueChange.Checked Then
                    PSscriptFields &= "$d=" & txtAttributeValueDepth.Text
                ElseIf rbNSChanges.Checked Then
                    PSscriptFields &= "$d=" & txtNSDepth.Text
                End If

            Else
                If rbnthElement.Checked Then
                    WSHcommand = WSHcommand + " /d=" + txtNthElementDepth.Text
                ElseIf rbTagChange.Checked Then
                    WSHcommand = WSHcommand + " /d=" + txtTagnameDepth.Text
                ElseIf rbAttrValueChange.Checked Then
                    WSHcommand = WSHcommand + " /d=" + txtAttributeValueDepth.Text
                ElseIf rbNSChanges.Checked Then
                    WSHcommand = WSHcommand + " /d=" + txtNSDepth.Text
                End If
            End If
            'split by selected nodetypes does not need  depth
            If Not rbAnyOf.Checked Then
                ' The JoinCodeLine call, the depth comment and the d declaration are all skipped
                ' for rbAnyOf, because no /d segment was added for that method.
                JoinCodeLine()
                scriptFields &= "  ' depth" & System.Environment.NewLine
                PSscriptFields &= "  # depth" & System.Environment.NewLine
                scriptDeclarations &= "d,"
            End If

            If rbnthElement.Checked AndAlso Not String.IsNullOrEmpty(txtNthElementName.Text) Then
                If rbFullScript.Checked Then
                    WSHcommand &= " & """
                    WSHcommand &= " /e="" & e"
                    scriptFields &= "e= """ & txtNthElementName.Text & """"
                    scriptFields &= "  ' element name" & System.Environment.NewLine
                    PScommand += "/e=$e"
                    PSscriptFields &= "$e=""" & txtNthElementName.Text & """"
                    PSscriptFields &= "  # element name" & System.Environment.NewLine
                Else
                    WSHcommand = WSHcommand + " /e=" + txtNthElementName.Text
                End If
                JoinCodeLine()
                scriptDeclarations &= "e,"
            End If

            If rbnthElement.Checked Then
                If rbFullScript.Checked Then
                    WSHcommand &= " & """
                    WSHcommand &= " /f="" & f"
                    scriptFields &= "f=" & txtNthElement.Text
                    scriptFields &= "  ' frequency" & System.Environment.NewLine
                    PScommand &= "/f=$f"
                    PSscriptFields &= "$f=" & txtNthElement.Text
                    PSscriptFields &= "  # frequency" & System.Environment.NewLine
                Else
                    WSHcommand = WSHcommand + " /f=" + txtNthElement.Text
                End If
                JoinCodeLine()
                scriptDeclarations &= "f,"
            End If

            ' The /g contains-string option applies only to the node-type method and is left out
            ' when the box is empty.
            If rbAnyOf.Checked AndAlso Not String.IsNullOrEmpty(txtContains.Text) Then
                If rbFullScript.Checked Then
                    WSHcommand &= " & """
                    WSHcommand &= " /g="" & g"
                    scriptFields &= "g= """ & txtContains.Text & """"
                    scriptFields &= "  ' contains string" & System.Environment.NewLine
                    PScommand &= "/g=$g"
                    PSscriptFields &= "$g=""" & txtContains.Text & """"
                    PSscriptFields &= "  # contains string" & System.Environment.NewLine
                Else
                    WSHcommand = WSHcommand + " /g=" + txtContains.Text
                End If
                JoinCodeLine()
                scriptDeclarations &= "g,"
            End If

            If chkHeader.Checked Then
                If rbFullScript.Checked Then
                    WSHcommand &= " & """
                    WSHcommand &= " /h="" & h"
                    scriptFields &= "h= ""true"""
                    scriptFields &= "  ' write header element in each split file" & System.Environment.NewLine
                    PScommand &= "/h=$h"
                    PSscriptFields &= "$h=""true"""
                    PSscriptFields &= "  # write header element in each split file" & System.Environment.NewLine
                Else
                    WSHcommand &= " /h=true"
                End If
                JoinCodeLine()
                scriptDeclarations &= "h,"
            End If
            'Include file.  If user has unchecked "create option but file exists,
            'we add it to the sccript so it can be executed.  But otherwise it is considered a mistake and not added to the script.
            If Not String.IsNullOrEmpty(includeFile) Then
                If rbFullScript.Checked Then
                    'Attention to quoting:  filename may have spaces:
                    'We request the user not to use quotes in the filename because inline quoting is unreliable.
                    'Instead we quote it when constructing the cmd line here
                    'but it is quoted in the  xml element because the date file is xml
                    'If the user enters the quoted full path and filename it will not work either a way.
                    scriptFields &= "  'include file" & System.Environment.NewLine
                    scriptFields &= "i= """ & includeFile & """" & System.Environment.NewLine
                    WSHcommand &= " & """
                    ' This VB literal produces & " /i=" & """" & i & """" in the script. In
                    ' VBScript """" is a one-character quote string, so the run-time command reads
                    ' /i="C:\My Files\inc.xml" and a path with spaces stays one argument.
                    WSHcommand &= " /i="" & """"""""  & i & """""""""
                    PSscriptFields &= "  # include file" & System.Environment.NewLine
                    ' The PowerShell value becomes $i= "'C:\My Files\inc.xml'", so the single
                    ' quotes stay inside the string and keep the path as one token when $cmd is
                    ' run with invoke-expression.
                    PSscriptFields &= "$i= ""'" & includeFile & "'""" & System.Environment.NewLine
                    PScommand &= "/i=$i"
                Else
                    WSHcommand = WSHcommand + " /i=""" & includeFile & """"
                End If
                JoinCodeLine()
                scriptDeclarations &= "i,"
            End If

            ' /l needs autoInclude and a first include element. /m below also needs the last
            ' include element, so /m is never emitted without /l.
            If autoInclude AndAlso Not String.IsNullOrEmpty(firstIncludeElement) Then
                If rbFullScript.Checked Then
                    WSHcommand &= " & """
                    WSHcommand &= " /l="" & l"
                    scriptFields &= "l= """ & firstIncludeElement & """"
                    scriptFields &= "  '  first include element" & System.Environment.NewLine
                    PScommand &= "/l=$l"
                    PSscriptFields &= "$l=""" & firstIncludeElement & """"
                    PSscriptFields &= "  # first include element" & System.Environment.NewLine
                Else
                    WSHcommand = WSHcommand + " /l=" + firstIncludeElement
                End If
                JoinCodeLine()
                scriptDeclarations &= "l,"
            End If

            If autoInclude AndAlso Not String.IsNullOrEmpty(firstIncludeElement) AndAlso Not String.IsNullOrEmpty(lastIncludeElement) Then
                If rbFullScript.Checked Then
                    WSHcommand &= " & """
                    WSHcommand &= " /m="" & m"
                    scriptFields &= "m= """ & lastIncludeElement & """"
                    scriptFields &= "  ' last include element" & System.Environment.NewLine
                    PScommand &= "/m=$m"
                    PSscriptFields &= "$m=""" & lastIncludeElement & """"
                    PSscriptFields &= "  # last include element" & System.Environment.NewLine
                Else
                    WSHcommand = WSHcommand + " /m=" + lastIncludeElement
                End If
                JoinCodeLine()
                scriptDeclarations &= "m,"
            End If

            ' This check returns after the earlier options have been appended, so only the Results
            ' form is shown and the command stops before /n.
            If rbAnyOf.Checked Then
                If Not chkAnyCDATA.Checked AndAlso Not chkAnyComment.Checked AndAlso Not chkAnyPI.Checked Then
                    MessageBox.Show("At least one node type must be selected for the selected split method.")
                    Return
                End If

                ' Builds a comma list and drops the final comma. CDATA and ProcessingInstruction
                ' checked gives CDATA,ProcessingInstruction.
                Dim strValues As String = String.Empty
                If chkAnyCDATA.Checked Then strValues &= "CDATA,"
                If chkAnyComment.Checked Then strValues &= "Comment,"
                If chkAnyPI.Checked Then strValues &= "ProcessingInstruction,"
                strValues = strValues.Remove(strValues.Length - 1)

                If rbFullScript.Checked Then
                    WSHcommand &= " & """
                    WSHcommand &= " /n="" & n"
                    scriptFields &= "n= """ & strValues & """"
                    scriptFields &= "  ' list of node types" & System.Environment.NewLine
                    PScommand &= "/n=$n"
                    PSscriptFields &= "$n=""" & strValues & """"
                    PSscriptFields &= "  # list of node types" & System.Environment.NewLine
                Else
                    WSHcommand = WSHcommand + " /n=" + strValues
                End If
                JoinCodeLine()
                scriptDeclarations &= "n,"
            End If


            ' The output option is always emitted, and its path is quoted the same way as the
            ' include file.
            If rbFullScript.Checked Then
                scriptFields &= "  'output base file name for naming the split files" & System.Environment.NewLine
                scriptFields &= "o= """ & outputFileName & """" & System.Environment.NewLine
                WSHcommand &= " & """
                WSHcommand &= " /o="" & """"""""  & o & """""""""
                PSscriptFields &= "  # output base file name for naming the split files" & System.Environment.NewLine
                PSscriptFields &= "$o= ""'" & outputFileName & "'""" & System.Environment.NewLine
                PScommand &= "/o=$o"

            Else
                WSHcommand &= " /o=""" & outputFileName & """"
            End If

            JoinCodeLine()
            scriptDeclarations &= "o,"

            If Not String.IsNullOrEmpty(appendFileName) Then
                If rbFullScript.Checked Then

                    'Same comment as for includefile
                    scriptFields &= "  'append file" & System.Environment.NewLine
                    scriptFields &= "p= """ & appendFileName & """" & System.Environment.NewLine
                    WSHcommand &= " & """
                    WSHcommand &= " /p="" & """"""""  & p & """""""""
                    PSscriptFields &= "  # append file" & System.Environment.NewLine
                    PSscriptFields &= "$p= ""'" & appendFileName & "'""" & System.Environment.NewLine
                    PScommand &= "/p=$p"
                Else
                    WSHcommand &= " /p=""" & appendFileName & """"
                End If
                JoinCodeLine()
                scriptDeclarations &= "p,"
            End If

            If Not String.IsNullOrEmpty(rootElement) Then
                ' GetRoot copies each attribute's own quote character, so double quotes are
                ' changed to apostrophes here: items id="7" becomes items id='7', which can then
                ' sit inside quoted script strings and command arguments.
                rootElement = rootElement.Replace(ControlChars.Quote, "'")
                If rbFullScript.Checked Then
                    WSHcommand &= " & """
                    WSHcommand &= " /r="" & r"
                    scriptFields &= "  ' root element" & System.Environment.NewLine
                    ' A root with attributes contains spaces, so in VBScript it is wrapped in
                    ' chr(34), giving the value "items id='7'" with real quotes. In PowerShell the
                    ' doubled quotes do the same, and on the command line the value is quoted
                    ' directly.
                    If rootElement.Contains(" ") Then
                        scriptFields &= "r= chr(34) & """ & rootElement & """ & chr(34)"
                    Else
                        scriptFields &= "r= """ & rootElement & """"
                    End If
                    scriptFields &= System.Environment.NewLine
                    PSscriptFields &= "  #root element" & System.Environment.NewLine
                    PScommand &= "/r=$r"
                    If rootElement.Contains(" ") Then
                        PSscriptFields &= "$r= """ & """""" & rootElement & """""" & """"
                    Else
                        PSscriptFields &= "$r= """ & rootElement & """"
                    End If
                    PSscriptFields &= System.Environment.NewLine

                Else
                    If rootElement.Contains(" ") Then
                        WSHcommand = WSHcommand + " /r=""" + rootElement + """"
                    Else
                        WSHcommand = WSHcommand + " /r=" + rootElement
                    End If

                End If
                JoinCodeLine()
                scriptDeclarations &= "r,"
            End If

            ' The split method number is 1 for nth element, 2 for tag change, 3 for attribute
            ' value change, 4 for namespace change and 5 for node types. btnSplit_Click uses the
            ' same numbering.
            If rbFullScript.Checked Then
                WSHcommand &= " & """
                WSHcommand &= " /s="" & s"
                If rbnthElement.Checked Then
                    scriptFields &= "s=1"
                ElseIf rbTagChange.Checked Then
                    scriptFields &= "s=2"
                ElseIf rbAttrValueChange.Checked Then
                    scriptFields &= "s=3"
                ElseIf rbNSChanges.Checked Then
                    scriptFields &= "s=4"
                ElseIf rbAnyOf.Checked Then
                    scriptFields &= "s=5"
                End If
                scriptFields &= "  ' split method" & System.Environment.NewLine
                PScommand &= "/s=$s"
                If rbnthElement.Checked Then
                    PSscriptFields &= "$s=1"
                ElseIf rbTagChange.Checked Then
                    PSscriptFields &= "$s=2"
                ElseIf rbAttrValueChange.Checked Then
                    PSscriptFields &= "$s=3"
                ElseIf rbNSChanges.Checked Then
                    PSscriptFields &= "$s=4"
                ElseIf rbAnyOf.Checked Then
                    PSscriptFields &= "$s=5"
                End If
                PSscriptFields &= " # split method" & System.Environment.NewLine
            Else
                If rbnthElement.Checked Then
                    WSHcommand &= " /s=1"
                ElseIf rbTagChange.Checked Then
                    WSHcommand &= " /s=2"
                ElseIf rbAttrValueChange.Checked Then
                    WSHcommand &= " /s=3"
                ElseIf rbNSChanges.Checked Then
                    WSHcommand &= " /s=4"
                ElseIf rbAnyOf.Checked Then
                    WSHcommand &= " /s=5"
                End If

            End If
            JoinCodeLine()
            scriptDeclarations &= "s,"

            If Not String.IsNullOrEmpty(thresholdElement) Then
                If rbFullScript.Checked Then
                    WSHcommand &= " & """
                    WSHcommand &= " /t="" & t"
                    scriptFields &= "t= """ & thresholdElement & """"
                    scriptFields &= "  ' threshold element" & System.Environment.NewLine
                    PScommand &= "/t=$t"
                    PSscriptFields &= "$t=""" & thresholdElement & """"
                    PSscriptFields &= "  # threshold element" & System.Environment.NewLine
                Else
                    WSHcommand = WSHcommand + " /t=" + thresholdElement
                End If
                JoinCodeLine()
                scriptDeclarations &= "t,"
            End If

            ' DOCTYPE handling is sent as the combo index plus one, so indexes 0 to 2 become
            ' /w="1" to /w="3". With no selection (index -1) the option is left out.
            If cboWriteDTD.SelectedIndex >= 0 AndAlso cboWriteDTD.SelectedIndex <= 2 Then
                Dim index As Integer = cboWriteDTD.SelectedIndex + 1
                If rbFullScript.Checked Then
                    scriptFields &= "w= """ & index.ToString & """"
                    scriptFields &= "  ' write DOCTYPE node(ignored if no DOCTYPE)" & System.Environment.NewLine
                    WSHcommand &= " & """
                    WSHcommand &= " /w="" & """"""""  & w & """""""""
                    PSscriptFields &= "$w= ""'" & index.ToString & "'"""
                    PSscriptFields &= "  # write DOCTYPE node(ignored if no DOCTYPE)" & System.Environment.NewLine
                    PScommand &= "/w=$w"
                Else
                    WSHcommand &= " /w=""" & index.ToString & """"
                End If
                JoinCodeLine()
                scriptDeclarations &= "w,"
            End If

            If String.IsNullOrEmpty(txtXmlFile.Text) Then
                MessageBox.Show("XML file is required.")
                Return
            End If

            ' The trial limit applies only to an existing file. The message shows maxFileSize in
            ' whole megabytes of 1000000 bytes, so a limit of 5000000 would read 5 MB.
            If Not IsRegistered AndAlso File.Exists(txtXmlFile.Text) Then
                If New FileInfo(txtXmlFile.Text).Length > IntroForm.maxFileSize Then
                    MessageBox.Show(("Selected file exceeds trial file size limit: " & String.Format("{0:N0} MB", IntroForm.maxFileSize \ 1000000)))
                    Return
                End If
            End If

            If rbFullScript.Checked Then
                scriptFields &= "x= """ & txtXmlFile.Text & """"
                WSHcommand &= " & """
                WSHcommand &= " /x="" & """"""""  & x & """""""""
                PSscriptFields &= " # XML document" & System.Environment.NewLine
                PSscriptFields &= "$x= ""'" & txtXmlFile.Text & "'"""
                PScommand &= "/x=$x"
            Else
                WSHcommand = WSHcommand + " /x=""" & txtXmlFile.Text & """"
                ' In command-line mode both commands are the same string, for example
                ' C:\A\XmlSplit.exe /c=1 /d=2 /f=100 /o="C:\out\part.xml" /s=1 /w="1"
                ' /x="C:\in\big.xml".
                PScommand = WSHcommand
            End If
            scriptDeclarations &= "x,"

            If rbFullScript.Checked Then
                Dim wshScript As String = String.Empty
                Dim psScript As String = String.Empty
                If rbFullScript.Checked Then
                    ' Removes the comma left by the last option so that the Dim statement ends
                    ' cleanly, as in Dim c,d,f,o,s,w,x.
                    If scriptDeclarations.EndsWith(",") Then
                        scriptDeclarations = scriptDeclarations.Remove(scriptDeclarations.Length - 1)
                    End If
                    wshScript &= "' Create the Windows Script Host object" & System.Environment.NewLine
                    wshScript &= " Set oShell=CreateObject(""WScript.shell"")" & System.Environment.NewLine
                    wshScript &= scriptDeclarations & System.Environment.NewLine
                    wshScript &= "' Variable assignments" & System.Environment.NewLine
                    wshScript &= scriptFields & System.Environment.NewLine
                    wshScript &= "' Command for executing the script" & System.Environment.NewLine
                    ' WshShell.Exec returns at once, so the generated script polls the Status
                    ' property every 100 ms while it is 0 (still running) before it echoes the
                    ' exit code.
                    wshScript &= "Set oExec=oShell.Exec(" & WSHcommand & ")" & System.Environment.NewLine
                    wshScript &= "' Wait until script finishes execution" & System.Environment.NewLine
                    wshScript &= "Do While( oExec.Status = 0)" & System.Environment.NewLine
                    wshScript &= "WScript.Sleep 100" & System.Environment.NewLine
                    wshScript &= "Loop" & System.Environment.NewLine
                    wshScript &= "' Display the exit code: zero means no errors. Add comment character to block it." & System.Environment.NewLine
                    wshScript &= "wscript.echo ""XmlSplit exit code ="" & oExec.ExitCode "

                    psScript &= " # Variable assignments" & System.Environment.NewLine
                    psScript &= PSscriptFields & System.Environment.NewLine
                    psScript &= " # Command for executing the script" & System.Environment.NewLine
                    ' The quote character appended here closes the string opened when PScommand
                    ' was started, giving for example $cmd="& 'C:\Program Files\A\XmlSplit.exe'
                    ' /c=$c /d=$d /x=$x".
                    psScript &= "$cmd=" & PScommand
                    psScript &= """"
                    psScript &= System.Environment.NewLine
                    psScript &= " # Display exeution message: comment to not show it" & System.Environment.NewLine
                    psScript &= """Executing XmlSplit...""" & System.Environment.NewLine
                    psScript &= " # execute the script" & System.Environment.NewLine
                    psScript &= "invoke-expression $cmd" & System.Environment.NewLine
                    psScript &= " # Display exit code: comment to block it" & System.Environment.NewLine
                    psScript &= """XmlSplit exit code = $LASTEXITCODE""" & System.Environment.NewLine
                    psScript &= " # Keep console window from closing: comment to close it" & System.Environment.NewLine
                    psScript &= "powershell.exe -noexit"

                Else
                    wshScript = " Set oShell=CreateObject(""WScript.shell"")" & System.Environment.NewLine
                    wshScript &= "Set oExec=oShell.Exec(" & WSHcommand & ")" & System.Environment.NewLine
                    wshScript &= "Do While( oExec.Status = 0)" & System.Environment.NewLine
                    wshScript &= "WScript.Sleep 100" & System.Environment.NewLine
                    wshScript &= "Loop" & System.Environment.NewLine
                    wshScript &= "wscript.echo ""XmlSplit exit code ="" & oExec.ExitCode "
                End If
                ' From here on WSHcommand and PScommand hold complete scripts rather than single
                ' commands; IsFullScript, set below, tells readers which form they hold.
                WSHcommand = wshScript
                PScommand = psScript
            End If

        Catch ex As Exception
            ' Any exception while building the command is recorded, with the partial builder
            ' contents and the stack trace, in the shared errorTrace before an ErrorReport dialog
            ' is shown. The Results form is still opened afterwards.
            errorTrace &= ex.Message & System.Environment.NewLine & System.Environment.NewLine
            errorTrace &= "WSHcommand " & WSHcommand & System.Environment.NewLine
            errorTrace &= "PScommand " & PScommand & System.Environment.NewLine
            errorTrace &= "scriptFields " & scriptFields & System.Environment.NewLine
            errorTrace &= "scriptDeclarations " & scriptDeclarations & System.Environment.NewLine
            errorTrace &= "PSscriptFields " & PSscriptFields & System.Environment.NewLine
            errorTrace &= "PSscriptFields " & System.Environment.NewLine & System.Environment.NewLine
            errorTrace &= ex.StackTrace

            Dim f As ErrorReport = New ErrorReport
            f.ShowDialog()
        End Try

        If rbFullScript.Checked Then
            SplitDialog.IsFullScript = True
        Else
            SplitDialog.IsFullScript = False
        End If

        ' Created on first use, and again once closed by its title bar; its Close button only
        ' hides it, so it is reused. Show is not modal, so the wizard stays usable.
        If resultsform Is Nothing OrElse resultsform.IsDisposed Then
            resultsform = New Results(Me)
        End If

        resultsform.Show()
        resultsform.Focus()

    End Sub


    ''' <summary>
    ''' Writes the given paths to the settings file, together with stored usage, version and key
    ''' values. When the file already exists these values come from IntroForm readers; otherwise
    ''' they are seeded with encoded initial values. Every exception is swallowed, so a failed save
    ''' leaves the old file in whatever state the writer reached.
    ''' </summary>
    Friend Shared Sub SaveUserSettings(ByVal include As String, ByVal append As String, ByVal output As String, ByVal xmlfile As String, ByVal xmlsplit As String)

        Try
            'Ensure that the folder exists:  confirms install is good
            Dim commonAppPath As String = (IntroForm.commonAppFolder + KeyMaterial.DataFolder)
            If Not IO.Directory.Exists(commonAppPath) Then
                System.Windows.Forms.MessageBox.Show((KeyMaterial.InstallErrorMessage + System.Environment.NewLine))
                System.Windows.Forms.Application.Exit()
            End If

            Dim m As Misc = New Misc
            Dim configFilePath As String = (IntroForm.commonAppFolder + KeyMaterial.SettingsFile)
            Dim dte As String = String.Empty
            Dim ver As String = String.Empty
            Dim pth As String = String.Empty
            Dim usa As String = String.Empty
            If File.Exists(configFilePath) Then
                dte = IntroForm.ReadStoredOwner()
                ver = IntroForm.GetStoredVersion()
                pth = IntroForm.ReadStoredKey()
                usa = IntroForm.ReadRegisteredVersion()
            Else
                dte = m.Encode(KeyMaterial.InitialUsage)
                Dim tmp As String = FindXmlSplitPath()
                If Not String.IsNullOrEmpty(tmp) Then
                    ver = System.Diagnostics.FileVersionInfo.GetVersionInfo(FindXmlSplitPath()).FileVersion
                    ver = ver.Replace(".", "")
                End If
                pth = m.Encode((KeyMaterial.TrialPrefix + System.DateTime.Now.ToShortDateString + " "))
            End If

            ' An empty XmlSplit path is replaced by the default install location found by
            ' FindXmlSplitPath, which may itself be empty.
            If String.IsNullOrEmpty(xmlsplit) Then
                xmlsplit = FindXmlSplitPath()
            End If

            Dim settings As XmlWriterSettings = New XmlWriterSettings()
            ' The elements are written in a fixed order, one per line. The license element, with
            ' its encoded attribute, is written only when a registered version value was read from
            ' the existing file.
            Using w As XmlWriter = XmlWriter.Create(configFilePath, settings)
                w.WriteWhitespace(System.Environment.NewLine)
                w.WriteStartElement(KeyMaterial.SettingsRoot)
                w.WriteWhitespace(System.Environment.NewLine)
                w.WriteElementString(KeyMaterial.IncludeTag, include)
                w.WriteWhitespace(System.Environment.NewLine)
                w.WriteElementString(KeyMaterial.AppendTag, append)
                w.WriteWhitespace(System.Environment.NewLine)
                w.WriteElementString(KeyMaterial.OutputTag, output)
                w.WriteWhitespace(System.Environment.NewLine)
                w.WriteElementString(KeyMaterial.XmlFileTag, xmlfile)
                w.WriteWhitespace(System.Environment.NewLine)
                w.WriteElementString(KeyMaterial.XmlSplitTag, xmlsplit)
                w.WriteWhitespace(System.Environment.NewLine)
                w.WriteElementString(KeyMaterial.UsageTag, dte)
                w.WriteWhitespace(System.Environment.NewLine)
                w.WriteElementString(KeyMaterial.VersionTag, ver)
                w.WriteWhitespace(System.Environment.NewLine)
                w.WriteElementString(KeyMaterial.KeyTag, pth)
                w.WriteWhitespace(System.Environment.NewLine)
                If Not String.IsNullOrEmpty(usa) Then
                    w.WriteStartElement(KeyMaterial.LicenseTag)
                    w.WriteAttributeString(KeyMaterial.LicenseAttribute, m.Encode(usa))
                    w.WriteEndElement()
                    w.WriteWhitespace(System.Environment.NewLine)
                End If
                w.WriteEndElement()
                w.Flush()
            End Using

        Catch ex As Exception
            'error is not fatal: some kind of read only permissions problem?
        End Try
    End Sub

    ''' <summary>
    ''' Returns the XmlSplit.exe path under the Program Files folder. If that file is missing and
    ''' the path contains the Program Files check text, it tries the x86 folder name. It returns an
    ''' empty string when neither file exists.
    ''' </summary>
    Friend Shared Function FindXmlSplitPath() As String
        Dim xmlcompath As String = String.Empty
        Dim buildercompath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ProgramFiles)
        buildercompath += KeyMaterial.XmlSplitRelativePath
        If File.Exists(buildercompath) Then
            xmlcompath = buildercompath
        Else
            If buildercompath.Contains(KeyMaterial.ProgramFilesCheck) Then
                buildercompath = buildercompath.Replace(KeyMaterial.ProgramFilesName, KeyMaterial.ProgramFilesX86Name)
                If Not File.Exists(buildercompath) Then
                    xmlcompath = String.Empty
                Else
                    xmlcompath = buildercompath
                End If
            End If
        End If
        Return xmlcompath
    End Function

    ''' <summary>
    ''' Only in full-script mode: the space and underscore followed by a newline form VBScript's
    ''' line continuation, so the Exec argument spans lines; PowerShell tokens only need a
    ''' separating space.
    ''' </summary>
    Private Sub JoinCodeLine()
        If rbFullScript.Checked Then
            WSHcommand += " _" + System.Environment.NewLine
            PScommand += " "
        End If
    End Sub

    ''' <summary>
    ''' An unregistered copy hides the form first so that the FormTrial dialog raised by
    ''' SplitFormClosing appears on its own.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not IsRegistered Then Me.Visible = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs for every close, including the trial-expiry closes. It shows remaining days and splits
    ''' to an unregistered user, for example maxUseCount 10 and 7 splits used gives Splits left: 3.
    ''' It then always saves the current paths.
    ''' </summary>
    Private Sub SplitFormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        If Not IsRegistered Then
            Me.Visible = False
            Dim formT As FormTrial = New FormTrial
            formT.Controls("lblExpired").Visible = True
            formT.Controls("lblExpired").Text = "Trial days left: " + IntroForm.daysLeft.ToString + ". Splits left: " + Convert.ToString((IntroForm.maxUseCount - IntroForm.GetSplitCount()))
            formT.ShowDialog()
        End If
        SaveUserSettings(txtIncludeFile.Text, txtAppendFile.Text, txtOutputFile.Text, txtXmlFile.Text, txtXmlSplitFile.Text)
    End Sub

    ''' <summary>
    ''' Each split-method radio handler enables only the text boxes its method reads, so
    ''' checkselections and CommandLineOptions see disabled boxes for the other methods.
    ''' </summary>
    Private Sub rbnthElement_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.rbnthElement.Checked Then
            txtNthElement.Enabled = True
            txtNthElementDepth.Enabled = True
            txtNthElementName.Enabled = True
        Else
            txtNthElement.Enabled = False
            txtNthElementDepth.Enabled = False
            txtNthElementName.Enabled = False
        End If
    End Sub

    Private Sub rbTagChange_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If rbTagChange.Checked Then
            txtTagnameDepth.Enabled = True
        Else
            txtTagnameDepth.Enabled = False
        End If

    End Sub

    Private Sub rbAttrValueChange_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If rbAttrValueChange.Checked Then
            txtAttrChange.Enabled = True
            txtAttributeValueDepth.Enabled = True
        Else
            txtAttrChange.Enabled = False
            txtAttributeValueDepth.Enabled = False
        End If
    End Sub

    Private Sub rbNSChanges_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If rbNSChanges.Checked Then
            txtNSDepth.Enabled = True
        Else
            txtNSDepth.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' When rbAnyOf is unchecked only the panel and the contains box are disabled; the three
    ''' node-type boxes keep their Enabled setting.
    ''' </summary>
    Private Sub rbAnyOf_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If rbAnyOf.Checked Then
            panelAnyOf.Enabled = True
            chkAnyCDATA.Enabled = True
            chkAnyComment.Enabled = True
            chkAnyPI.Enabled = True
            txtContains.Enabled = True
        Else
            panelAnyOf.Enabled = False
            txtContains.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Parses the text as element content, with namespace checks off so that prefixed names need no
    ''' declaration. Any XmlException while reading to the end marks it invalid and, unless
    ''' suppressed, shows a message.
    ''' </summary>
    Private Function ValidateRoot(ByVal root As String, ByVal suppressmessage As Boolean) As Boolean
        Dim valid As Boolean = True
        Dim reader As XmlTextReader = Nothing
        Try
            reader = New XmlTextReader(root, XmlNodeType.Element, Nothing)
            reader.Namespaces = False
            While Not reader.EOF
                reader.Read()
            End While

        Catch ex As XmlException
            valid = False
            If Not suppressmessage Then MessageBox.Show("Illegal character in root. (Do not include markup or standalone '&').", "", MessageBoxButtons.OK, MessageBoxIcon.Hand)

        Finally
            reader.Close()
        End Try

        Return valid
    End Function

    ''' <summary>
    ''' Keeps a 25-pixel margin on each side of the method group, so an 800-pixel form gives a
    ''' 750-pixel group ending at 775.
    ''' </summary>
    Private Sub SplitFormResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs)
        grpSplitMethod.Left = 25
        grpSplitMethod.Width = MyBase.Width - 50
    End Sub

    ''' <summary>
    ''' The include browser starts in the current include file's folder, or in the XML file's folder
    ''' when no include is set, falling back to the Recent folder. The chosen file must exist.
    ''' </summary>
    Private Sub btnIncludeFile_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim IncludeDialog As OpenFileDialog = New OpenFileDialog()

        If String.IsNullOrEmpty(txtIncludeFile.Text) Then
            If Not String.IsNullOrEmpty(txtXmlFile.Text) AndAlso File.Exists(txtXmlFile.Text) Then
                IncludeDialog.InitialDirectory = New FileInfo(txtXmlFile.Text).DirectoryName
            Else
                IncludeDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Recent)
            End If

        ElseIf File.Exists(txtIncludeFile.Text) Then
            IncludeDialog.InitialDirectory = New FileInfo(txtIncludeFile.Text).DirectoryName
        Else
            IncludeDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Recent)
        End If

        IncludeDialog.Filter = "All files (*.*)|*.*"

        IncludeDialog.RestoreDirectory = True
        IncludeDialog.CheckFileExists = True
        If IncludeDialog.ShowDialog() = DialogResult.OK Then
            Me.txtIncludeFile.Text = IncludeDialog.FileName
        End If
    End Sub

    ''' <summary>
    ''' Same folder choice as the include browser, except that a non-existent append path falls back
    ''' to the application folder.
    ''' </summary>
    Private Sub btnAppendFile_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim AppendDialog As OpenFileDialog = New OpenFileDialog()

        If String.IsNullOrEmpty(txtAppendFile.Text) Then
            If Not String.IsNullOrEmpty(txtXmlFile.Text) AndAlso File.Exists(txtXmlFile.Text) Then
                AppendDialog.InitialDirectory = New FileInfo(txtXmlFile.Text).DirectoryName
            Else
                AppendDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Recent)
            End If

        ElseIf File.Exists(txtAppendFile.Text) Then
            AppendDialog.InitialDirectory = New FileInfo(txtAppendFile.Text).DirectoryName
        Else
            AppendDialog.InitialDirectory = Application.StartupPath
        End If
        AppendDialog.Filter = "All files (*.*)|*.*"
        AppendDialog.RestoreDirectory = True
        AppendDialog.CheckFileExists = True
        If AppendDialog.ShowDialog() = DialogResult.OK Then
            Me.txtAppendFile.Text = AppendDialog.FileName
        End If
    End Sub

    ''' <summary>
    ''' Clears the option fields and the two command strings. includeFile is shared, so clearing it
    ''' also affects what checkAuto_CheckedChanged sees. The script builders and autoInclude are
    ''' left untouched.
    ''' </summary>
    Private Sub ResetOptionalParametersValues()

        WSHcommand = String.Empty
        PScommand = String.Empty
        includeText = String.Empty
        thresholdElement = String.Empty
        outputFileName = String.Empty
        includeFile = String.Empty
        appendFileName = String.Empty
        appendText = String.Empty
        elementName = String.Empty
        rootElement = String.Empty
        rootEndTag = String.Empty
        encodingCode = ""
    End Sub

    ''' <summary>
    ''' Fills the path boxes from the config file if it exists. Each element's name is remembered,
    ''' and the next text node is routed by that name. Any read error, including a DTD since DTDs
    ''' are prohibited, ends reading silently and keeps the boxes filled so far.
    ''' </summary>
    Private Sub ReadConfigXmlFile()
        Dim configFilePath As String = IntroForm.commonAppFolder + KeyMaterial.ConfigFile
        Dim reader As XmlReader = Nothing
        If Not File.Exists(configFilePath) Then
            Return
        End If
        Try
            Dim nodeName As String = String.Empty
            Dim settings As XmlReaderSettings = New XmlReaderSettings()
            settings.ProhibitDtd = True 'this should not be an issue
            reader = XmlReader.Create(configFilePath, settings)
            Using reader
                While Not reader.EOF
                    reader.Read()
                    ' Depth-0 nodes, such as the declaration and the root element, are skipped. An
                    ' empty element produces no text node, so its box keeps its current value.
                    If reader.Depth = 0 Then
                        Continue While
                    End If
                    If reader.NodeType = XmlNodeType.Element Then
                        nodeName = reader.Name
                    ElseIf reader.NodeType = XmlNodeType.Text Then
                        Select Case nodeName
                            Case KeyMaterial.IncludeKey
                                Me.txtIncludeFile.Text = reader.Value
                            Case KeyMaterial.AppendKey
                                Me.txtAppendFile.Text = reader.Value
                            Case KeyMaterial.OutputKey
                                Me.txtOutputFile.Text = reader.Value
                            Case KeyMaterial.XmlFileKey
                                Me.txtXmlFile.Text = reader.Value
                                btnRoot.Enabled = True
                            Case KeyMaterial.XmlSplitKey
                                Me.txtXmlSplitFile.Text = reader.Value
                        End Select
                    End If
                End While
            End Using
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Reads the whole include file named by the shared includeFile, so includeFile must be set
    ''' first; checkselections does this before calling it.
    ''' </summary>
    Private Function GetIncludeText() As String
        Dim includeText As String = String.Empty
        Dim sr As StreamReader = New StreamReader(includeFile)
        includeText = sr.ReadToEnd
        sr.Close()
        Return includeText
    End Function


    Private Function GetAppendText() As String
        Dim sr As StreamReader = New StreamReader(appendFileName)
        Dim contents As String = sr.ReadToEnd
        sr.Close()
        Return contents
    End Function


    ''' <summary>
    ''' Only F1 is handled. The help file is looked up first in the application folder and then in a
    ''' fixed folder under Program Files. The not-found message names the application-folder path
    ''' even when both lookups failed.
    ''' </summary>
    Private Sub SplitFormKeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        ' Process F1 help key only
        If e.KeyCode = Keys.F1 Then
            ' Put help window behind the main window
            Me.SendToBack()

            If File.Exists(Application.StartupPath + "\xmlsplit.chm") Then
                Help.ShowHelp(New RichTextBox(), Application.StartupPath + "\xmlsplit.chm", HelpNavigator.Topic, "wizard.htm")
            Else
                Dim helpfile As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ProgramFiles)
                helpfile += "\Garnolor\XmlSplit\XmlSplit.chm"
                If File.Exists(helpfile) Then
                    Help.ShowHelp(New RichTextBox(), helpfile, HelpNavigator.Topic, "wizard.htm")
                Else
                    MessageBox.Show(Application.StartupPath + "\xmlsplit.chm not found.")
                End If

            End If

            ' Set this property to prevent additional processing
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The output path is only a base name for the split files, so it need not exist. It is
    ''' accepted only after a write test in its folder succeeds.
    ''' </summary>
    Private Sub btnOutputFile_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim OpenDialog As OpenFileDialog = New OpenFileDialog()

        If String.IsNullOrEmpty(txtOutputFile.Text) Then
            If Not String.IsNullOrEmpty(txtXmlFile.Text) AndAlso File.Exists(txtXmlFile.Text) Then
                OpenDialog.InitialDirectory = New FileInfo(txtXmlFile.Text).DirectoryName
            Else
                OpenDialog.InitialDirectory = Application.StartupPath
            End If
        ElseIf Directory.Exists(New FileInfo(txtOutputFile.Text).DirectoryName) Then
            OpenDialog.InitialDirectory = New FileInfo(txtOutputFile.Text).DirectoryName
        Else
            OpenDialog.InitialDirectory = Application.StartupPath
        End If

        OpenDialog.Filter = "xml files (*.xml)|*.xml|All files (*.*)|*.*"

        OpenDialog.RestoreDirectory = True
        OpenDialog.CheckFileExists = False
        OpenDialog.Title = "File for naming split files: it does not need to exist."
        If OpenDialog.ShowDialog() = DialogResult.OK Then
            Dim writeable As Boolean = True
            ' A fixed-name test file is written and deleted in the chosen folder; a failure there
            ' stops the text box from being updated.
            Dim testfile As String = New FileInfo(OpenDialog.FileName).DirectoryName + "\xmlsplittertestfile123.txt"
            Try
                Using sw As StreamWriter = New StreamWriter(testfile, False)
                    sw.Write("xml")
                    sw.Close()
                End Using
                If File.Exists(testfile) Then
                    File.Delete(testfile)
                End If
            Catch ex As Exception
                writeable = False
                MessageBox.Show(("Unable to write to selected folder:." & System.Environment.NewLine & ex.Message))
            End Try

            If writeable Then Me.txtOutputFile.Text = OpenDialog.FileName
        End If
    End Sub

    ''' <summary>
    ''' An unregistered copy rejects files above the trial size before accepting them. Accepting a
    ''' file clears the root box and reads the new root into rootElement, while the box stays empty
    ''' until btnRoot is clicked.
    ''' </summary>
    Private Sub BtnXmlFileClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim OpenDialog As OpenFileDialog = New OpenFileDialog()

        If String.IsNullOrEmpty(txtXmlFile.Text) Then
            OpenDialog.InitialDirectory = Application.StartupPath
        ElseIf File.Exists(txtXmlFile.Text) Then
            OpenDialog.InitialDirectory = New FileInfo(txtXmlFile.Text).DirectoryName
        Else
            OpenDialog.InitialDirectory = Application.StartupPath
        End If
        OpenDialog.Filter = "xml files (*.xml)|*.xml|xsl files (*.xsl;*.xslt)|*.xsl;*.xslt|xsd files (*.xsd)|*.xsd|wsdl files (*.wsdl)|*.wsdl|All files (*.*)|*.*"

        OpenDialog.RestoreDirectory = True
        OpenDialog.CheckFileExists = True
        If OpenDialog.ShowDialog() = DialogResult.OK Then

            If Not IsRegistered Then
                If New FileInfo(OpenDialog.FileName).Length > IntroForm.maxFileSize Then
                    MessageBox.Show(("Selected file exceeds trial file size limit: " & String.Format("{0:N0} MB", IntroForm.maxFileSize \ 1000000)))
                    Return
                End If
            End If

            txtXmlFile.Text = OpenDialog.FileName
            btnRoot.Enabled = True
            lblDoctype.Enabled = True
            ' The DOCTYPE combo is disabled before GetRoot, which enables it again only when the
            ' new file has a DOCTYPE; btnSplit_Click then sends doctypeIndex -1 for files without
            ' one.
            cboWriteDTD.Enabled = False
            txtRootElement.Text = String.Empty
            rootElement = GetRoot()
        End If
    End Sub

    ''' <summary>
    ''' The existence check is off, so any typed name is accepted; LicenseRegister and the Info
    ''' label check the path later.
    ''' </summary>
    Private Sub btnXmlSplitFile_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim OpenDialog As OpenFileDialog = New OpenFileDialog()

        If String.IsNullOrEmpty(txtXmlSplitFile.Text) Then
            OpenDialog.InitialDirectory = Application.StartupPath
        ElseIf File.Exists(txtXmlSplitFile.Text) Then
            OpenDialog.InitialDirectory = New FileInfo(txtXmlSplitFile.Text).DirectoryName
        Else
            OpenDialog.InitialDirectory = Application.StartupPath
        End If
        OpenDialog.Filter = "xmlsplit file (*.exe)|*.exe|All files (*.*)|*.*"

        OpenDialog.RestoreDirectory = True
        OpenDialog.CheckFileExists = False
        If OpenDialog.ShowDialog() = DialogResult.OK Then
            Me.txtXmlSplitFile.Text = OpenDialog.FileName
        End If
    End Sub

    ''' <summary>
    ''' Dispatches on the clicked item's Name. Any exception, such as version lookup on a missing
    ''' file, ends in one generic message.
    ''' </summary>
    Private Sub ToolStripLabelclick(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)
        Try
            If e.ClickedItem.Name = "toolStripLabelHelp" Then

                If File.Exists(Application.StartupPath + "\xmlsplit.chm") Then
                    Help.ShowHelp(New RichTextBox(), Application.StartupPath + "\xmlsplit.chm", HelpNavigator.Topic, "wizard.htm")
                Else
                    Dim helpfile As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ProgramFiles)
                    helpfile += "\Garnolor\XmlSplit\XmlSplit.chm"
                    If File.Exists(helpfile) Then
                        Help.ShowHelp(New RichTextBox(), helpfile, HelpNavigator.Topic, "wizard.htm")
                    Else
                        MessageBox.Show(Application.StartupPath + "\xmlsplit.chm not found.")
                    End If
                End If

            ElseIf e.ClickedItem.Name = "toolStripLabelInfo" Then
                Dim ver As String = String.Empty
                Dim vi As System.Diagnostics.FileVersionInfo
                If Not String.IsNullOrEmpty(txtXmlSplitFile.Text) Then
                    ' FileVersionInfo.GetVersionInfo throws for a path that does not exist, which
                    ' the outer catch turns into the generic message.
                    vi = System.Diagnostics.FileVersionInfo.GetVersionInfo(txtXmlSplitFile.Text)
                    ver = vi.FileVersion
                Else
                    Dim p As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ProgramFiles)
                    p += "\Garnolor\XmlSplit\XmlSplit.exe"
                    If File.Exists(p) Then
                        Dim v As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(p)
                        ver = v.FileVersion
                    End If
                End If

                Dim about As String = Application.ProductName & " © " & Application.ProductVersion & System.Environment.NewLine & "Copyright (c) 2011-2013 Garnolor LLC" & System.Environment.NewLine
                If Not String.IsNullOrEmpty(ver) Then about = about & "(XmlSplit version: " & ver & ")" & System.Environment.NewLine
                about = about & System.Environment.NewLine & " Visit us on the web at www.vendor.example"
                If SplitWizard.SplitDialog.IsRegistered AndAlso Not String.IsNullOrEmpty(SplitWizard.SplitDialog.licensedTo) Then about = about & System.Environment.NewLine & System.Environment.NewLine & "Licensed to: " & SplitWizard.SplitDialog.licensedTo & System.Environment.NewLine
                System.Windows.Forms.MessageBox.Show(about)

            ElseIf e.ClickedItem.Name = "toolStripLabelBuy" Then
                ' Opens a fixed order web page through the shell's default handler.
                System.Diagnostics.Process.Start("http://www.vendor.example/ordersplit.aspx")
            End If
        Catch
            MessageBox.Show("Unable to locate requested information.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Works only when the focused control is the include or append box. sender.ToString() returns
    ''' the menu item's text, which selects the action.
    ''' </summary>
    Private Sub EditMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim c As Control = Me.ActiveControl
        If Me.ActiveControl.Name <> "txtIncludeFile" AndAlso Me.ActiveControl.Name <> "txtAppendFile" Then
            Return
        End If
        Dim selected As String = CType(c, TextBox).SelectedText
        Dim txt As String = CType(c, TextBox).Text
        Try
            Select Case sender.ToString()
                Case "Copy"
                    ' Clipboard.SetText throws ArgumentNullException for an empty string, so Copy
                    ' or Cut with no selection ends quietly in the catch below.
                    Clipboard.SetText(selected, TextDataFormat.Text)
                Case "Cut"
                    Clipboard.SetText(selected, TextDataFormat.Text)
                    CType(c, TextBox).Text = txt.Remove(CType(c, TextBox).SelectionStart, selected.Length)
                Case "Paste"
                    Dim pos As Integer = CType(c, TextBox).SelectionStart
                    Dim pasted As String = Clipboard.GetText(TextDataFormat.Text)
                    If CType(c, TextBox).SelectionLength = 0 Then
                        CType(c, TextBox).Text = txt.Insert(pos, pasted)
                    Else
                        ' Paste replaces the selection at the caret: text C:\a.xml with start 3,
                        ' length 1 and clipboard bb gives C:\bb.xml.
                        CType(c, TextBox).Text = txt.Remove(pos, selected.Length).Insert(pos, pasted)
                    End If
                Case "Select All"
                    CType(c, TextBox).SelectionStart = 0
                    CType(c, TextBox).SelectionLength = CType(c, TextBox).Text.Length
            End Select

        Catch ex As ArgumentNullException
        End Try

    End Sub

    ''' <summary>
    ''' An empty result means the file is missing, unreadable or has no root element. Otherwise the
    ''' root goes into both the field and the box, and the box's TextChanged writes the same value
    ''' to the field again.
    ''' </summary>
    Private Sub btnRoot_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim r As String = GetRoot()
        If String.IsNullOrEmpty(r) Then
            MessageBox.Show("Unable to read root from Xml File. Check your permission to read the file.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        rootElement = r
        txtRootElement.Text = r
    End Sub

    ''' <summary>
    ''' Reads only as far as the first depth-0 element and returns its name with its attributes, or
    ''' an empty string when the file is missing or fails to parse. A DOCTYPE seen on the way
    ''' enables the DOCTYPE combo.
    ''' </summary>
    Private Function GetRoot() As String
        Dim selectedFile As String = txtXmlFile.Text
        Dim root As String = String.Empty
        Dim reader As XmlTextReader = Nothing
        If Not File.Exists(selectedFile) Then
            Return root
        End If
        Try
            reader = New XmlTextReader(selectedFile)
            Using reader

                reader.ProhibitDtd = False  'this permits root retrieval for an XML document that has a DTD,
                'but causes a problem with retrieval of the DTD itself.
                reader.XmlResolver = Nothing 'Very important so it does not try to resolve the DTD which also triggers illegal character error
                While reader.Read
                    If reader.NodeType = XmlNodeType.DocumentType Then
                        cboWriteDTD.Enabled = True
                    ElseIf reader.NodeType = XmlNodeType.Element AndAlso reader.Depth = 0 Then
                        ' Each attribute keeps its original quote character, so <items id="7"
                        ' kind='x'> gives items id="7" kind='x'.
                        root = reader.Name & If(reader.HasAttributes, " ", "")
                        While reader.MoveToNextAttribute()
                            root = root + (reader.Name & "=" & reader.QuoteChar & reader.Value & reader.QuoteChar & " ")
                        End While
                        ' Trim drops the space after the last attribute. Attribute values come
                        ' back expanded, so '&' followed by a space and every '<' are escaped
                        ' again: t="a &amp; b" is read as a & b and written back as a &amp; b. An
                        ' '&' with no space after it is left as is.
                        root = root.Trim
                        'if root has attributes
                        If reader.HasAttributes Then
                            'Escape any entities in the attribute values, else illegal char error during split
                            root = root.Replace("& ", "&amp; ")
                            root = root.Replace("<", "&lt;")
                        End If
                        ' Stops after the root, so the rest of a large document is never read.
                        Exit While
                    End If
                End While
            End Using
        Catch
            root = String.Empty
        Finally
            If reader.ReadState <> ReadState.Closed Then
                reader.Close()
            End If
        End Try
        Return root
    End Function

    Private Sub DialogSplitFormShown(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Runs after Load has restored txtXmlFile, so rootElement is ready for a split even though
        ' the root box itself is not filled.
        rootElement = GetRoot()
    End Sub

    ''' <summary>
    ''' Finds XmlSplit.exe from the text box, or from the default Program Files or x86 location. It
    ''' then runs it with k= and the key entered in RegForm, and reports the result by exit code.
    ''' </summary>
    Private Sub LicenseRegister(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim splitter As String = String.Empty
        Dim mesg As String = "The XmlSplit.exe program file is required for registration but cannot be found. Please enter it in the Required Files section." & System.Environment.NewLine & "Or register by running Xmlsplit.exe with the /K argument:" & System.Environment.NewLine & "xmlsplit.exe /K=your license key"

        If String.IsNullOrEmpty(txtXmlSplitFile.Text) OrElse Not File.Exists(txtXmlSplitFile.Text) Then
            splitter = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ProgramFiles)
            splitter += "\Garnolor\XmlSplit\XmlSplit.exe"
            If Not File.Exists(splitter) Then
                If splitter.Contains("Program Files") Then
                    splitter = splitter.Replace("Program Files", "Program Files (x86)")
                    If Not File.Exists(splitter) Then
                        MessageBox.Show(mesg, "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return
                    End If
                Else
                    MessageBox.Show(mesg, "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End If
            End If

        Else
            splitter = txtXmlSplitFile.Text
            ' A path typed in the box must end in xmlsplit.exe, ignoring case, before it is used
            ' for registration.
            If Not splitter.ToLower.EndsWith("xmlsplit.exe") Then
                MessageBox.Show(mesg, "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
        End If

        regcode = String.Empty
        Dim mes As String = String.Empty

        Dim rf As RegForm = New RegForm()
        Dim res As DialogResult = rf.ShowDialog
        If res <> DialogResult.OK OrElse regcode = String.Empty Then
            Return
        End If

        Try
            Dim p As Process = New Process
            p.EnableRaisingEvents = False
            p.StartInfo.FileName = splitter
            p.StartInfo.Arguments = ("k=" & regcode)
            p.Start()
            ' Loops until the process has exited so that ExitCode can be read.
            Do While Not p.HasExited
            Loop
            Dim res1 As String = p.ExitCode.ToString
            ' Exit code 0 marks this session as registered. Code 22 is reported as already
            ' registered, and other codes are mapped to messages below: 15 invalid key, 21 or 27
            ' rejected, 26 connection problem, 23 to 25 registry permission.
            If p.ExitCode = 0 Then
                MessageBox.Show("Registration was successful.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                IsRegistered = True
                IsRegisteredOnline = True
                Me.Text = "XmlSplit Script Wizard"
                toolStripLabelRegister.Visible = False 'just for script wizard

            ElseIf p.ExitCode <> 22 Then
                Dim mesg1 As String = ("Registration failed. Exit code = " & p.ExitCode.ToString & System.Environment.NewLine)
                If p.ExitCode = 15 Then
                    mesg1 &= "Not a valid license key."
                ElseIf p.ExitCode = 21 OrElse p.ExitCode = 27 Then
                    mesg1 &= "License key rejected by license server."
                ElseIf p.ExitCode = 26 Then
                    mesg1 &= "Internet connection problem."
                ElseIf p.ExitCode = 23 OrElse p.ExitCode = 24 OrElse p.ExitCode = 25 Then
                    mesg1 &= "Windows Registry write permission denied."
                Else
                    mesg1 &= "Please report to vendor."
                End If
                MessageBox.Show(mesg1)

            Else
                MessageBox.Show("XmlSplit is already registered on this machine.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            p.Close()
        Catch ex As Exception
            MessageBox.Show(("Error attempting registration: " & System.Environment.NewLine & ex.Message))
        End Try

    End Sub

    'Handles Unhandled exceptions on the main thread.
    Friend Shared Sub UnhandledThreadExceptionHandler(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        ' Appends the exception message, any inner message and the stack trace to errorTrace and
        ' shows ErrorReport. The application exits in Finally even if showing the report fails.
        Try
            errorTrace += e.Exception.Message & System.Environment.NewLine
            If e.Exception.InnerException IsNot Nothing Then
                errorTrace += (e.Exception.InnerException.Message & System.Environment.NewLine)
            End If
            errorTrace += System.Environment.NewLine
            errorTrace += e.Exception.StackTrace
            Dim err As ErrorReport = New ErrorReport
            err.ShowDialog()
        Catch
        Finally
            Application.Exit()
        End Try
    End Sub

    Private Sub IncludeFileChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Keeps the shared includeFile equal to the untrimmed box text after each edit, so
        ' checkAuto_CheckedChanged and checkselections test the current name.
        includeFile = txtIncludeFile.Text
    End Sub

    Private Sub checkAuto_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Unchecking auto-create warns about an include name that does not exist, or reminds the
        ' user that an existing include file will be written into every split file.
        autoInclude = chkAuto.Checked
        If Not chkAuto.Checked Then
            If Not String.IsNullOrEmpty(includeFile) AndAlso Not File.Exists(includeFile) Then
                MessageBox.Show("Warning: Auto-create Include File is unchecked. The specified Include File does not exist. Clear the Include File name(use context menu) if you do not want an Include File in the split files.")
            ElseIf Not String.IsNullOrEmpty(includeFile) AndAlso File.Exists(includeFile) Then
                MessageBox.Show("Warning: Auto-create Include File is unchecked. The specified Include will be written to each split file. Clear the Include File name(use context menu) if you do not want an Include File.")
            End If
        End If
    End Sub

    Private Sub appendFileChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        appendFileName = txtAppendFile.Text
    End Sub

    Private Function CheckWriteFile(ByVal FileToWrite As String, ByVal IsOutput As Boolean) As Boolean
        ' An empty path passes, since optional files need not be given.
        If String.IsNullOrEmpty(FileToWrite) Then
            Return True
        End If
        Dim writeable As Boolean = True
        Try
            ' Verify that the selected file location is valid
            If IsOutput AndAlso File.Exists(FileToWrite) Then
                ' An existing file at the output path is only opened for writing, so its data stays.
                File.Open(FileToWrite, FileMode.Open, FileAccess.Write).Close()
            ElseIf IsOutput Then
                ' Only output paths are probed. A new file is created with a short text and then
                ' deleted. Input, include and append paths always pass.
                Using sw As StreamWriter = New StreamWriter(FileToWrite, False)
                    sw.Write("xml")
                    sw.Close()
                End Using
                If File.Exists(FileToWrite) Then
                    File.Delete(FileToWrite)
                End If
            End If

        Catch
            writeable = False
        End Try
        Return writeable
    End Function

    ''' <summary>
    ''' Runs the split through SplitExecute's shared members instead of a script. checkselections
    ''' must run first because it fills thresholdElement, outputFileName, rootEndTag and
    ''' encodingCode, which are copied below.
    ''' </summary>
    Private Sub btnSplit_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not IsRegistered AndAlso File.Exists(txtXmlFile.Text) AndAlso (New FileInfo(txtXmlFile.Text)).Length > IntroForm.maxFileSize Then
            MessageBox.Show(("Selected file exceeds trial file size limit: " & String.Format("{0:N0} MB", IntroForm.maxFileSize \ 1000000)))
            Return
        End If
        If Not checkselections() Then Return

        Dim split As SplitExecute = New SplitExecute
        SplitExecute.thresholdElement = thresholdElement
        If Not String.IsNullOrEmpty(txtAppendFile.Text) Then
            SplitExecute.appendFile = txtAppendFile.Text
        Else
            SplitExecute.appendFile = String.Empty
            SplitExecute.fileToAppend = String.Empty
        End If
        If Not String.IsNullOrEmpty(txtIncludeFile.Text) Then
            SplitExecute.includeFile = txtIncludeFile.Text.Trim
        Else
            SplitExecute.includeFile = String.Empty
            SplitExecute.fileToInclude = String.Empty
        End If
        ' A disabled combo means GetRoot found no DOCTYPE, so -1 is sent. Otherwise the raw index
        ' is passed, not the index plus one used by /w.
        If cboWriteDTD.Enabled Then
            SplitExecute.doctypeIndex = cboWriteDTD.SelectedIndex
        Else
            SplitExecute.doctypeIndex = -1
        End If

        Dim dep As String = ""
        If rbnthElement.Checked Then dep = txtNthElementDepth.Text
        If rbTagChange.Checked Then dep = txtTagnameDepth.Text
        If rbAttrValueChange.Checked Then dep = txtAttributeValueDepth.Text
        If rbNSChanges.Checked Then dep = txtNSDepth.Text
        ' Integer.TryParse writes 0 into elementDepth when the text is not a whole number, and
        ' rbAnyOf leaves dep empty, so its depth is 0.
        Integer.TryParse(dep, SplitExecute.elementDepth)
        ' nodeTypes is shared and survives between runs, so it is cleared before the checked types
        ' are added.
        SplitExecute.nodeTypes.Clear()
        If chkAnyCDATA.Checked Then SplitExecute.nodeTypes.Add("CDATA")
        If chkAnyComment.Checked Then SplitExecute.nodeTypes.Add("Comment")
        If chkAnyPI.Checked Then SplitExecute.nodeTypes.Add("ProcessingInstruction")
        SplitExecute.elementName = elementName
        SplitExecute.outputFile = outputFileName
        SplitExecute.rootElement = rootElement
        SplitExecute.rootEndTag = rootEndTag
        SplitExecute.xmlEncodingOption = encodingCode
        SplitExecute.xmlfile = Me.txtXmlFile.Text
        Dim splitmethod As Integer = 0
        If rbnthElement.Checked Then
            splitmethod = 1
        ElseIf rbTagChange.Checked Then
            splitmethod = 2
        ElseIf rbAttrValueChange.Checked Then
            splitmethod = 3
        ElseIf rbNSChanges.Checked Then
            splitmethod = 4
        ElseIf rbAnyOf.Checked Then
            splitmethod = 5
        End If
        SplitExecute.anyOfContainsText = txtContains.Text
        SplitExecute.attrName = txtAttrChange.Text
        Integer.TryParse(txtNthElement.Text, SplitExecute.nThElement)
        If chkHeader.Checked Then
            SplitExecute.header = "true"
        Else
            SplitExecute.header = String.Empty
        End If
        If chkBOM.Checked Then
            SplitExecute.WriteBOM = True
        Else
            SplitExecute.WriteBOM = False
        End If

        split.Start(splitmethod, statusStrip1)

        ' The trial checks after the split mirror btnStart_Click: notice at the limit, expiry
        ' dialog and close beyond it.
        If Not IsRegistered AndAlso IntroForm.GetSplitCount() = IntroForm.maxUseCount Then
            System.Windows.Forms.MessageBox.Show("Please note: there is one split operation left in the trial.")
            Return
        End If

        If Not IsRegistered AndAlso IntroForm.GetSplitCount() > IntroForm.maxUseCount Then
            Me.Visible = False
            Dim formT As FormTrial = New FormTrial
            formT.Controls("lblExpired").Visible = True
            formT.ShowDialog()
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Each paint handler draws a one-pixel black border around its group's client area; this one
    ''' always uses grpScript.
    ''' </summary>
    Private Sub panel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim Border As Rectangle = Me.grpScript.ClientRectangle
        ControlPaint.DrawBorder(e.Graphics, Border, Color.Black, ButtonBorderStyle.Solid)
    End Sub

    Private Sub grpRequired_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim Border As Rectangle = Me.grpRequired.ClientRectangle
        ControlPaint.DrawBorder(e.Graphics, Border, Color.Black, ButtonBorderStyle.Solid)
    End Sub

    Private Sub grpSplitMethod_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim Border As Rectangle = Me.grpSplitMethod.ClientRectangle
        ControlPaint.DrawBorder(e.Graphics, Border, Color.Black, ButtonBorderStyle.Solid)
    End Sub

    Private Sub grpOptional_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim Border As Rectangle = Me.grpOptional.ClientRectangle
        ControlPaint.DrawBorder(e.Graphics, Border, Color.Black, ButtonBorderStyle.Solid)
    End Sub

    Private Sub txtRootElement_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Typing in the root box overrides any root read by GetRoot, and clearing it empties
        ' rootElement.
        rootElement = txtRootElement.Text
    End Sub

End Class
