Imports SplitWizard

''' <summary>
''' The wizard's jobs, run from SplitDialog as a user would, behind the trial check: each test
''' constructs the wizard after IntroForm's own ReadMaxVariables, as Intro_Load leaves it.
''' </summary>
Public Class WizardJobTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own temp folder holding
    ''' list.xml and its own wizard.
    ''' </summary>
    Private ReadOnly dir As String = Folder()
    Private ReadOnly wizard As SplitDialog

    Public Sub New()
        ' This fills IntroForm's Shared state as Intro_Load would, without showing the intro;
        ' ReadMaxVariables is not public, hence the reflection.
        IntroForm.commonAppFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        GetType(IntroForm).GetMethod("ReadMaxVariables", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(New IntroForm(), Nothing)
        ' These Shared fields outlive a test and some tests set them, so each one is reset here.
        SplitDialog.IsRegistered = False
        SplitDialog.errorTrace = String.Empty
        SplitDialog.includeFile = String.Empty
        SplitDialog.autoInclude = False
        ' This recreates the settings file with no runs counted, so the trial notice and split
        ' counts start alike in every test.
        FreshTrial()
        wizard = New SplitDialog()
        ' Fill comes after Show because showing a SplitDialog restores the paths saved at the last
        ' close, as ClosingSavesThePathsAndShowsTheTrialNotice checks; if the boxes were filled
        ' first, they would be overwritten.
        wizard.Show()
        Fill()
    End Sub

    ''' <summary>Valid required fields, and the first split method.</summary>
    Private Sub Fill()
        Box("txtXmlFile").Text = Path.Combine(dir, "list.xml")
        Box("txtXmlSplitFile").Text = Splitter.Exe
        Box("txtOutputFile").Text = Path.Combine(dir, "out.xml")
        Box("txtRootElement").Text = "list"
        Box("txtIncludeFile").Text = ""
        Box("txtAppendFile").Text = ""
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The close is wrapped in Answering because closing the wizard opens the modal trial
        ' notice, which would otherwise block; ToArray snapshots OpenForms, which shrinks as forms
        ' close.
        Answering(Sub() Array.ForEach(Application.OpenForms.Cast(Of Form)().ToArray(), Sub(f) f.Close()))
    End Sub

    Private Function Box(ByVal name As String) As TextBox
        Return Find(Of TextBox)(wizard, name)
    End Function

    Private Sub Pick(ByVal name As String)
        ' The choice is held as Object so the late-bound Checked reaches both RadioButton and
        ' CheckBox, since ButtonBase has no Checked; checking a radio button clears its group
        ' siblings.
        Dim choice As Object = Find(Of ButtonBase)(wizard, name)
        choice.Checked = True
    End Sub

    ''' <summary>Clicks a toolbar item: its Click, then the toolbar's ItemClicked.</summary>
    Private Sub ClickToolbar(ByVal name As String)
        Dim bar As ToolStrip = Find(Of ToolStrip)(wizard, "toolStrip1")
        bar.Items(name).PerformClick()
        ' OnItemClicked is Protected, hence the reflection; it gets the same item, so ItemClicked
        ' handlers can tell which one was clicked.
        GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(bar, {New ToolStripItemClickedEventArgs(bar.Items(name))})
    End Sub

    ''' <summary>Clicks Generate Script and returns the Results window it shows.</summary>
    Private Function Generate() As Results
        ' Answering closes any refusal message; Single then fails unless exactly one Results
        ' window is open, which also requires a closed one to have left OpenForms.
        Answering(Sub() Find(Of Button)(wizard, "btnStart").PerformClick())
        Return Application.OpenForms.OfType(Of Results)().Single()
    End Function

    ''' <summary>Clicks Execute Split and waits for the split to end; returns the messages seen.</summary>
    Private Function Split(Optional ByVal whileRunning As Action = Nothing) As List(Of String)
        Return Answering(Sub()
                             ' The split runs on SplitExecute.bw, and whileRunning acts right
                             ' after the click, before the wait, while the work is still going.
                             Find(Of Button)(wizard, "btnSplit").PerformClick()
                             If whileRunning IsNot Nothing Then whileRunning()
                             Dim until As Date = Date.Now.AddSeconds(60)
                             ' The field is Nothing once the split ends. DoEvents lets the
                             ' worker's completion and Answering's timer run on this thread, and
                             ' the 60-second cap ends the wait even if the field never clears.
                             Do While SplitExecute.bw IsNot Nothing AndAlso Date.Now < until
                                 Application.DoEvents()
                                 Threading.Thread.Sleep(10)
                             Loop
                         End Sub)
    End Function

    <Fact>
    Public Sub CommandLineRunsXmlSplitAndShowsItsExitCode()
        Pick("rbCommandLine")
        Pick("rbNSChanges")
        Box("txtNSDepth").Text = "1"
        ' An existing file as the output base name is checked, not overwritten.
        File.WriteAllText(Path.Combine(dir, "out.xml"), "keep")
        Dim results As Results = Generate()
        Assert.Equal("keep", File.ReadAllText(Path.Combine(dir, "out.xml")))
        Dim command As String = Find(Of TextBox)(results, "txtWSH").Text
        ' The options come in letter order. /s=4 is the namespace split, the name at index 4 in
        ' the list Splitter.Behind indexes by _splitMethod, and /d=1 is the depth typed above.
        Assert.Equal(Splitter.Exe & " /c=1 /d=1 /o=""" & Path.Combine(dir, "out.xml") & """ /r=list /s=4 /w=""1"" /x=""" & Path.Combine(dir, "list.xml") & """", command)
        Assert.Equal(command, Find(Of TextBox)(results, "txtPS").Text)
        ' Running shows no dialog; the result goes only to the exit-code label.
        Assert.Empty(Answering(Sub() Find(Of Button)(results, "btnRunWSH").PerformClick()))
        Assert.StartsWith("Exit code = 0", Find(Of Label)(results, "lblWSHExitcode").Text)
        Assert.True(File.Exists(Path.Combine(dir, "out1.xml")))
        ' A quoted executable path runs too.
        Find(Of TextBox)(results, "txtWSH").Text = """" & Splitter.Exe & """" & command.Substring(Splitter.Exe.Length)
        Assert.Empty(Answering(Sub() Find(Of Button)(results, "btnRunWSH").PerformClick()))
        Assert.StartsWith("Exit code = 0", Find(Of Label)(results, "lblWSHExitcode").Text)
        ' Closed by its title bar's close button, the window opens again with the new command.
        results.Close()
        Box("txtNSDepth").Text = "2"
        ' Generate's Single works here only because the closed window has left OpenForms; the new
        ' depth shows that the command is rebuilt.
        Assert.Contains(" /d=2 ", Find(Of TextBox)(Generate(), "txtWSH").Text)
    End Sub

    <Fact>
    Public Sub FullScriptsAreShownSavedAndRun()
        Pick("rbFullScript")
        Box("txtNthElement").Text = "2"
        Box("txtNthElementDepth").Text = "1"
        Dim results As Results = Generate()
        Dim vbs As String = Find(Of TextBox)(results, "txtWSH").Text
        Dim ps As String = Find(Of TextBox)(results, "txtPS").Text
        ' The script starts XmlSplit through oShell.Exec with the path quoted, and the frequency
        ' typed above appears as f=2.
        Assert.Contains("Set oExec=oShell.Exec(""" & Splitter.Exe & """ _", vbs)
        Assert.Contains("f=2", vbs)
        ' PowerShell builds the command from variables named after each option letter, in letter
        ' order.
        Assert.Contains("$cmd=""" & Splitter.Exe & """ + "" /c=$c /d=$d /f=$f /o=$o /r=$r /s=$s /w=$w /x=$x""", ps)
        ' A folder name with a space checks that saving handles such paths.
        Directory.CreateDirectory(Path.Combine(dir, "my scripts"))
        Dim saved As String() = {Path.Combine(dir, "my scripts", "split.vbs"), Path.Combine(dir, "my scripts", "split.ps1")}
        Dim n As Integer = 0
        Answering(Sub()
                      Find(Of Button)(results, "btnSaveWSH").PerformClick()
                      Find(Of Button)(results, "btnSavePS").PerformClick()
                  End Sub, Function(f, text) ChooseFile(f, saved(Threading.Interlocked.Increment(n) - 1)))
        Assert.Equal(vbs, File.ReadAllText(saved(0)))
        Assert.Equal(ps, File.ReadAllText(saved(1)))
        ' Edits made after saving outlast switching windows, and are what Run runs.
        Find(Of TextBox)(results, "txtWSH").Text = vbs & vbCrLf & "' edited"
        Find(Of TextBox)(results, "txtPS").Text = ps & vbCrLf & "# edited"
        For Each raise As String In {"OnDeactivate", "OnActivated"}
            ' Raising Deactivate and then Activated mimics switching away and back, and the edited
            ' text must survive whatever the form does on those events.
            GetType(Form).GetMethod(raise, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(results, {EventArgs.Empty})
        Next
        Assert.EndsWith("' edited", Find(Of TextBox)(results, "txtWSH").Text)
        Assert.EndsWith("# edited", Find(Of TextBox)(results, "txtPS").Text)
        ' StandIns puts stubs first on PATH for the script hosts and sends web requests through a
        ' proxy to the local server; Dispose kills that server.
        Using New StandIns()
            Assert.Empty(Answering(Sub()
                                       Find(Of Button)(results, "btnRunWSH").PerformClick()
                                       Find(Of Button)(results, "btnRunPS").PerformClick()
                                   End Sub))
        End Using
        ' Run saves the edited scripts to the files chosen earlier before running them, which the
        ' edited endings prove.
        Assert.EndsWith("' edited", File.ReadAllText(saved(0)))
        Assert.EndsWith("# edited", File.ReadAllText(saved(1)))
        Assert.StartsWith("Exit code = 0", Find(Of Label)(results, "lblPSExitcode").Text)
    End Sub

    <Theory>
    <InlineData("rbnthElement", "txtNthElementDepth", 3)>
    <InlineData("rbTagChange", "txtTagnameDepth", 3)>
    <InlineData("rbAttrValueChange", "txtAttributeValueDepth", 3)>
    <InlineData("rbNSChanges", "txtNSDepth", 2)>
    <InlineData("rbAnyOf", "txtContains", 2)>
    Public Sub ExecuteSplitWritesNumberedFilesAndCountsTheSplit(ByVal method As String, ByVal field As String, ByVal count As Integer)
        ' The first note gets a comment before it and a namespace of its own, so the comment and
        ' namespace splits have a point to cut at.
        File.WriteAllText(Path.Combine(dir, "list.xml"), Sample.Replace("<note kind=""b"">", "<!--cut--><note xmlns=""urn:n"" kind=""b"">"))
        Pick(method)
        Box("txtNthElement").Text = "2"
        Box("txtAttrChange").Text = "kind"
        ' rbAnyOf gets the comment text "cut" in txtContains, and the other methods get a depth of
        ' 1.
        Box(field).Text = If(method = "rbAnyOf", "cut", "1")
        Pick("chkAnyComment")
        Dim splits As Integer = IntroForm.GetSplitCount()
        ' Traced for rbnthElement: list has six children at depth 1 (head, three items, two
        ' notes), so groups of 2 give 3 files; for rbAnyOf, the one comment cuts the list into 2
        ' files.
        Assert.Equal({"Done. " & count & " files created."}, Split().ToArray())
        Assert.Equal(count, Outputs(dir, "out").Length)
        Assert.Contains("<!--Created With XmlSplit", Outputs(dir, "out")(count - 1))
        Assert.Equal("Files created: " & count, wizard.Controls.OfType(Of StatusStrip)().Single().Items("fragCounter").Text)
        ' A finished split adds exactly one to the count, whatever the number of files.
        Assert.Equal(splits + 1, IntroForm.GetSplitCount())
    End Sub

    <Fact>
    Public Sub NamespaceSplitReachesElementsBelowDepthOne()
        ' The i elements sit inside g, so only depth 2 reaches them; the third file holding the
        ' second i shows that the split reached below depth one.
        File.WriteAllText(Path.Combine(dir, "list.xml"), "<list><g><i xmlns=""urn:a"">1</i><i xmlns=""urn:b"">2</i></g></list>")
        Pick("rbNSChanges")
        Box("txtNSDepth").Text = "2"
        Assert.Equal({"Done. 3 files created."}, Split().ToArray())
        Assert.Contains(">2</i>", Outputs(dir, "out")(2))
    End Sub

    <Fact>
    Public Sub ASourceWithoutMarkupEndsTheSplitWithItsError()
        File.WriteAllText(Path.Combine(dir, "list.xml"), "")
        Box("txtNthElement").Text = "2"
        Box("txtNthElementDepth").Text = "1"
        ' The combo is enabled by hand, since only choosing a file through its button sets it, as
        ' FileChoosersFillTheirBoxes shows.
        Find(Of ComboBox)(wizard, "cboWriteDTD").Enabled = True
        Find(Of ComboBox)(wizard, "cboWriteDTD").SelectedIndex = 0
        Dim splits As Integer = IntroForm.GetSplitCount()
        ' Single requires that an empty source yield exactly one message, and that message holds
        ' no Done; the unchanged count shows a failed split is not counted.
        Dim seen As String = Split().Single()
        Assert.DoesNotContain("Done", seen)
        Assert.Equal(splits, IntroForm.GetSplitCount())
    End Sub

    <Fact>
    Public Sub CancelStopsARunningSplit()
        ' 200000 items in groups of 1000 would make 200 files, so the range 1 to 199 proves the
        ' split began and stopped early.
        File.WriteAllText(Path.Combine(dir, "list.xml"), "<list>" & String.Concat(Enumerable.Repeat("<item>x</item>", 200000)) & "</list>")
        Pick("rbnthElement")
        Box("txtNthElement").Text = "1000"
        Box("txtNthElementDepth").Text = "1"
        Dim splits As Integer = IntroForm.GetSplitCount()
        ' CancelDialog must be shown modelessly, or the click on btnSplit would block before
        ' whileRunning could click Cancel; Single needs exactly one open.
        Assert.Equal({"Cancelled."}, Split(Sub() Find(Of Button)(Application.OpenForms.OfType(Of CancelDialog)().Single(), "Cancel").PerformClick()).ToArray())
        Assert.InRange(Outputs(dir, "out").Length, 1, 199)
        Assert.Equal(splits, IntroForm.GetSplitCount())
    End Sub

    <Fact>
    Public Sub AnOutputNameWithoutADotNamesTheSplitFiles()
        Box("txtOutputFile").Text = Path.Combine(dir, "part")
        Box("txtNthElement").Text = "3"
        Box("txtNthElementDepth").Text = "1"
        ' Six children in groups of 3 make two files. With no dot, the number goes on the bare
        ' name, and Outputs looks for names ending in .xml, so the files are checked directly.
        Assert.Equal({"Done. 2 files created."}, Split().ToArray())
        Assert.True(File.Exists(Path.Combine(dir, "part1")))
        Assert.True(File.Exists(Path.Combine(dir, "part2")))
    End Sub

    <Fact>
    Public Sub OptionsGoIntoTheScript()
        File.WriteAllText(Path.Combine(dir, "inc.txt"), "<!--inc-->")
        File.WriteAllText(Path.Combine(dir, "app.txt"), "<!--app-->")
        Pick("rbCommandLine")
        Pick("rbNSChanges")
        Box("txtNSDepth").Text = "1"
        ' Choosing the source through its button empties the root box, and btnRoot then reads the
        ' root name from the file.
        Answering(Sub() Find(Of Button)(wizard, "btnXmlFile").PerformClick(), Function(f, text) ChooseFile(f, Path.Combine(dir, "list.xml")))
        Assert.Equal("", Box("txtRootElement").Text)
        Answering(Sub() Find(Of Button)(wizard, "btnRoot").PerformClick())
        Assert.Equal("list", Box("txtRootElement").Text)
        Pick("chkHeader")
        Pick("chkBOM")
        Box("txtThresholdElement").Text = "item"
        Box("txtAppendFile").Text = Path.Combine(dir, "app.txt")
        Find(Of ComboBox)(wizard, "cboEncoding").SelectedIndex = 2
        Find(Of ComboBox)(wizard, "cboWriteDTD").SelectedIndex = 1
        ' The include box names made.txt, which chkAuto has XmlSplit build, bounded by the Shared
        ' first and last include elements set below.
        Box("txtIncludeFile").Text = Path.Combine(dir, "made.txt")
        Pick("chkAuto")
        ' These Shared fields, set directly, become /l and /m.
        SplitDialog.firstIncludeElement = "item"
        SplitDialog.lastIncludeElement = "note"
        Dim results As Results = Generate()
        Dim command As String = Find(Of TextBox)(results, "txtWSH").Text
        ' Only some option values are checked by their source: /h=true from chkHeader, /t from the
        ' threshold box, and /i and /p as quoted paths.
        For Each part As String In {" /b=2", " /c=2", " /h=true", " /i=""" & Path.Combine(dir, "made.txt") & """", " /l=item", " /m=note", " /p=""" & Path.Combine(dir, "app.txt") & """", " /r=list", " /t=item", " /w=""2"""}
            Assert.Contains(part, command)
        Next
        Answering(Sub() Find(Of Button)(results, "btnRunWSH").PerformClick())
        Assert.StartsWith("Exit code = 0", Find(Of Label)(results, "lblWSHExitcode").Text)
        ' XmlSplit built made.txt from the source, starting at the first item.
        Assert.StartsWith("<item kind=""a"">1</item>", File.ReadAllText(Path.Combine(dir, "made.txt")))
    End Sub

    <Fact>
    Public Sub OptionsShapeTheSplitFiles()
        File.WriteAllText(Path.Combine(dir, "inc.txt"), "<!--inc-->")
        File.WriteAllText(Path.Combine(dir, "app.txt"), "<!--app-->")
        ' With a root that has attributes, each file opens with the whole tag and closes with just
        ' the name.
        Box("txtRootElement").Text = "wrap id=""1"""
        Box("txtNthElement").Text = "2"
        Box("txtNthElementDepth").Text = "1"
        Pick("chkHeader")
        Pick("chkBOM")
        Box("txtThresholdElement").Text = "item"
        Box("txtIncludeFile").Text = Path.Combine(dir, "inc.txt")
        Box("txtAppendFile").Text = Path.Combine(dir, "app.txt")
        Find(Of ComboBox)(wizard, "cboEncoding").SelectedIndex = 2
        ' The combo is enabled by hand because Fill set the source without browsing.
        Find(Of ComboBox)(wizard, "cboWriteDTD").Enabled = True
        Find(Of ComboBox)(wizard, "cboWriteDTD").SelectedIndex = 1
        Assert.Equal({"Done. 3 files created."}, Split().ToArray())
        Dim bytes As Byte() = File.ReadAllBytes(Path.Combine(dir, "out1.xml"))
        ' FF FE is the UTF-16 little-endian byte order mark, produced by encoding choice 2 with
        ' chkBOM.
        Assert.Equal(New Byte() {&HFF, &HFE}, bytes.Take(2).ToArray())
        ' Any leading U+FEFF is trimmed, so the StartsWith and Contains checks see markup.
        Dim files As String() = Outputs(dir, "out").Select(Function(t) t.TrimStart(ChrW(&HFEFF))).ToArray()
        ' With DTD choice 1, only the first file gets the DOCTYPE, as the last check shows.
        Assert.StartsWith("<!DOCTYPE list", files(0))
        For Each text As String In files
            Assert.Contains("<wrap id=""1"">", text)
            Assert.Contains("<!--inc-->", text)
            ' Every file repeats head, which comes before the first item, the threshold element.
            Assert.Contains("<head>H</head>", text)
            Assert.Contains("</wrap>", text)
            Assert.Contains("<!--app-->", text)
        Next
        Assert.DoesNotContain("DOCTYPE", files(1))
    End Sub

    <Fact>
    Public Sub FileChoosersFillTheirBoxes()
        ' The file has no DOCTYPE, an apostrophe-quoted attribute and an entity reference, for the
        ' DTD combo and root-element checks below.
        File.WriteAllText(Path.Combine(dir, "plain.xml"), "<doc id='7' t=""a &amp; b""><x/></doc>")
        Dim choose As Func(Of String, String, String) =
            Function(button, file) String.Join("|", Answering(Sub() Find(Of Button)(wizard, button).PerformClick(), Function(f, text) If(text = "DialogForm", ChooseFile(f, file), Nothing)))
        Box("txtXmlFile").Text = ""
        choose("btnXmlFile", Path.Combine(dir, "plain.xml"))
        Assert.Equal(Path.Combine(dir, "plain.xml"), Box("txtXmlFile").Text)
        Assert.False(Find(Of ComboBox)(wizard, "cboWriteDTD").Enabled)
        Answering(Sub() Find(Of Button)(wizard, "btnRoot").PerformClick())
        ' The root text copies the start tag's attributes as written, with its quotes and entity
        ' reference kept.
        Assert.Equal("doc id='7' t=""a &amp; b""", Box("txtRootElement").Text)
        choose("btnXmlFile", Path.Combine(dir, "list.xml"))
        Assert.True(Find(Of ComboBox)(wizard, "cboWriteDTD").Enabled)
        choose("btnOutputFile", Path.Combine(dir, "new.xml"))
        Assert.Equal(Path.Combine(dir, "new.xml"), Box("txtOutputFile").Text)
        ' This path can't be written, so a message follows the file dialog and the box keeps its
        ' last value.
        Assert.StartsWith("Unable to write to selected folder", choose("btnOutputFile", "/proc/new.xml").Split("|"c)(1))
        Assert.Equal(Path.Combine(dir, "new.xml"), Box("txtOutputFile").Text)
        choose("btnXmlSplitFile", Splitter.Exe)
        Assert.Equal(Splitter.Exe, Box("txtXmlSplitFile").Text)
        choose("btnIncludeFile", Path.Combine(dir, "plain.xml"))
        Assert.Equal(Path.Combine(dir, "plain.xml"), Box("txtIncludeFile").Text)
        choose("btnAppendFile", Path.Combine(dir, "plain.xml"))
        Assert.Equal(Path.Combine(dir, "plain.xml"), Box("txtAppendFile").Text)
        ' The limit is shown in whole megabytes, so 10 bytes reads as 0 MB.
        IntroForm.maxFileSize = 10
        Assert.Equal("DialogForm|Selected file exceeds trial file size limit: 0 MB", choose("btnXmlFile", Path.Combine(dir, "plain.xml")))
        ' The split checks the size again and refuses with the same message, even though the file
        ' was already in the box.
        Assert.Equal({"Selected file exceeds trial file size limit: 0 MB"}, Split().ToArray())
    End Sub

    <Fact>
    Public Sub ClosingSavesThePathsAndShowsTheTrialNotice()
        Dim names As String() = {"txtXmlFile", "txtXmlSplitFile", "txtOutputFile", "txtIncludeFile", "txtAppendFile"}
        For Each name As String In names
            Box(name).Text = Path.Combine(dir, name)
        Next
        Dim notice As String = Nothing
        Answering(AddressOf wizard.Close, Function(f, text)
                                              notice = f.Controls(KeyMaterial.ExpiredLabelName).Text
                                              Return Nothing
                                          End Function)
        ' A fresh trial shows 0 days and MaxUseLimit's 15 splits left.
        Assert.Equal("Trial days left: 0. Splits left: 15", notice)
        ' A new wizard shown afterwards restores each saved path into its box.
        Dim again As New SplitDialog()
        again.Show()
        For Each name As String In names
            Assert.Equal(Path.Combine(dir, name), Find(Of TextBox)(again, name).Text)
        Next
    End Sub

    <Fact>
    Public Sub RegisterHandsTheKeyToXmlSplitAndShowsItsExitCode()
        Dim answer As Func(Of Form, String, String) =
            Function(f, text)
                If TypeOf f Is RegForm Then
                    ' txtKey is Friend, so the key is typed straight in.
                    DirectCast(f, RegForm).txtKey.Text = "ABC-123"
                    Return "OK"
                End If
                ' The file dialog asking for XmlSplit.exe gets the test build's path, and any
                ' other dialog is closed.
                Return If(text = "DialogForm", ChooseFile(f, Splitter.Exe), Nothing)
            End Function
        ' btnRegister_Click is not public, so it runs through reflection on an IntroForm that is
        ' never shown.
        Dim seen As List(Of String) = Answering(Sub() GetType(IntroForm).GetMethod("btnRegister_Click", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(New IntroForm(), {Nothing, EventArgs.Empty}), answer)
        ' Only two places are checked: RegForm next to last, and the result message last.
        Assert.Equal("RegForm", seen(seen.Count - 2))
        ' XmlSplit exited with 17, and the message puts nothing after "Reason: " before the retry
        ' hint.
        Assert.Equal(KeyMaterial.ExitCodeText & "17" & Environment.NewLine & KeyMaterial.ErrorCodeText & Environment.NewLine & KeyMaterial.TryAgain, seen.Last())
        seen = Answering(Sub() ClickToolbar("toolStripLabelRegister"), answer)
        ' From the toolbar, no file dialog appears, and the wizard's message differs, ending with
        ' a request to report.
        Assert.Equal({"RegForm", "Registration failed. Exit code = 17" & Environment.NewLine & "Please report to vendor."}, seen.ToArray())
        Assert.False(SplitDialog.IsRegistered)
    End Sub

    <Fact>
    Public Sub AnUnhandledErrorOpensTheErrorReport()
        ' The handler is hooked as Start.Main hooks it and unhooked in Finally, so later thread
        ' exceptions are not routed to the report.
        AddHandler Application.ThreadException, AddressOf SplitDialog.UnhandledThreadExceptionHandler
        Dim shown As String = Nothing
        Try
            Answering(Sub() Application.OnThreadException(New InvalidOperationException("broken step")),
                      Function(f, text)
                          If TypeOf f Is ErrorReport Then
                              Find(Of Button)(f, "btnCopy").PerformClick()
                              shown = Find(Of TextBox)(f, "txtError").Text
                              ' btnCopy has already put the report on the clipboard; Don't Send
                              ' closes the report without posting it.
                              Return "Don't Send"
                          End If
                          Return Nothing
                      End Function)
        Finally
            RemoveHandler Application.ThreadException, AddressOf SplitDialog.UnhandledThreadExceptionHandler
        End Try
        ' The report begins with the program name, a line break and the exception message.
        Assert.StartsWith("XmlSplit Wizard" & Environment.NewLine & "broken step", shown)
        Assert.Equal(shown, Clipboard.GetText())
    End Sub

    <Fact>
    Public Sub ToolbarShowsAboutAndHelpAndHidesBuyWhenRegistered()
        Dim about As String = Answering(Sub() ClickToolbar("toolStripLabelInfo")).Single()
        ' The About text shows the file version of the exe in txtXmlSplitFile, which Fill set to
        ' the test build.
        Assert.Contains("(XmlSplit version: " & Diagnostics.FileVersionInfo.GetVersionInfo(Splitter.Exe).FileVersion & ")", about)
        Assert.DoesNotContain("Licensed to", about)
        SplitDialog.IsRegistered = True
        SplitDialog.licensedTo = "ACME Ltd"
        Assert.Contains("Licensed to: ACME Ltd", Answering(Sub() ClickToolbar("toolStripLabelInfo")).Single())
        SplitDialog.IsRegistered = False
        Assert.Equal({Application.StartupPath & "\xmlsplit.chm not found."}, Answering(Sub() ClickToolbar("toolStripLabelHelp")).ToArray())
        Assert.True(Find(Of ToolStrip)(wizard, "toolStrip1").Items("toolStripLabelBuy").Visible)
        SplitDialog.IsRegistered = True
        ' IsRegistered is read when a wizard is built, so a new SplitDialog is needed to show the
        ' change.
        Dim registered As New SplitDialog()
        registered.Show()
        Assert.False(Find(Of ToolStrip)(registered, "toolStrip1").Items("toolStripLabelBuy").Visible)
        Assert.False(Find(Of ToolStrip)(registered, "toolStrip1").Items("toolStripLabelRegister").Visible)
        SplitDialog.IsRegistered = False
    End Sub

    <Fact>
    Public Sub EditMenuCopiesCutsPastesAndSelectsTheIncludeFile()
        Dim include As TextBox = Box("txtIncludeFile")
        include.Text = "/data/inc.xml"
        ' ActiveControl is set so the menu's commands act on the include box.
        wizard.ActiveControl = include
        Dim menu As ToolStripItemCollection = include.ContextMenuStrip.Items
        ' The menu items by index are 0 Copy, 1 Cut, 2 Paste and 3 Select All, as the checks after
        ' each click show.
        menu(3).PerformClick()
        Assert.Equal(include.Text.Length, include.SelectionLength)
        menu(1).PerformClick()
        Assert.Equal("", include.Text)
        Assert.Equal("/data/inc.xml", Clipboard.GetText())
        menu(2).PerformClick()
        Assert.Equal("/data/inc.xml", include.Text)
        include.Select(0, 5)
        menu(0).PerformClick()
        Assert.Equal("/data", Clipboard.GetText())
    End Sub

    <Fact>
    Public Sub MissingOrWrongFieldsAreRefused()
        Dim cases As New Dictionary(Of String, Action) From {
            {"Illegal character in root. (Do not include markup or standalone '&').", Sub() Box("txtRootElement").Text = "a<b"},
            {"XML document full path name required", Sub() Box("txtXmlFile").Text = ""},
            {"XmlSplit.exe file full path name required", Sub() Box("txtXmlSplitFile").Text = ""},
            {"Output file full path name required", Sub() Box("txtOutputFile").Text = ""},
            {"Frequency required for selected split method", Sub() Box("txtNthElement").Text = ""},
            {"Attribute name is required", Sub() Pick("rbAttrValueChange")},
            {"A depth value is required", Sub() Box("txtNthElementDepth").Text = ""}}
        ' Each case refills valid fields and then breaks one thing; a refusal shows exactly its
        ' message and opens no Results window.
        For Each refusal In cases
            Fill()
            Box("txtNthElement").Text = "2"
            Box("txtNthElementDepth").Text = "1"
            Pick("rbnthElement")
            refusal.Value.Invoke()
            Assert.Equal({refusal.Key}, Answering(Sub() Find(Of Button)(wizard, "btnStart").PerformClick()).ToArray())
            Assert.Empty(Application.OpenForms.OfType(Of Results)())
        Next
        Box("txtRootElement").Text = ""
        ' An empty root asks a question instead of refusing, and the answer No closes it.
        Assert.StartsWith("No root element specified", Answering(Sub() Find(Of Button)(wizard, "btnStart").PerformClick(), Function(f, text) "No").Single())
        Box("txtRootElement").Text = "list"
        Pick("rbAnyOf")
        Assert.Equal({"At least one node type must be selected for the selected split method."}, Answering(Sub() Find(Of Button)(wizard, "btnStart").PerformClick()).ToArray())
    End Sub

    <Fact>
    Public Sub ErrorReportSendPostsTheReportToTheVendor()
        Using standIn As New StandIns()
            ' The Shared trace becomes the report body, after the program name line.
            SplitDialog.errorTrace = "trace of the failure"
            Dim report As New ErrorReport()
            Answering(Sub()
                          report.Show()
                          Find(Of Button)(report, "btnSend").PerformClick()
                      End Sub)
            Assert.False(report.Visible)
            Assert.Contains("XmlSplit Wizard" & Environment.NewLine & "trace of the failure", File.ReadAllText(standIn.Reports))
        End Using
    End Sub
End Class
