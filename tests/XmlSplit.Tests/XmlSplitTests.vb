Imports XmlSplit.Program

''' <summary>
''' Tests the XML splitting program end to end: each test passes key=value arguments (x= input, s=
''' split method, d= depth, o= output name) through Run or Behind, checks the exit code, then reads
''' the numbered output files back with Outputs. The same arguments can give different codes through
''' the two helpers; for example, k=abc gives 17 through Run and 15 through Behind. Tests that
''' depend on the trial run count call FreshTrial first, because it is a stored value that each
''' counted Run changes and GetTrialRunCount reads back.
''' </summary>
Public Class XmlSplitTests
    ''' <summary>
    ''' Every test writes its inputs and reads its outputs in this one folder.
    ''' </summary>
    Private ReadOnly dir As String = Folder()

    <Fact>
    Public Sub HelpPrintsUsageAndExits29()
        Dim output As String = Nothing
        ' Empty arguments and "?" both print the usage text and return 29.
        Assert.Equal(29, Run(dir, "", output))
        Assert.Contains("x=Xml File", output)
        Assert.Equal(29, Run(dir, "?"))
        ' On a terminal, whose window the program can't widen here.
        Run(dir, "-qec ""mono " & Exe & """ /dev/null", output, "script")
        Assert.Contains("x=Xml File", output)
    End Sub

    <Fact>
    Public Sub Method1SplitsEveryFthElementAtDepth()
        ' With f=2 at depth 1, list.xml yields three files, and its head element lands in the
        ' first.
        Assert.Equal(0, Behind(dir, "x=list.xml", "s=1", "f=2", "d=1", "o=f.xml"))
        Dim files As String() = Outputs(dir, "f")
        Assert.Equal(3, files.Length)
        Assert.Contains("<head>H</head>", files(0))
        Assert.Contains(">2</item>", files(1))
        Assert.Contains(">5</note>", files(2))
        ' e= counts only the elements of that name; the others go with the current file.
        Assert.Equal(0, Behind(dir, "x=list.xml", "s=1", "f=2", "d=1", "e=item", "o=e.xml"))
        files = Outputs(dir, "e")
        ' Counting only item elements leaves two files, and the note elements ride along in the
        ' second.
        Assert.Equal(2, files.Length)
        Assert.Contains(">5</note>", files(1))
    End Sub

    <Fact>
    Public Sub Method2SplitsWhenTheElementNameChanges()
        Assert.Equal(0, Behind(dir, "x=list.xml", "s=2", "d=1", "o=n.xml"))
        Dim files As String() = Outputs(dir, "n")
        Assert.Equal(3, files.Length)
        ' The second file ends where the element name changes, so it holds items but no notes.
        Assert.DoesNotContain("note", files(1))
        Assert.Contains(">3</item>", files(1))
    End Sub

    <Fact>
    Public Sub Method3SplitsWhenTheAttributeValueChanges()
        Assert.Equal(0, Behind(dir, "x=list.xml", "s=3", "a=kind", "d=1", "o=a.xml"))
        Dim files As String() = Outputs(dir, "a")
        ' A change in the kind attribute starts a new file, so item 3 and note 4 share the second
        ' file.
        Assert.Equal(3, files.Length)
        Assert.Contains(">3</item>", files(1))
        Assert.Contains(">4</note>", files(1))
        Assert.Contains(">5</note>", files(2))
    End Sub

    <Fact>
    Public Sub Method4SplitsWhenTheNamespaceChangesDuringTheTrial()
        FreshTrial()
        File.WriteAllText(Path.Combine(dir, "ns.xml"), "<r xmlns:a='urn:a' xmlns:b='urn:b'><a:i>1</a:i><a:i>2</a:i><b:i>3</b:i><a:i>4</a:i></r>")
        Assert.Equal(0, Run(dir, "x=ns.xml s=4 d=1 o=ns.xml"))
        Dim files As String() = Outputs(dir, "ns")
        ' Four files come from four elements with only two namespace changes.
        Assert.Equal(4, files.Length)
        Assert.Contains(">2</a:i>", files(1))
        Assert.Contains("<b:i", files(2))
        Assert.Contains("<!--Created With XmlSplit", files(3))
        ' Only the first Run after FreshTrial has been counted so far.
        Assert.Equal(1, XmlSplitter.GetTrialRunCount())
        ' d= reaches elements below depth 1; e= lets only elements of that name start a file.
        File.WriteAllText(Path.Combine(dir, "deep.xml"), "<r xmlns:a='urn:a' xmlns:b='urn:b'><g><a:i>1</a:i><b:i>2</b:i></g><g><b:i>3</b:i><a:i>4</a:i></g></r>")
        Assert.Equal(0, Run(dir, "x=deep.xml s=4 d=2 o=deep.xml"))
        files = Outputs(dir, "deep")
        Assert.Equal(4, files.Length)
        Assert.Contains(">3</b:i>", files(2))
        Assert.Equal(0, Run(dir, "x=ns.xml s=4 d=1 e=b:i o=e.xml"))
        files = Outputs(dir, "e")
        ' Only the b:i element starts a file, so a:i 4 follows b:i 3 into the second file.
        Assert.Equal(2, files.Length)
        Assert.Contains(">4</a:i>", files(1))
    End Sub

    <Fact>
    Public Sub Method5SplitsAtTheNamedNodeTypesContainingTheText()
        FreshTrial()
        File.WriteAllText(Path.Combine(dir, "c.xml"), "<r><i>1</i><!--cut--><i>2</i><![CDATA[keep]]><i>3</i><!--cut--><i>4</i></r>")
        ' Only the two comments containing "cut" split the input; the CDATA section doesn't
        ' contain "cut" and stays inside the second file.
        Assert.Equal(0, Run(dir, "x=c.xml s=5 n=comment,cdata g=cut o=c.xml"))
        Dim files As String() = Outputs(dir, "c")
        Assert.Equal(3, files.Length)
        Assert.Contains("<![CDATA[keep]]>", files(1))
        Assert.Contains("<!--Created With XmlSplit", files(1))
        ' Naming the element node type for method 5 is refused with code 20.
        Assert.Equal(20, Run(dir, "x=c.xml s=5 n=element o=c.xml"))
    End Sub

    <Fact>
    Public Sub RootIncludeAppendThresholdAndHeaderWrapEachFile()
        File.WriteAllText(Path.Combine(dir, "inc.txt"), "<!--inc-->")
        File.WriteAllText(Path.Combine(dir, "app.txt"), "<!--app-->")
        Assert.Equal(0, Behind(dir, "x=list.xml", "s=1", "f=2", "d=1", "r=wrap id='1'", "i=inc.txt", "p=app.txt", "h=true", "o=w.xml"))
        Dim files As String() = Outputs(dir, "w")
        Assert.Equal(3, files.Length)
        ' Each file gets the r= root, the i= text just after its start tag, the p= text after its
        ' closing tag, and a copy of the head (h=true).
        For Each text As String In files
            Assert.StartsWith("<wrap id='1'>" & Environment.NewLine & "<!--inc-->", text)
            Assert.EndsWith("</wrap><!--app-->", text)
            Assert.Contains("<head>H</head>", text)
        Next
        Assert.Equal(0, Behind(dir, "x=list.xml", "s=1", "f=10", "d=1", "t=note", "o=t.xml"))
        Assert.DoesNotContain("item", Outputs(dir, "t")(0))
        ' A missing p= file fails with code 18.
        Assert.Equal(18, Behind(dir, "x=list.xml", "s=1", "d=1", "p=none.txt", "o=t.xml"))
    End Sub

    <Fact>
    Public Sub EncodingByteOrderMarkAndDoctypeOptions()
        Assert.Equal(0, Behind(dir, "x=list.xml", "s=1", "f=3", "d=1", "c=2", "b=2", "w=2", "o=u.xml"))
        Dim bytes As Byte() = File.ReadAllBytes(Path.Combine(dir, "u1.xml"))
        ' With c=2 and b=2 the file starts with the UTF-16 little-endian byte order mark FF FE;
        ' w=2 keeps the DOCTYPE in the first file only.
        Assert.Equal(New Byte() {&HFF, &HFE}, bytes.Take(2).ToArray())
        Assert.StartsWith("<!DOCTYPE list", Text.Encoding.Unicode.GetString(bytes, 2, bytes.Length - 2))
        Assert.DoesNotContain("DOCTYPE", Text.Encoding.Unicode.GetString(File.ReadAllBytes(Path.Combine(dir, "u2.xml"))))
        ' w=1 puts the DOCTYPE in every file and w=3 in none.
        Assert.Equal(0, Behind(dir, "x=list.xml", "s=1", "f=3", "d=1", "c=3", "w=1", "o=l.xml"))
        Assert.All(Outputs(dir, "l"), Sub(t) Assert.StartsWith("<!DOCTYPE list", t))
        Assert.Equal(0, Behind(dir, "x=list.xml", "s=1", "f=3", "d=1", "w=3", "o=z.xml"))
        Assert.All(Outputs(dir, "z"), Sub(t) Assert.DoesNotContain("DOCTYPE", t))
    End Sub

    <Fact>
    Public Sub IncludeFileIsBuiltFromTheInput()
        ' l= and m= name the first and last elements copied into the i= file, which is then
        ' included in the output.
        Assert.Equal(0, Behind(dir, "x=list.xml", "s=1", "f=10", "d=1", "l=item", "m=note", "i=made.xml", "o=m.xml"))
        Dim made As String = File.ReadAllText(Path.Combine(dir, "made.xml"))
        Assert.StartsWith("<item kind=""a"">1</item>", made)
        Assert.EndsWith("<note kind=""b"">4</note>", made)
        Assert.Contains(made, Outputs(dir, "m")(0))
        FreshTrial()
        ' A start element that isn't in the input fails with code 28.
        Assert.Equal(28, Run(dir, "x=list.xml s=4 d=1 l=missing i=none.xml o=m.xml"))
    End Sub

    <Fact>
    Public Sub RegistrationRefusesABadKey()
        Assert.Equal(17, Run(dir, "k=abc"))
        Assert.Equal(15, Behind(dir, "k=abc"))
    End Sub

    <Fact>
    Public Sub TheLicenceServerRefusesTheRegistration()
        Using New StandIns()
            ' ErrorCode is shared and static, so it is reset before the check.
            XmlSplitter.ErrorCode = 0
            ' [Call] invokes the private member by name; a refused registration returns False and
            ' sets code 21.
            Assert.False([Call](New XmlSplitter(), "RegisterOnline", "key"))
            Assert.Equal(21, XmlSplitter.ErrorCode)
        End Using
    End Sub

    <Fact>
    Public Sub QueriesGiveTheSizeLimitAndTheLicenceState()
        ' y=1 returns the size limit and z=1 the licence state.
        Assert.Equal(1000, Behind(dir, "y=1"))
        Assert.Equal(50, Behind(dir, "z=1"))
        Dim s As New XmlSplitter()
        ' Clearing licensedUser turns the z=1 answer into code 51.
        SetField(s, "licensedUser", False)
        XmlSplitter.ErrorCode = 0
        [Call](s, "ParseArguments", New Object() {New String() {"z=1"}})
        Assert.Equal(51, XmlSplitter.ErrorCode)
    End Sub

    <Fact>
    Public Sub TrialCountsRunsAndEndsAfterFifteen()
        FreshTrial()
        Assert.Equal(0, XmlSplitter.GetTrialRunCount())
        Assert.Equal(0, Run(dir, "x=list.xml s=4 d=1 o=r.xml"))
        Assert.Equal(1, XmlSplitter.GetTrialRunCount())
        ' During the trial, this split with s=1 is refused with 17.
        Assert.Equal(17, Run(dir, "x=list.xml s=1 f=1 d=1 o=r.xml"))
        XmlSplitter.SaveTrialRunCount(15)
        ' At fifteen runs the trial ends, and the refused run leaves the count at 15.
        Assert.Equal(17, Run(dir, "x=list.xml s=4 d=1 o=r.xml"))
        Assert.Equal(15, XmlSplitter.GetTrialRunCount())
    End Sub

    <Fact>
    Public Sub ArgumentErrorsGiveTheirExitCodes()
        FreshTrial()
        ' An argument without "=" gives 19, a missing input 1, no o= 8, and no s= 3.
        Assert.Equal(19, Run(dir, "x=list.xml s4"))
        Assert.Equal(1, Run(dir, "x=none.xml s=4 o=o.xml"))
        Assert.Equal(8, Run(dir, "x=list.xml s=4"))
        Assert.Equal(3, Run(dir, "x=list.xml o=o.xml"))
        ' Runs that fail on their arguments aren't counted.
        Assert.Equal(0, XmlSplitter.GetTrialRunCount())
    End Sub
End Class
