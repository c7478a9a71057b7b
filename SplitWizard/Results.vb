Imports System.Windows.Forms
Imports System.Diagnostics
Imports System.IO

''' <summary>
''' Shows the generated command or scripts. Closing only hides the form, so saved paths and flags
''' persist between showings.
''' </summary>
Public Class Results
    ''' <summary>
    ''' Once a path is set, Run writes the current text to that saved file and executes it instead
    ''' of a temp copy.
    ''' </summary>
    Private WSHtempfile As String = String.Empty
    Private PStempfile As String = String.Empty
    Private TempDir As String = String.Empty
    ''' <summary>
    ''' TextChanged also fires when Shown or Activated loads the text, so these flags turn true as
    ''' soon as the form is displayed.
    ''' </summary>
    Private WSHChanged, PSChanged As Boolean
    Private ownerForm As Form


    Public Sub New(ByVal dialog As Form)
        MyBase.New()
        Me.InitializeComponent()
        Me.ownerForm = dialog
    End Sub

    Private Sub Results_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Requires an open form named "SplitDialog"; without one, this line throws.
        Me.Top = Application.OpenForms("SplitDialog").Top + 100
        Me.Left = Application.OpenForms("SplitDialog").Left + 100
        ' Temp scripts are written here and overwrite the previous temp.vbs or temp.ps1.
        TempDir = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\Garnolor\Garnolortemp"
        If Not Directory.Exists(TempDir) Then
            Directory.CreateDirectory(TempDir)
        End If
    End Sub

    Private Sub Results_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.txtWSH.Text = SplitDialog.WSHcommand
        Me.txtWSH.SelectionLength = 0
        Me.txtWSH.Select(0, 0)
        Me.txtPS.Text = SplitDialog.PScommand
        Me.txtPS.SelectionLength = 0
        Me.txtPS.Select(0, 0)
    End Sub

    ''' <summary>
    ''' Each activation reloads both boxes from SplitDialog, which holds the edits copied back when
    ''' the form was last deactivated, or the text of a newer Generate Script.
    ''' </summary>
    Private Sub Results_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.txtWSH.Text = SplitDialog.WSHcommand
        Me.txtWSH.SelectionLength = 0
        Me.txtWSH.Select(0, 0)
        Me.txtPS.Text = SplitDialog.PScommand
        Me.txtPS.SelectionLength = 0
        Me.txtPS.Select(0, 0)
        Me.BringToFront()
        Me.WindowState = FormWindowState.Normal
        ' When there is no full script, the top box holds a single xmlsplit.exe command and
        ' PowerShell is hidden.
        If Not SplitDialog.IsFullScript Then
            Me.gbxPS.Visible = False
            Me.gbxWSH.Text = "Command"
        Else
            Me.gbxPS.Visible = True
            Me.gbxWSH.Text = "Windows Script Host (must be installed and configured to run scripts)"
        End If
    End Sub

    Private Sub Results_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        SplitDialog.WSHcommand = txtWSH.Text
        SplitDialog.PScommand = txtPS.Text
    End Sub

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Hide()
        ownerForm.Focus()
    End Sub

    Private Sub btnSaveWSH_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveWSH.Click
        ' This copies edits back so the next activation does not revert them.
        If Me.WSHChanged Then SplitDialog.WSHcommand = txtWSH.Text
        If Me.PSChanged Then SplitDialog.PScommand = txtPS.Text
        ' Displays a SaveFileDialog so the user can save the script

        Dim dir As String = Application.StartupPath

        Try
            ' Starts in the folder of SplitDialog's output file. Any failure, such as a missing
            ' control or an empty or invalid path, keeps the startup path.
            dir = Application.OpenForms("SplitDialog").Controls("grpRequired").Controls("txtOutputFile").Text
            dir = New FileInfo(dir).DirectoryName

        Catch
        End Try

        Dim SaveWSHfileDialog As New SaveFileDialog()
        SaveWSHfileDialog.InitialDirectory = dir
        SaveWSHfileDialog.Filter = "vbs files(*.vbs)|*.vbs|All files (*.*)|*.*"
        SaveWSHfileDialog.RestoreDirectory = True
        SaveWSHfileDialog.CheckFileExists = False
        If SaveWSHfileDialog.ShowDialog() = DialogResult.OK Then
            ' The path is remembered, and later Run clicks use this file.
            WSHtempfile = SaveWSHfileDialog.FileName
            Try
                Using sw As StreamWriter = New StreamWriter(WSHtempfile, False)
                    sw.Write(txtWSH.Text)
                    sw.Close()
                End Using

            Catch writeException As IOException
                ' Only IOException is caught; other exceptions from the write propagate.
                MessageBox.Show("Error creating temporary script file: " & Environment.NewLine & writeException.Message)

            End Try
        End If

    End Sub

    Private Sub btnSavePS_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSavePS.Click
        If Me.WSHChanged Then SplitDialog.WSHcommand = txtWSH.Text
        If Me.PSChanged Then SplitDialog.PScommand = txtPS.Text
        ' Displays a SaveFileDialog so the user can save the script

        Dim dir As String = Application.StartupPath

        Try
            dir = Application.OpenForms("SplitDialog").Controls("grpRequired").Controls("txtOutputFile").Text
            dir = New FileInfo(dir).DirectoryName

        Catch
        End Try

        Dim SavePSfileDialog As New SaveFileDialog()
        SavePSfileDialog.InitialDirectory = dir
        SavePSfileDialog.Filter = "ps1 files(*.ps1)|*.ps1|All files (*.*)|*.*"
        SavePSfileDialog.RestoreDirectory = True
        SavePSfileDialog.CheckFileExists = False
        If SavePSfileDialog.ShowDialog() = DialogResult.OK Then
            PStempfile = SavePSfileDialog.FileName
            Try
                Using sw As StreamWriter = New StreamWriter(PStempfile, False)
                    sw.Write(txtPS.Text)
                    sw.Close()
                End Using

            Catch writeException As IOException
                MessageBox.Show("Error creating temporary script file: " & Environment.NewLine & writeException.Message)

            End Try
        End If

    End Sub

    Private Sub btnRunWSH_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRunWSH.Click
        Dim strWindowsScriptingHost As String
        If Me.WSHChanged Then SplitDialog.WSHcommand = txtWSH.Text
        If Me.PSChanged Then SplitDialog.PScommand = txtPS.Text
        If Not SplitDialog.IsFullScript Then
            strWindowsScriptingHost = txtWSH.Text 'an xmlsplit.exe command
            ' The match ignores case, but the split below uses the text as typed.
            If Not strWindowsScriptingHost.ToLower.IndexOf("xmlsplit.exe") >= 0 Then
                MessageBox.Show("command does not contain 'xmlsplit.exe'")
                Return
            End If
            Me.lblWSHExitcode.Text = String.Empty
            Try
                ' 12 is the length of "xmlsplit.exe". For "C:\Tools\xmlsplit.exe in.xml out.xml",
                ' the file is "C:\Tools\xmlsplit.exe" and the args are " in.xml out.xml". The quotes
                ' of a quoted path, as in "C:\My Tools\xmlsplit.exe" in.xml, are dropped.
                Dim args As String = strWindowsScriptingHost.Substring(strWindowsScriptingHost.ToLower.IndexOf("xmlsplit.exe") + 12).TrimStart(""""c)
                strWindowsScriptingHost = strWindowsScriptingHost.Substring(0, strWindowsScriptingHost.ToLower.IndexOf("xmlsplit.exe") + 12).Trim().TrimStart(""""c)


                ' Create instance of Process class
                Dim p As New Process()
                p.EnableRaisingEvents = False

                ' Assign the executable name and its arguments, with a hidden window
                p.StartInfo.FileName = strWindowsScriptingHost
                p.StartInfo.Arguments = args
                p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden

                ' Start process and wait for exit
                p.Start()
                ' This blocks the UI thread until xmlsplit.exe ends.
                p.WaitForExit()

                ' Get exit code and display it in the label
                If p.HasExited Then
                    Dim exitcode As Integer = p.ExitCode
                    Me.lblWSHExitcode.Text = "Exit code = " & exitcode.ToString() & Environment.NewLine & "(zero indicates success.)"
                End If
                p.Close()
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        Else
            Dim tempfilename As String = String.Empty

            'Save the script in a temp file, or in the saved file, so that the current text runs
            If String.IsNullOrEmpty(WSHtempfile) Then
                tempfilename = TempDir + "\temp.vbs"
            Else
                tempfilename = WSHtempfile 'use current saved file
            End If
            Try
                Using sw As New StreamWriter(tempfilename, False)
                    sw.Write(txtWSH.Text)
                    sw.Close()
                End Using
            Catch writeException As IOException
                MessageBox.Show("Error creating temporary script file: " & Environment.NewLine & writeException.Message)
                Return
            End Try

            'Now run the temp file
            Me.lblWSHExitcode.Text = String.Empty
            Try
                ' Create instance of Process class
                Dim p As Process = Process.Start("wscript.exe", """" + tempfilename + """")
                ' Polls on the UI thread, so the form does not respond until the script ends. No
                ' exit code is shown for scripts.
                Do
                    'loop until exit
                Loop Until p.HasExited

                p.Close()
            Catch ex As Exception
                MessageBox.Show("Error: " & Environment.NewLine & ex.Message & "Is Microsoft Windows Script Host installed and configured to run scripts?")
            End Try
        End If
    End Sub

    Private Sub btnRunPS_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRunPS.Click
        If Me.WSHChanged Then SplitDialog.WSHcommand = txtWSH.Text
        If Me.PSChanged Then SplitDialog.PScommand = txtPS.Text
        Dim tempfilename As String = String.Empty

        'Save the script in a temp file, or in the saved file, so that the current text runs
        If String.IsNullOrEmpty(PStempfile) Then
            tempfilename = TempDir + "\temp.ps1"
        Else
            tempfilename = PStempfile 'use current saved file
        End If
        Try
            Using sw As New StreamWriter(tempfilename, False)
                sw.Write(txtPS.Text)
                sw.Close()
            End Using
        Catch writeException As IOException
            MessageBox.Show("Error creating temporary script file: " & Environment.NewLine & writeException.Message)
            Return
        End Try

        'Now run the temp file
        Me.lblPSExitcode.Text = String.Empty
        Dim powershellExitcode As Integer
        Try
            ' Create instance of Process class
            ' -File runs the script file; without it the path is read as a command and split at spaces.
            Dim p As Process = Process.Start("powershell.exe", "-File """ + tempfilename + """")
            Do
                'loop until exit
            Loop Until p.HasExited

            powershellExitcode = p.ExitCode
            p.Close()
            Me.lblPSExitcode.Text = "Exit code = " & powershellExitcode.ToString() & Environment.NewLine & "(zero indicates success.)"
            ' Exit code 1 is also reported in a message.
            If powershellExitcode = 1 Then
                Me.BringToFront()
                MessageBox.Show("Powershell exection error: " & Environment.NewLine & "Is Microsoft Powershell installed and configured to run scripts?")
            End If

        Catch ex As Exception
            MessageBox.Show("Error: " & Environment.NewLine & ex.Message & Environment.NewLine & "Is Microsoft Powershell installed and configured to run scripts?")
        End Try
    End Sub

    Private Sub txtWSH_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtWSH.TextChanged
        Me.WSHChanged = True
    End Sub

    Private Sub txtPS_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtPS.TextChanged
        Me.PSChanged = True
    End Sub

    Private Sub btnExitcodes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExitcodes.Click
        ' This lets the help window appear above this form.
        Me.SendToBack()
        ' Looks beside the executable first, then in the Program Files install folder. The message
        ' names only the first path.
        If System.IO.File.Exists(Application.StartupPath & "\xmlsplit.chm") Then
            ' ShowHelp needs a parent control, so a throwaway RichTextBox serves.
            Dim rtfDummy As New RichTextBox
            System.Windows.Forms.Help.ShowHelp(rtfDummy, Application.StartupPath & "\xmlsplit.chm", HelpNavigator.Topic, "Exitcodes.htm")
            Return
        End If

        Dim filename As String = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
        filename += "\Garnolor\XmlSplit\XmlSplit.chm"
        If System.IO.File.Exists(filename) Then
            Dim rtfDummy As New RichTextBox
            System.Windows.Forms.Help.ShowHelp(rtfDummy, filename, HelpNavigator.Topic, "Exitcodes.htm")
            Return
        End If

        MessageBox.Show(Application.StartupPath & "\xmlsplit.chm not found.")
    End Sub
End Class
