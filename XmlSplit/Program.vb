Imports System.Security.AccessControl
Imports System.Security.Principal
Imports System.Text

Imports Microsoft.Win32

Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Xml
Imports System.Web

''' <summary>
''' Program holds only the entry point and the crash handler. All parsing, splitting and licence
''' handling live in the nested XmlSplitter, which Main creates once and drives through a fixed
''' sequence of calls.
''' </summary>
Class Program
    ''' <summary>
    ''' Returns the process exit code. The order matters. The crash handler is hooked first, so a
    ''' later exception still ends with a known code. EnsureSettingsFile must succeed, or the run
    ''' stops with 24. LoadLimits must run before ShowHelp or Execute, because both reach
    ''' CheckRegistration, which compares checksums with the keys LoadLimits fills.
    ''' </summary>
    Shared Function Main(ByVal args() As String) As Integer
        Dim errorCode As Integer = 0
        ' Once this handler is registered, any exception that escapes Execute or ShowHelp ends the
        ' process through Environment.Exit with XmlSplitter.UNHANDLEDEXCEPTION (29) instead of
        ' propagating further.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf OnUnhandledException

        '##############Class instance: it's an inner class so instantiated this way.

        Dim splitter As XmlSplitter = New XmlSplitter()

        ' EnsureSettingsFile reports False only when CreateSettingsFile fails, for example when
        ' the data folder cannot be created. The run then stops with 24 before any argument is
        ' examined.
        If (splitter.EnsureSettingsFile() = False) Then
            Return 24
        End If

        ' Convert.ToInt32 throws if a table entry is not an integer. Nothing here catches that, so
        ' such a failure reaches OnUnhandledException and ends the run with 29.
        splitter.LoadLimits()

        '##############Display readme if no arguments are on command line

        If args.Length = 0 OrElse args.Length = 1 AndAlso args(0).Contains("?") Then
            ' ShowHelp blocks on Console.ReadLine. Main then returns 29 without splitting
            ' anything.
            splitter.ShowHelp(args)
            Return 29
        End If

        '##############Run the Utility

        errorCode = splitter.Execute(args)

        ' Execute's result is both stored in Environment.ExitCode and returned, so both carry the
        ' same value.
        Environment.ExitCode = errorCode
        Return errorCode
    End Function

    ''' <summary>
    ''' The exception details in e are not examined, so every unhandled exception maps to the same
    ''' exit code, 29. Environment.Exit ends the process without returning to the code that threw.
    ''' </summary>
    Private Shared Sub OnUnhandledException(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        'Adding this event handler avoids the Windows Error Reporting dialog
        Environment.Exit(XmlSplitter.UNHANDLEDEXCEPTION)
    End Sub

    ''' <summary>
    ''' Due to the large volume of input and output xml that this utility may have to deal with
    ''' even a mildly complex routine soon acquires a large mental footprint.
    ''' </summary>
    Public Class XmlSplitter

        ''' <summary>
        ''' These constants share the single ErrorCode field with bare literals used elsewhere: 1
        ''' missing input, 2 XML parse error, 3 bad split method, 4 frequency, 5 depth, 6 bad
        ''' attribute name, 7 missing attribute, 8 missing output, 9 bad root, 10 IO, 11 internal,
        ''' 12 missing include file, 14 security or checksum failure, and 18 missing append file.
        ''' </summary>
        Private Const ERRORCODE_INPUT_XML_FILE_TOO_LARGE As Int32 = 16
        Private Const ERRORCODE_TRIAL_EXPIRED As Int32 = 17
        Private Const ERRORCODE_INVALID_REGISTRATION_CODE As Int32 = 15
        Private Const ERRORCODE_ARG_REQUIRES_EQUALSIGN As Int32 = 19
        Private Const ERRORCODE_INVALID_NODE_TYPE As Int32 = 20
        Private Const ERRORCODE_REGISTRATION_REJECTED As Int32 = 21
        Private Const ERRORCODE_ALREADY_REGISTERED As Int32 = 22
        Private Const ERRORCODE_REGISTRY_NOT_ACCESSIBLE As Int32 = 23
        Private Const ERRORCODE_ACCESS_DENIED As Int32 = 24
        Private Const ERRORCODE_REGISTRY_KEY_MISSING As Int32 = 25
        Private Const ERRORCODE_WEB_REQUEST_FAILED As Int32 = 26
        Private Const ERRORCODE_REGISTRATION_FAILED As Int32 = 27
        Private Const ERRORCODE_INCLUDEFILE_INCL_EMPTY As Int32 = 28
        Private Const ERRORCODE_UPDATE_NOT_REGISTERED As Int32 = 30

        ''' <summary>
        ''' ErrorCode is Shared and acts as a running status for the whole process. Each stage
        ''' checks it, and later stages may overwrite it. For example, the K branch of
        ''' ParseArguments clears a 17 that CheckRegistration set. Execute returns whatever value is
        ''' left.
        ''' </summary>
        Friend Shared ErrorCode As Int32 = 0
        ''' <summary>
        ''' This is a Shared field rather than a constant. Program.OnUnhandledException reads it
        ''' when passing the exit code to Environment.Exit.
        ''' </summary>
        Friend Shared UNHANDLEDEXCEPTION As Int32 = 29

        ''' <summary>
        ''' Holds the /s value that Execute's Select Case dispatches on. Integer.TryParse sets it to
        ''' 0 when the /s text is not a number, and ParseArguments turns 0 into error 3.
        ''' </summary>
        Private _splitMethod As Int32
        ''' <summary>
        ''' While this is True, ProcessSubtree appends everything it writes to headerElement. That
        ''' captures the first depth-1 element's markup, which WriteHeader then replays into every
        ''' file after the first.
        ''' </summary>
        Private passHeader As Boolean
        ''' <summary>
        ''' Set by any /c argument. When set, Execute skips SetEncodingFromFile, so the output
        ''' encoding no longer follows the input.
        ''' </summary>
        Private encodingWasPassed As Boolean
        Private writeBOM As Boolean
        ''' <summary>
        ''' Decides where WriteFilePreamble writes the include text: before the DOCTYPE and root tag
        ''' when True, after the root open tag when False.
        ''' </summary>
        Private inputContainsXmlDeclaration As Boolean
        ''' <summary>
        ''' The /w value. 1 writes the DOCTYPE into every file, 2 only into the file whose
        ''' outputFileSequence is 1, and any other value writes it nowhere.
        ''' </summary>
        Private includeDoctype As Int32
        ''' <summary>
        ''' The file currently receiving output. CreateWriter replaces it at each split and
        ''' CreateIncludeFile borrows it. The split methods close it, and Execute's Finally closes
        ''' it again on every path.
        ''' </summary>
        Private outputWriter As StreamWriter
        ''' <summary>
        ''' The reader of the current pass. writeNode reads its Name for processing instructions, so
        ''' the value passed to writeNode must come from this same reader's current node.
        ''' WriteDebugInfo reports its line number.
        ''' </summary>
        Private xmlr As XmlTextReader
        ''' <summary>
        ''' fragmentCount, elementCount and nodeCount are reported by WriteDebugInfo. nodeCount also
        ''' decides where ProcessSubtree places trial comments.
        ''' </summary>
        Private fragmentCount As Int32
        Private elementCount As Int32
        Private nodeCount As Int32
        ''' <summary>
        ''' LoadLimits fills these three fields. CheckRegistration and IsValidLicenseKey compare
        ''' ComputeCheckSum results against them to classify a registration code.
        ''' </summary>
        Private limitKey As Int32
        Private regFirstKey As Int32
        Private regSecondKey As Int32
        ''' <summary>
        ''' IsValidLicenseKey sets this when a code's checksum equals regFirstKey. The K branch then
        ''' saves the code without calling RegisterOnline.
        ''' </summary>
        Private isUpToDate As Boolean
        ''' <summary>
        ''' IsValidLicenseKey sets this when a code's checksum equals regSecondKey. RegisterOnline
        ''' then posts to the trial page and treats a non-web failure as success.
        ''' </summary>
        Private isTrial As Boolean
        ''' <summary>
        ''' Set by CheckRegistration, and by the K branch after a successful save. It gates the
        ''' expiry checks, the file size limit, the run counting and the trial comments.
        ''' </summary>
        Private licensedUser As Boolean
        ''' <summary>
        ''' Set when ReadUpdateVersion returns the running assembly version with its dots removed. A
        ''' licensed run without this flag stops with 30.
        ''' </summary>
        Private isUpdate As Boolean
        Private isRegistered As Boolean
        Private httpRequest As HttpWebRequest
        Private httpReader As StreamReader
        Private httpResponse As HttpWebResponse
        Private regKey As RegistryKey

        Private xmlFileName As String = String.Empty
        ''' <summary>
        ''' Many methods reassign this field to the same fixed date. Only IsTrialExpired sets
        ''' something else: the stored start date plus trialDays, or the current time.
        ''' </summary>
        Private expirationDate As DateTime = New DateTime(2013, 4, 30)
        ''' <summary>
        ''' trialDays and transactionMaximum bound an unlicensed install in IsTrialExpired. The
        ''' first is the number of days after the stored start date; the second is the number of
        ''' stored successful runs.
        ''' </summary>
        Private trialDays As Int32 = 15
        ''' <summary>
        ''' Input size limit in bytes for unlicensed runs. The /y argument reports it as 100000000 \
        ''' 100000 = 1000.
        ''' </summary>
        Private licFileSizeLimit As Int32 = 100000000
        Private transactionMaximum As Int32 = 15
        ''' <summary>
        ''' The number of matching elements per output file for split method 1. The default of 1
        ''' gives every matching element its own file.
        ''' </summary>
        Private _frequency As Int32 = 1
        ''' <summary>
        ''' The XmlReader.Depth at which split candidates are sought, where the root element is
        ''' depth 0. The default of 1 means the root's children.
        ''' </summary>
        Private _depth As Int32 = 1
        Private _depthElement As String = String.Empty
        Private attributeName As String = String.Empty
        Private outputFile As String = String.Empty
        ''' <summary>
        ''' baseOutputFile keeps the /o value unchanged and is used to build names that contain no
        ''' dot. outputFile is rewritten with a sequence number at every split.
        ''' </summary>
        Private baseOutputFile As String = String.Empty
        ''' <summary>
        ''' The /o file name without its extension. The split methods use it to strip the previous
        ''' sequence number before adding the next one.
        ''' </summary>
        Private baseName As String = String.Empty
        Private rootElement As String = String.Empty
        Private headerElement As String = String.Empty
        ''' <summary>
        ''' Defaults to UTF-8 without a BOM. It is replaced by /c or by SetEncodingFromFile, and
        ''' CreateWriter then maps it to a writer encoding that honours writeBOM.
        ''' </summary>
        Private encoding As System.Text.Encoding = New System.Text.UTF8Encoding(False)
        Private thresholdElement As String = String.Empty
        ''' <summary>
        ''' The /l and /m element names. They bound the region that CreateIncludeFile copies from
        ''' the input into the include file.
        ''' </summary>
        Private nsSearchStringIn As String = String.Empty
        Private nsSearchStringOut As String = String.Empty
        Private namespacePrefix As String = String.Empty
        Private namespaceAttribute As String = String.Empty
        ''' <summary>
        ''' The /i file name. Its text is loaded into insertText, which WriteFilePreamble writes
        ''' into every output file.
        ''' </summary>
        Private insertFileName As String = String.Empty
        Private insertText As String = String.Empty
        ''' <summary>
        ''' The /p file, read once during argument parsing. Its text is written after the closing
        ''' root tag of every output file.
        ''' </summary>
        Private appendFileName As String = String.Empty
        Private appendText As String = String.Empty
        Private searchString As String = String.Empty
        ''' <summary>
        ''' The upper-cased, comma-separated /n list. SplitByNodeType tests a node by checking
        ''' whether its type name appears anywhere in this string.
        ''' </summary>
        Private nodeTypes As String = String.Empty
        ''' <summary>
        ''' Caches the DOCTYPE that WriteDoctype rebuilt from its reader pass, so later files reuse
        ''' it without parsing the input again.
        ''' </summary>
        Private doctypeText As String = String.Empty
        ''' <summary>
        ''' The number inserted into each output file name. It starts at 1 and goes up by one at
        ''' each split.
        ''' </summary>
        Private outputFileSequence As Int32 = 1
        ''' <summary>
        ''' Only the element name from /r, without any attributes. It is used to write the closing
        ''' tag that ends each file.
        ''' </summary>
        Private insertElement As String = String.Empty
        ''' <summary>
        ''' The number of counted nodes between trial comments. AdjustDisclaimerFrequency only ever
        ''' lowers it, and never below 50.
        ''' </summary>
        Private disclaimerFrequency As Int32 = 100
        ''' <summary>
        ''' WriteTrialMsg inserts random digits into this comment just before its closing "--&gt;"
        ''' and writes the result.
        ''' </summary>
        Private disclaimerXml As String = "<!--Created With XmlSplit (this appears in Trial Version only)-->"
        Private disclaimerRand As Random = New Random()
        Private registeredCompanyName As String = String.Empty

        ''' <summary>
        ''' Each StringTable entry must hold decimal digits. The three resulting integers are the
        ''' only checksum values a registration code can match.
        ''' </summary>
        Public Sub LoadLimits()
            Dim keyString As String = StringTable.EncodedText002
            limitKey = System.Convert.ToInt32(keyString)
            keyString = StringTable.EncodedText004
            regFirstKey = System.Convert.ToInt32(keyString)
            keyString = StringTable.EncodedText006
            regSecondKey = System.Convert.ToInt32(keyString)
        End Sub

        ''' <summary>
        ''' Calls CheckRegistration first, so licensedUser and registeredCompanyName are known
        ''' before the banner line is built. Then it prints the parameter list and waits for Enter.
        ''' </summary>
        Public Sub ShowHelp(ByVal args() As String)

            ' The return value of CheckRegistration replaces licensedUser here. That value is
            ' False whenever no registry code was found, even if the trial is still running.
            licensedUser = CheckRegistration()

            Dim suffix As String = String.Empty

            ' The company name appears only when licensedUser is True and isRegistered is False.
            ' Every other combination prints the trial suffix.
            If licensedUser And isRegistered = False Then
                suffix = ". Licensed to " & registeredCompanyName & ". "
            Else
                suffix = ". Trial version."
            End If

            Dim output As String
            ' The version shown is the executing assembly's full four-part version, for example
            ' 1.2.3.4.
            output = "XmlSplit (c) 2010-2013. Garnolor LLC. Xml Split Utility. v. " & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString() & suffix

            output += Environment.NewLine
            output += " Web: www.vendor.example."
            output += Environment.NewLine
            output += Environment.NewLine
            output += "Parameters begin with a slash(optional), a letter(required) and an equal sign(required)." & Environment.NewLine
            output += "One or more spaces are used to separate parameters." & Environment.NewLine & Environment.NewLine
            output += "a=attribute name; applies to split method three only." & Environment.NewLine
            output += "b=Write Byte Order Mark(BOM); optional. 1: a BOM is NOT written to output files; 2: a BOM is written. " & Environment.NewLine
            output += "c=encoding; optional. Encoding for the output files; defaults to utf-8. 1: utf-8; 2: utf-16; 3: is0-8859-1; 4: utf-16 big endian" & Environment.NewLine
            output += "d=depth; required. Depth in the xml hierarchy to which the split parameter applies." & Environment.NewLine
            output += "e=element name; optional. For split methods 1 and 4 only. The element name must match the argument value." & Environment.NewLine
            output += "f=frequency; applies to split method 1 only." & Environment.NewLine
            output += "g=string; optional text contained in node type(s) specified in split method 5." & Environment.NewLine
            output += "h=header; writes first child element of the root to each split file. value is 'true' or 'false'" & Environment.NewLine
            output += "i=include file; optional. File to insert at beginning of each split file." & Environment.NewLine
            output += "k=registration code to convert trial to licensed version." & Environment.NewLine
            output += "n=node types; comma delimited string of node types for split method 5." & Environment.NewLine
            output += "o=output file; required. Base name used to create auto-incremented file names." & Environment.NewLine
            output += "p=append file; optional. File to add to the end of each split file." & Environment.NewLine
            output += "r=root element; optional. Inserted in each output file." & Environment.NewLine
            output += "s=split method; required. An integer from 1 to 5:" & Environment.NewLine
            output += "  1: split every nth element and optionally matches /n argument" & Environment.NewLine
            output += "  2: split when an element's tag name changes" & Environment.NewLine
            output += "  3: split when value of the attribute argument changes" & Environment.NewLine
            output += "  4: split when namespace in scope changes and optionally matches /n argument" & Environment.NewLine
            output += "  5: split when any node type specified in /n argument occurs, optionally containing text in /g argument." & Environment.NewLine
            output += "t=threshold element; optional. Element at which to begin evaluation of other parameters." & Environment.NewLine
            output += "w=write DOCTYPE node if it occurs; optional. An integer from 1 to 3:" & Environment.NewLine
            output += "  1:write DOCTYPE to every split file " & Environment.NewLine
            output += "  2: write DOCTYPE to first split file only" & Environment.NewLine
            output += "  3: write DOCTYPE to none of the split files " & Environment.NewLine
            output += "x=Xml File" & Environment.NewLine & Environment.NewLine
            output += "Example(note that some parameters have the optional leading slash):" & Environment.NewLine
            output += "xmlsplit x=" & Chr(34) & "c:\mydata\myxmlfile.xml" & Chr(34) & " /s=1 /f=1000 d=2 c=2 b=1 o=" & Chr(34) & "c:\temp\output.xml" & Chr(34) & " r=rootelement"

            Try
                ' Widens the console window to 110 columns before printing. The existing comment
                ' explains the failure case.
                Console.WindowWidth = 110
            Catch ex As Exception
                'A narrow buffer or a terminal that can't be resized keeps its width; the help is shown all the same.
            End Try
            Console.WriteLine(output)
            ' Moves the cursor back to the top-left of the buffer after printing. ReadLine then
            ' holds the text on screen until Enter is pressed, before Main returns 29.
            Console.SetCursorPosition(0, 0)
            Console.ReadLine()

        End Sub

        ''' <summary>
        ''' Runs one invocation. It establishes the licence state, rejects expired or unmatched
        ''' installs, parses and validates the arguments, optionally builds the include file, sets
        ''' the naming and encoding inputs, and dispatches to one split method. Exceptions are
        ''' mapped to codes; the Finally releases the registry handle and the current output file.
        ''' </summary>
        Public Function Execute(ByVal args() As String) As Int32

            Try

                '##############See what state the current installation is in

                If (args.Length <> 1 AndAlso args(0).Substring(0, 1).ToUpper() <> "K" AndAlso args(0).Substring(0, 2).ToUpper() <> "/K") Then
                    CheckRegistration()
                End If

                ' ReadUpdateVersion returns text only when its stored value equals the running
                ' version with dots removed, for example "1234" for 1.2.3.4. This test is
                ' therefore True exactly when such a record exists for this build.
                If licensedUser AndAlso ReadUpdateVersion() = Assembly.GetExecutingAssembly().GetName().Version.ToString().Replace(".", "") Then
                    isUpdate = True
                End If

                ' A licensed install with no update record for the running version stops here with
                ' 30, before any argument is parsed.
                If (licensedUser AndAlso isUpdate = False) Then Return ERRORCODE_UPDATE_NOT_REGISTERED

                ' An unlicensed run after expirationDate stops here with 17. The split methods
                ' repeat the same check.
                If licensedUser = False AndAlso DateTime.Compare(Date.Now, expirationDate) > 0 Then
                    Return ERRORCODE_TRIAL_EXPIRED
                End If

                ' Randomises the trial-comment interval before the first file is written. Each
                ' split calls this again.
                AdjustDisclaimerFrequency()

                ParseArguments(args)

                ' AndAlso binds tighter than OrElse. A lone k argument returns here, and so does
                ' any run whose first argument starts with "/K". Either way ErrorCode carries the
                ' registration outcome and no split runs.
                If args.Length = 1 AndAlso args(0).Substring(0, 1).ToUpper() = "K" OrElse args(0).Substring(0, 2).ToUpper() = "/K" Then
                    Return ErrorCode
                End If

                ' Any nonzero code from parsing, including the reporting codes 50, 51 and 1000,
                ' skips the split and is returned unchanged.
                If ErrorCode = 0 Then

                    '##############Load the insert text if specified
                    If insertFileName <> String.Empty AndAlso nsSearchStringIn <> String.Empty Then
                        ' With both /i and /l, the include file is first generated from the input.
                        ' ReadInsertFile on the next lines must come after this so it loads the
                        ' freshly written file.
                        CreateIncludeFile()
                        If ErrorCode <> 0 Then Return ErrorCode
                    End If
                    If insertFileName <> String.Empty Then
                        ' ReadInsertFile returns an empty string when the file does not exist, and
                        ' then no include text is written.
                        insertText = ReadInsertFile()
                    End If

                    'set the baseName variable used in the split functions if the output file has a period. This allows files of the pattern
                    'xxx.00n.xxx to be split properly.
                    baseName = New System.IO.FileInfo(outputFile).Name
                    ' For /o=c:\temp\output.xml, baseName is "output.xml" and baseExt is ".xml",
                    ' so baseName becomes "output". For out.00n.xml only the final ".xml" counts
                    ' as the extension, leaving "out.00n".
                    Dim baseExt As String = New System.IO.FileInfo(outputFile).Extension
                    If Not String.IsNullOrEmpty(baseExt) Then
                        baseName = baseName.Replace(baseExt, "")
                    End If

                    If encodingWasPassed = False Then
                        ' Without /c, the output encoding follows the input. This runs after
                        ' CreateIncludeFile, so the include file is written with the earlier
                        ' encoding value.
                        SetEncodingFromFile(xmlFileName)
                    End If

                    'split utility starts here with one of several methods for splitting the input xml.
                    Select Case _splitMethod

                        Case 1
                            SplitByFrequency()

                        Case 2
                            SplitByElementName()

                        Case 3
                            SplitByAttributeValue()

                        Case 4
                            SplitByNamespace()

                        Case 5
                            SplitByNodeType()

                        Case Else
                            ' Any other value gives 3. ParseArguments has already rejected 0, so
                            ' this covers values such as 6 or -1.
                            ErrorCode = 3
                    End Select

                    ' Increment transactionCount
                    If (licensedUser = False AndAlso ErrorCode = 0) Then
                        ' Only a successful unlicensed run adds one to the stored count.
                        ' IsTrialExpired compares that count with transactionMaximum on later
                        ' runs.
                        SaveTrialRunCount(GetTrialRunCount() + 1)
                    End If

                End If 'end of splitEngineCode

            Catch ioExc As System.IO.IOException
                ' Any IOException, such as a locked output file or an unreadable input, ends the
                ' run with 10.
                ErrorCode = 10
            Catch xmlExc As XmlException
                ' Closing the reader here releases the input file after a parse error. The output
                ' written so far stays on disk.
                If xmlr IsNot Nothing Then
                    If xmlr.ReadState <> ReadState.Closed Then
                        xmlr.Close()
                    End If
                End If
                ErrorCode = 2
            Catch indexExc As IndexOutOfRangeException
                ErrorCode = 11
                ' An index, argument or null-reference failure gives 11 and writes the diagnostic
                ' file. WriteDebugInfo closes the current output file first.
                WriteDebugInfo()
            Catch argExc As ArgumentException
                ErrorCode = 11
                WriteDebugInfo()
            Catch nullExc As NullReferenceException
                ErrorCode = 11
                WriteDebugInfo()
            Catch secExc As System.Security.SecurityException
                ' Security, access and cryptographic failures, for example from the registry or
                ' the Codec, all map to 14.
                ErrorCode = 14
            Catch authExc As UnauthorizedAccessException
                ErrorCode = 14
            Catch cryptExc As System.Security.Cryptography.CryptographicException
                ErrorCode = 14
            Finally
                ' Runs on every path, including after an exception in the middle of a file, so the
                ' registry handle is released and the partly written output file is flushed and
                ' closed.
                If regKey IsNot Nothing Then
                    regKey.Close()
                End If
                If outputWriter IsNot Nothing Then
                    outputWriter.Close()
                End If
            End Try

            Return ErrorCode

        End Function

        ''' <summary>
        ''' Set and validate command line parameters
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        Private Sub ParseArguments(ByVal args() As String)

            'This case statement must match the release date

            expirationDate = New DateTime(2013, 4, 30)

            ' An empty array gives 1, the same code as a missing input file.
            If args.Length = 0 Then
                ErrorCode = 1
                Exit Sub
            End If

            Dim arg As String = String.Empty
            Dim argValue As String = String.Empty

            ' Each argument is one letter, an optional leading slash, "=" and a value. The letter
            ' is upper-cased, so "x=" and "/X=" mean the same. A repeated letter overwrites the
            ' earlier value, except that P reads its file at once and K ends the loop.
            For Each argString As String In args

                ' Examples: "/s=1" gives S with "1", and "s=1" gives S with "1". "s=" gives S with
                ' an empty value. "/s=" has only three characters, so it falls to the Else branch
                ' and gives 19.
                If argString.StartsWith("/") AndAlso argString.Length >= 4 Then
                    If argString.Substring(2, 1) <> "=" Then
                        ErrorCode = ERRORCODE_ARG_REQUIRES_EQUALSIGN
                        Exit Sub
                    End If
                    arg = argString.Substring(1, 1).ToUpper()
                    argValue = argString.Substring(3)
                ElseIf argString.StartsWith("/") = False AndAlso argString.Length >= 2 Then
                    If argString.Substring(1, 1) <> "=" Then
                        ErrorCode = ERRORCODE_ARG_REQUIRES_EQUALSIGN
                        Exit Sub
                    End If
                    arg = argString.Substring(0, 1).ToUpper()
                    argValue = argString.Substring(2)
                Else
                    ErrorCode = ERRORCODE_ARG_REQUIRES_EQUALSIGN
                    Exit Sub
                End If

                Select Case arg

                    Case "X"

                        ' Existence is checked at parse time, so every /x value must name an
                        ' existing file, including one that a later /x overwrites.
                        If (System.IO.File.Exists(argValue) = False) Then
                            ErrorCode = 1
                            Exit Sub
                        End If
                        xmlFileName = argValue

                    Case "S"

                        ' On failure TryParse sets _splitMethod to 0, so "/s=abc" does not stop
                        ' the loop here but later fails validation with 3.
                        If Integer.TryParse(argValue, _splitMethod) = False Then
                            Continue For
                        End If

                    Case "F"

                        ' Non-numeric text gives 4. A parsed 0 passes here and is rejected later
                        ' for methods 1 and 2.
                        If Integer.TryParse(argValue, _frequency) = False Then
                            ErrorCode = 4
                            Exit Sub
                        End If

                    Case "D"

                        ' Non-numeric text gives 5. A parsed 0 passes here and is rejected later
                        ' by the checks for methods 1, 2 and 3.
                        If Integer.TryParse(argValue, _depth) = False Then
                            ErrorCode = 5
                            Exit Sub
                        End If

                    Case "E"

                        _depthElement = argValue

                    Case "A"

                        attributeName = argValue
                        If String.IsNullOrEmpty(attributeName) Then Continue For
                        ' The name is wrapped as an empty child of a dummy parent and parsed. For
                        ' example, "id" gives "<ax49g1><id/></ax49g1>", which parses, while "1id"
                        ' fails and gives 6.
                        Dim testString As String = "<ax49g1><" + attributeName + "/></ax49g1>"
                        If IsValidXmlFragment(testString, True) = False Then
                            ErrorCode = 6
                            Exit Sub
                        End If

                    Case "O"

                        outputFile = argValue
                        baseOutputFile = argValue

                    Case "H"
                        ' Any value other than "false", in any case, turns the header option on,
                        ' including "0" or "no". headerElement only carries the flag until a split
                        ' method starts.
                        If argValue.ToLower() <> "false" Then headerElement = "true"

                    Case "R"

                        rootElement = argValue
                        If String.IsNullOrEmpty(rootElement) Then Continue For
                        ' Same check as /a. A value may include attributes, such as `data id='7'`,
                        ' because the whole text is parsed as the inside of one start tag.
                        Dim testString As String = "<ax49g1><" + rootElement + "/></ax49g1>"
                        If IsValidXmlFragment(testString, True) = False Then
                            ErrorCode = 9
                            Exit Sub
                        End If
                        If String.IsNullOrEmpty(rootElement) = False Then
                            If rootElement.Contains(" ") Then
                                ' For a /r value of `data id='7'`, insertElement becomes "data".
                                ' The files then end with "</data>", while WriteFilePreamble opens
                                ' them with the full `<data id='7'>`.
                                insertElement = rootElement.Substring(0, rootElement.IndexOf(" "))
                            Else
                                insertElement = rootElement
                            End If
                        End If

                    Case "C"
                        ' "1" or any unlisted value keeps the current encoding, which is UTF-8
                        ' unless changed. encodingWasPassed is still set, so the input's encoding
                        ' is ignored.
                        If argValue = "2" Then
                            ' This is little-endian UTF-16 and 435 is big-endian. CreateWriter
                            ' builds its own instance so that the BOM follows /b instead of these
                            ' constructor arguments.
                            encoding = New UnicodeEncoding(False, False)
                        ElseIf argValue = "3" Then
                            encoding = System.Text.Encoding.GetEncoding("iso-8859-1")
                        ElseIf argValue = "4" Then
                            encoding = New UnicodeEncoding(True, False)
                        End If
                        encodingWasPassed = True

                    Case "B"
                        ' Only "2" turns the BOM on. "1", which the help lists, leaves the default
                        ' of no BOM.
                        If argValue = "2" Then
                            writeBOM = True
                        End If

                    Case "T"
                        ' When set, the split loops skip every node until one whose Name equals
                        ' this value, then clear it so the check never runs again.
                        thresholdElement = argValue

                    Case "I"
                        insertFileName = argValue

                    Case "P"
                        appendFileName = argValue
                        ' The append file is read at once, so its text is fixed before any split.
                        ' A missing file gives 18.
                        If System.IO.File.Exists(appendFileName) = False Then
                            ErrorCode = 18
                            Exit Sub
                        Else
                            appendText = ReadAppendFile()
                        End If

                    ' Registration runs inside parsing and every path of this branch leaves the
                    ' Sub, so arguments after the code are ignored. The steps are: refresh the
                    ' current state, refuse an install that is already licensed and updated (22),
                    ' check the code, probe write access to the registry, register online unless
                    ' isUpToDate, then store the code and the renewal record.
                    Case "K"

                        'Trial/Registration logic
                        CheckRegistration()

                        If ErrorCode > 0 Then
                            If ErrorCode = ERRORCODE_TRIAL_EXPIRED Then
                                ' An expired trial is allowed to register, so code 17 from
                                ' CheckRegistration is cleared rather than ending the branch.
                                ErrorCode = 0
                            End If
                        End If

                        If licensedUser AndAlso ReadUpdateVersion() = Assembly.GetExecutingAssembly().GetName().Version.ToString().Replace(".", "") Then
                            isUpdate = True
                        End If
                        If licensedUser AndAlso isUpdate Then
                            ErrorCode = ERRORCODE_ALREADY_REGISTERED
                            Exit Sub
                        ElseIf ErrorCode > 0 AndAlso ErrorCode <> ERRORCODE_TRIAL_EXPIRED Then
                            Exit Sub
                        End If

                        ' IsValidLicenseKey also sets isUpToDate or isTrial, which decide below
                        ' whether RegisterOnline is called and which page it uses.
                        If IsValidLicenseKey(argValue) Then
                            Dim softwareKey As RegistryKey = Nothing
                            Dim splitKey As RegistryKey = Nothing
                            Dim garnolorKey As RegistryKey = Nothing

                            Try
                                ' CreateSubKey opens an existing key or creates it. If OpenSubKey
                                ' returns Nothing, or writing under LocalMachine is denied without
                                ' elevation, the Catch turns that into 23.
                                softwareKey = Registry.LocalMachine.OpenSubKey("SOFTWARE", True)
                                garnolorKey = softwareKey.CreateSubKey("Garnolor")
                                splitKey = garnolorKey.CreateSubKey("Xmlsplit")
                                ' Writes a placeholder value, waits 200 ms, then reads it back.
                                ' The code is only saved when a value written under LocalMachine
                                ' can be read again.
                                splitKey.SetValue("Key", "licensekey")
                                System.Threading.Thread.Sleep(200)

                                If splitKey Is Nothing OrElse splitKey.GetValue("Key").ToString() <> "licensekey" Then
                                    ErrorCode = ERRORCODE_REGISTRY_NOT_ACCESSIBLE
                                    Exit Sub
                                End If

                                If softwareKey IsNot Nothing Then
                                    softwareKey.Close()
                                End If

                            Catch exc As Exception
                                ErrorCode = ERRORCODE_REGISTRY_NOT_ACCESSIBLE
                                Exit Sub
                            End Try

                            'If registration is valid, update installation
                            If isUpToDate OrElse RegisterOnline(argValue) Then

                                ' SaveLicenseKey sets 25 when its final subkey is missing.
                                ' licensedUser becomes True only when no error is pending
                                ' afterwards.
                                SaveLicenseKey(argValue)

                                If ErrorCode = 0 Then
                                    licensedUser = True
                                End If

                                ' SaveRenewal runs whether or not the save succeeded. It does
                                ' nothing when its data file is absent.
                                SaveRenewal()
                            End If
                            Exit Sub
                        Else
                            ErrorCode = ERRORCODE_INVALID_REGISTRATION_CODE
                            Exit Sub
                        End If

                    Case "G"

                        searchString = argValue

                    Case "L"

                        nsSearchStringIn = argValue

                    Case "M"

                        nsSearchStringOut = argValue

                    Case "U"

                        namespacePrefix = argValue

                    Case "V"

                        namespaceAttribute = argValue

                    Case "N"

                        'We'll allow COMMENT, PROCESSINGINSTRUCTION or CDATA in argument string of split method 5
                        argValue = argValue.ToUpper()

                        ' For example, "comment,cdata" becomes "COMMENT,CDATA" and both entries
                        ' pass, while "element" gives 20. Empty entries are dropped, so
                        ' "comment,," is accepted.
                        Dim typeStrings As String() = argValue.Split(",".ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
                        For Each typeString As String In typeStrings
                            If (typeString <> "COMMENT" AndAlso typeString <> "CDATA" AndAlso typeString <> "PROCESSINGINSTRUCTION") Then
                                ErrorCode = ERRORCODE_INVALID_NODE_TYPE
                                Exit Sub
                            End If
                        Next
                        nodeTypes = argValue

                    Case "W"
                        ' Non-numeric text makes TryParse set includeDoctype to 0, which writes no
                        ' DOCTYPE anywhere.
                        If Integer.TryParse(argValue, includeDoctype) = False Then
                            Continue For
                        End If

                    Case "Y"
                        ' Sets ErrorCode to 100000000 \ 100000 = 1000. Because that is 100 or
                        ' more, parsing stops after the loop and Execute returns 1000 without
                        ' splitting.
                        ErrorCode = licFileSizeLimit \ 100000

                    Case "Z"

                        ' Reports the licence state as an exit code: 50 when licensed and not
                        ' registered, 51 otherwise. The checks below are then skipped.
                        If (licensedUser And isRegistered = False) Then
                            ErrorCode = 50
                        Else
                            ErrorCode = 51
                        End If

                End Select
            Next


            'return at this point if argument processing returned an error
            If ErrorCode = 50 OrElse ErrorCode = 51 OrElse ErrorCode >= 100 Then
                Exit Sub
            End If


            If xmlFileName = String.Empty Then
                ErrorCode = 1
                Exit Sub
            End If

            If outputFile = String.Empty Then
                ErrorCode = 8
                Exit Sub
            End If

            ' A missing include file is allowed only with /l, because CreateIncludeFile will then
            ' generate it from the input.
            If String.IsNullOrEmpty(insertFileName) = False AndAlso System.IO.File.Exists(insertFileName) = False AndAlso String.IsNullOrEmpty(nsSearchStringIn) Then
                ErrorCode = 12
                Exit Sub
            End If

            ' Only unlicensed runs are limited by size. For example, a 150,000,000-byte input
            ' gives 16.
            If licensedUser = False Then
                If System.IO.File.Exists(xmlFileName) = False Then
                    ErrorCode = 1
                    Exit Sub
                End If
                Dim fi As New System.IO.FileInfo(xmlFileName)
                If fi.Length > licFileSizeLimit Then
                    ErrorCode = ERRORCODE_INPUT_XML_FILE_TOO_LARGE
                    Exit Sub
                End If
            End If

            Select Case _splitMethod

                Case 0
                    ErrorCode = 3
                    Exit Sub

                Case 1
                    ' Zero is rejected because SplitByFrequency computes elementCount Mod
                    ' _frequency. A frequency error does not reach Exit Sub, but Execute still
                    ' sees the nonzero code and does not split.
                    If _frequency = 0 Then
                        ErrorCode = 4
                    ElseIf _depth = 0 Then
                        ErrorCode = 5
                        Exit Sub
                    End If

                Case 2
                    ' Method 2 never reads _frequency, but it is checked the same way as method 1,
                    ' so /f=0 also stops method 2.
                    If _frequency = 0 Then
                        ErrorCode = 4
                    ElseIf _depth = 0 Then
                        ErrorCode = 5
                        Exit Sub
                    End If

                Case 3
                    ' Method 3 needs a nonzero depth and an attribute name. A depth error sets 5
                    ' and falls through to the end of the Sub, and Execute then skips the split.
                    If _depth = 0 Then
                        ErrorCode = 5
                    ElseIf attributeName = String.Empty Then
                        ErrorCode = 7
                        Exit Sub
                    End If

                Case 5
                    If nodeTypes = String.Empty Then
                        ErrorCode = ERRORCODE_INVALID_NODE_TYPE
                        Exit Sub
                    End If

                ' Method 4 has no extra checks, so the defaults of depth 1 and any element name
                ' apply.
                Case 4

            End Select

        End Sub

        ''' <summary>
        ''' Split the input xml when depth reaches the _frequency'th element.
        ''' </summary>
        ''' <remarks>split methods: 1</remarks>
        Private Sub SplitByFrequency()
            ' The expiry check runs again here, so an unlicensed run cannot split past
            ' expirationDate even if Execute's earlier check was bypassed.
            If licensedUser = False Then
                expirationDate = New DateTime(2013, 4, 30)
                If (DateTime.Compare(Date.Now, expirationDate) > 0) Then
                    ErrorCode = ERRORCODE_TRIAL_EXPIRED
                    Exit Sub
                End If
            End If

            ' headerElement holds only the /h flag at this point. It is moved into passHeader and
            ' cleared, so ProcessSubtree can fill it with the captured header markup.
            If headerElement <> String.Empty Then
                passHeader = True
                headerElement = String.Empty
            End If

            fragmentCount = 1
            elementCount = 0
            nodeCount = 0

            outputFileSequence = 1
            ' For outputFile c:\temp\output.xml, a 1 is inserted before the last dot, giving
            ' c:\temp\output1.xml. A name without a dot, such as c:\temp\output, becomes
            ' baseOutputFile & "1", giving c:\temp\output1.
            If outputFile.IndexOf(".") > 0 Then
                outputFile = outputFile.Insert(outputFile.LastIndexOf("."), outputFileSequence.ToString())
            Else
                outputFile = baseOutputFile & outputFileSequence.ToString()
            End If

            ' The first file gets the preamble and one trial comment but no header replay, because
            ' the header is captured from this same pass later.
            CreateWriter(outputFile)

            WriteFilePreamble()

            WriteTrialMsg(outputWriter)

            ' With Namespaces off, names such as a:b are read as plain names and need no
            ' declarations. XmlResolver Nothing stops external DTDs and entities from being
            ' fetched, and ProhibitDtd False lets a DOCTYPE be read without an error.
            xmlr = New XmlTextReader(xmlFileName, New NoOpNameTable())
            xmlr.ProhibitDtd = False
            xmlr.XmlResolver = Nothing
            xmlr.Namespaces = False

            ' Each Read moves one node. ReadSubtree calls consume a whole element, and closing the
            ' subtree reader leaves xmlr on that element's end tag (or on the element itself if it
            ' is empty), so the next Read continues after it.
            Do Until xmlr.EOF

                xmlr.Read()

                ' With /h, the first depth-1 element is copied into the first file and captured
                ' for replay. It is not counted towards the frequency. This check comes before the
                ' threshold test, so the header is taken even if /t names a later element.
                If passHeader AndAlso xmlr.NodeType = XmlNodeType.Element AndAlso xmlr.Depth = 1 Then
                    ProcessSubtree(outputWriter, xmlr.ReadSubtree())
                    passHeader = False
                    Continue Do
                End If

                'If a threshold element was specified start writing to the file only when it is reached
                If thresholdElement <> String.Empty Then
                    ' Every node, including text and end tags, is skipped until one whose Name
                    ' equals /t. That node then continues through the tests below.
                    If xmlr.Name <> thresholdElement Then
                        Continue Do
                    Else
                        thresholdElement = String.Empty
                    End If
                End If

                ' A split candidate is an element at _depth whose name equals /e when /e is given.
                If xmlr.NodeType = XmlNodeType.Element AndAlso xmlr.Depth = _depth AndAlso (String.IsNullOrEmpty(_depthElement) OrElse (String.IsNullOrEmpty(_depthElement) = False AndAlso xmlr.Name = _depthElement)) Then

                    ' Splits happen before the element is written. With /f=1000, elements 1 to
                    ' 1000 go to file 1; at the 1001st, elementCount is 1000 and 1000 Mod 1000 =
                    ' 0, so file 2 is opened first.
                    If elementCount > 0 AndAlso elementCount Mod _frequency = 0 Then
                        If String.IsNullOrEmpty(insertElement) = False Then
                            ' Closes the wrapper that WriteFilePreamble opened with the /r
                            ' element, before the append text and the trial comment end the file.
                            outputWriter.Write("</" & insertElement & ">")
                        End If

                        If String.IsNullOrEmpty(appendText) = False Then
                            outputWriter.Write(appendText)
                        End If

                        WriteTrialMsg(outputWriter)
                        outputWriter.Flush()
                        outputWriter.Close()

                        AdjustDisclaimerFrequency()

                        fragmentCount += 1

                        ' Strips the old number first. With baseName "output", c:\temp\output1.xml
                        ' becomes c:\temp\output.xml, and the next number then gives
                        ' c:\temp\output2.xml. Names without a dot are rebuilt from baseOutputFile
                        ' instead.
                        outputFile = outputFile.Replace(baseName + outputFileSequence.ToString() + ".", baseName + ".")

                        outputFileSequence += 1

                        If outputFile.IndexOf(".") > 0 Then
                            outputFile = outputFile.Insert(outputFile.LastIndexOf("."), outputFileSequence.ToString())
                        Else
                            outputFile = baseOutputFile & outputFileSequence.ToString()
                        End If

                        CreateWriter(outputFile)

                        WriteFilePreamble()

                        ' Files after the first replay the captured header right after the
                        ' preamble, ahead of the trial comment.
                        WriteHeader()

                        WriteTrialMsg(outputWriter)

                    End If

                    'write the whole element to outputWriter
                    ProcessSubtree(outputWriter, xmlr.ReadSubtree())
                    elementCount += 1

                ElseIf xmlr.NodeType = XmlNodeType.Element AndAlso xmlr.Depth = 1 AndAlso _depth = 1 Then
                    ProcessSubtree(outputWriter, xmlr.ReadSubtree())
                    elementCount += 1

                ElseIf xmlr.NodeType <> XmlNodeType.Element AndAlso xmlr.Depth = 1 OrElse xmlr.Depth = 0 AndAlso xmlr.NodeType <> XmlNodeType.Element AndAlso xmlr.NodeType <> XmlNodeType.EndElement AndAlso xmlr.NodeType <> XmlNodeType.XmlDeclaration Then
                    writeNode(xmlr.NodeType, xmlr.Value)

                End If
                ' Counts every non-whitespace node this loop sees. ProcessSubtree adds to the same
                ' counter, and their sum decides where trial comments fall.
                If xmlr.NodeType <> XmlNodeType.Whitespace Then nodeCount += 1
            Loop

            ' After the last node, the open file gets the same closing sequence as at a split: the
            ' root end tag, the append text and a trial comment.
            xmlr.Close()


            If String.IsNullOrEmpty(insertElement) = False Then
                outputWriter.Write("</" & insertElement & ">")
            End If
            If String.IsNullOrEmpty(appendText) = False Then
                outputWriter.Write(appendText)
            End If

            WriteTrialMsg(outputWriter)

            outputWriter.Flush()
            outputWriter.Close()

        End Sub

        ''' <summary>
        ''' Split the input xml when _depth'th element tagname changes.
        ''' </summary>
        ''' <remarks>split methods: 2</remarks>
        Private Sub SplitByElementName()
            If licensedUser = False Then
                expirationDate = New DateTime(2013, 4, 30)
                If (DateTime.Compare(Date.Now, expirationDate) > 0) Then
                    ErrorCode = ERRORCODE_TRIAL_EXPIRED
                    Exit Sub
                End If
            End If

            If headerElement <> String.Empty Then
                passHeader = True
                headerElement = String.Empty
            End If

            Dim localName As String = String.Empty
            nodeCount = 0
            ' Unlike method 1, fragmentCount starts at 0 here and counts only the files after the
            ' first.
            fragmentCount = 0
            outputFileSequence = 1
            If outputFile.IndexOf(".") > 0 Then
                outputFile = outputFile.Insert(outputFile.LastIndexOf("."), outputFileSequence.ToString())
            Else
                outputFile = baseOutputFile & outputFileSequence.ToString()
            End If

            CreateWriter(outputFile)

            ' Unlike method 1, the first file gets no trial comment at its start.
            WriteFilePreamble()

            ' This reader has no custom name table. Namespaces are switched off below, so
            ' LocalName equals the full prefixed name.
            xmlr = New XmlTextReader(xmlFileName)
            xmlr.ProhibitDtd = False
            xmlr.XmlResolver = Nothing
            xmlr.Namespaces = False

            Do Until xmlr.EOF

                xmlr.Read()

                If passHeader AndAlso xmlr.NodeType = XmlNodeType.Element AndAlso xmlr.Depth = 1 Then
                    ProcessSubtree(outputWriter, xmlr.ReadSubtree())
                    passHeader = False
                    Continue Do
                End If

                'If a threshold element was specified start writing to the file only when it is reached
                If thresholdElement <> String.Empty Then
                    If xmlr.Name <> thresholdElement Then
                        Continue Do
                    Else
                        thresholdElement = String.Empty
                    End If
                End If

                If xmlr.NodeType = XmlNodeType.Element AndAlso xmlr.Depth = _depth Then

                    ' localName remembers the name of the previous element at _depth. A split
                    ' happens at each change of name, not once per distinct name: for children a,
                    ' a, b, a the files hold a,a, then b, then a.
                    If xmlr.LocalName = localName Then
                        ProcessSubtree(outputWriter, xmlr.ReadSubtree())
                    Else  'if localName <> xmlr.localName close outputWriter, create new outputWriter, increment the sequence and write
                        ' The first candidate only sets localName, so no empty file is closed
                        ' before it.
                        If localName <> String.Empty Then

                            If String.IsNullOrEmpty(insertElement) = False Then
                                outputWriter.Write("</" & insertElement & ">")
                            End If

                            If String.IsNullOrEmpty(appendText) = False Then
                                outputWriter.Write(appendText)
                            End If

                            WriteTrialMsg(outputWriter)
                            outputWriter.Flush()
                            outputWriter.Close()

                            AdjustDisclaimerFrequency()
                            fragmentCount += 1
                            outputFile = outputFile.Replace(baseName + outputFileSequence.ToString() + ".", baseName + ".")

                            outputFileSequence += 1
                            If outputFile.IndexOf(".") > 0 Then
                                outputFile = outputFile.Insert(outputFile.LastIndexOf("."), outputFileSequence.ToString())
                            Else
                                outputFile = baseOutputFile & outputFileSequence.ToString()
                            End If
                            CreateWriter(outputFile)
                            WriteFilePreamble()
                            WriteHeader()
                            WriteTrialMsg(outputWriter)
                        End If
                        ' localName is updated before the element is written, so the next
                        ' candidate is compared against this element's name.
                        localName = xmlr.LocalName
                        ProcessSubtree(outputWriter, xmlr.ReadSubtree())
                    End If

                ElseIf xmlr.NodeType = XmlNodeType.Element AndAlso xmlr.Depth = 1 AndAlso _depth = 1 Then
                    ProcessSubtree(outputWriter, xmlr.ReadSubtree())
                    elementCount += 1

                ElseIf xmlr.NodeType <> XmlNodeType.Element AndAlso xmlr.Depth = 1 OrElse xmlr.Depth = 0 AndAlso xmlr.NodeType <> XmlNodeType.Element AndAlso xmlr.NodeType <> XmlNodeType.EndElement AndAlso xmlr.NodeType <> XmlNodeType.XmlDeclaration Then
                    writeNode(xmlr.NodeType, xmlr.Value)

                End If

                If xmlr.NodeType <> XmlNodeType.Whitespace Then nodeCount += 1
            Loop

            xmlr.Close()


            If String.IsNullOrEmpty(insertElement) = False Then
                outputWriter.Write("</" & insertElement & ">")
            End If
            If String.IsNullOrEmpty(appendText) = False Then
                outputWriter.Write(appendText)
            End If
            WriteTrialMsg(outputWriter)
            ' Close flushes the writer before releasing the last file.
            outputWriter.Close()

        End Sub

        ''' <summary>
        ''' Split the input xml when the value of the _depth'th element's attribute changes.
        ''' </summary>
        ''' <remarks>split methods: 3</remarks>
        Private Sub SplitByAttributeValue()
            If licensedUser = False Then
                expirationDate = New DateTime(2013, 4, 30)
                If (DateTime.Compare(Date.Now, expirationDate) > 0) Then
                    ErrorCode = ERRORCODE_TRIAL_EXPIRED
                    Exit Sub
                End If
            End If
            If headerElement <> String.Empty Then
                passHeader = True
                headerElement = String.Empty
            End If

            nodeCount = 0
            ' Holds the last non-empty attribute value seen. Elements without the attribute
            ' neither split nor reset it.
            Dim previousString As String = String.Empty
            outputFileSequence = 1
            fragmentCount = 1

            If outputFile.IndexOf(".") > 0 Then
                outputFile = outputFile.Insert(outputFile.LastIndexOf("."), outputFileSequence.ToString())
            Else
                outputFile = baseOutputFile & outputFileSequence.ToString()
            End If
            CreateWriter(outputFile)
            WriteFilePreamble()

            WriteTrialMsg(outputWriter)

            xmlr = New XmlTextReader(xmlFileName)
            xmlr.ProhibitDtd = False
            xmlr.XmlResolver = Nothing
            xmlr.Namespaces = False

            Do Until xmlr.EOF

                xmlr.Read()

                If passHeader AndAlso xmlr.NodeType = XmlNodeType.Element AndAlso xmlr.Depth = 1 Then
                    ProcessSubtree(outputWriter, xmlr.ReadSubtree())
                    passHeader = False
                    Continue Do
                End If

                'If a threshold element was specified start writing to the file only when it is reached
                If thresholdElement <> String.Empty Then
                    If xmlr.Name <> thresholdElement Then
                        Continue Do
                    Else
                        thresholdElement = String.Empty
                    End If
                End If

                If xmlr.NodeType = XmlNodeType.Element AndAlso xmlr.Depth = _depth Then

                    Dim attributeValue As String = xmlr.GetAttribute(attributeName)

                    ' A split happens when a candidate has a non-empty value that differs from the
                    ' previous non-empty value. For values A, A, (missing), B, A the files hold
                    ' A,A,(missing), then B, then A.
                    If Not String.IsNullOrEmpty(attributeValue) AndAlso attributeValue <> previousString AndAlso previousString <> String.Empty Then

                        If outputFileSequence >= 0 Then

                            If String.IsNullOrEmpty(insertElement) = False Then
                                outputWriter.Write("</" & insertElement & ">")
                            End If
                            If String.IsNullOrEmpty(appendText) = False Then
                                outputWriter.Write(appendText)
                            End If

                            WriteTrialMsg(outputWriter)
                            outputWriter.Flush()
                            outputWriter.Close()
                            AdjustDisclaimerFrequency()

                        End If


                        fragmentCount += 1
                        outputFile = outputFile.Replace(baseName + outputFileSequence.ToString() + ".", baseName + ".")

                        outputFileSequence += 1

                        If outputFile.IndexOf(".") > 0 Then
                            outputFile = outputFile.Insert(outputFile.LastIndexOf("."), outputFileSequence.ToString())
                        Else
                            outputFile = baseOutputFile & outputFileSequence.ToString()
                        End If

                        CreateWriter(outputFile)

                        WriteFilePreamble()

                        WriteHeader()

                        WriteTrialMsg(outputWriter)

                        ' nodeCount is raised once per split on top of the per-node count at the
                        ' end of the loop, which moves the later trial-comment positions.
                        nodeCount += 1
                    End If
                    ProcessSubtree(outputWriter, xmlr.ReadSubtree())
                    ' previousString is updated after the element is written, and only with a
                    ' non-empty value.
                    If String.IsNullOrEmpty(attributeValue) = False Then
                        previousString = attributeValue
                    End If
                ElseIf xmlr.NodeType = XmlNodeType.Element AndAlso xmlr.Depth = 1 AndAlso _depth = 1 Then
                    ProcessSubtree(outputWriter, xmlr.ReadSubtree())
                    elementCount += 1

                ElseIf xmlr.NodeType <> XmlNodeType.Element AndAlso xmlr.Depth = 1 OrElse xmlr.Depth = 0 AndAlso xmlr.NodeType <> XmlNodeType.Element AndAlso xmlr.NodeType <> XmlNodeType.EndElement AndAlso xmlr.NodeType <> XmlNodeType.XmlDeclaration Then
                    writeNode(xmlr.NodeType, xmlr.Value)

                End If
                If xmlr.NodeType <> XmlNodeType.Whitespace Then nodeCount += 1
            Loop

            xmlr.Close()

            If String.IsNullOrEmpty(insertElement) = False Then
                outputWriter.Write("</" & insertElement & ">")
            End If
            If String.IsNullOrEmpty(appendText) = False Then
                outputWriter.Write(appendText)
            End If
            WriteTrialMsg(outputWriter)
            outputWriter.Close()

        End Sub

        ''' <summary>
        ''' Split the input xml when the namespace in scope changes.
        ''' </summary>
        ''' <remarks>split methods: 4</remarks>
        Private Sub SplitByNamespace()
            If headerElement <> String.Empty Then
                passHeader = True
                headerElement = String.Empty
            End If

            Dim namespaceString As String = String.Empty

            fragmentCount = 1
            elementCount = 0
            outputFileSequence = 1
            If outputFile.IndexOf(".") > 0 Then
                outputFile = outputFile.Insert(outputFile.LastIndexOf("."), outputFileSequence.ToString())
            Else
                outputFile = baseOutputFile & outputFileSequence.ToString()
            End If

            CreateWriter(outputFile)
            WriteFilePreamble()

            ' Namespaces stay at their default of on for this reader, unlike the other methods,
            ' because NamespaceURI must be filled in for the comparisons below.
            xmlr = New XmlTextReader(xmlFileName)
            xmlr.ProhibitDtd = False
            xmlr.XmlResolver = Nothing

            Do Until xmlr.EOF

                xmlr.Read()

                If passHeader AndAlso xmlr.NodeType = XmlNodeType.Element AndAlso xmlr.Depth = 1 Then
                    ProcessSubtree(outputWriter, xmlr.ReadSubtree())
                    passHeader = False
                    Continue Do
                End If

                'If a threshold element was specified start writing to the file only when it is reached
                If thresholdElement <> String.Empty Then
                    If xmlr.Name <> thresholdElement Then
                        Continue Do
                    Else
                        thresholdElement = String.Empty
                    End If
                End If

                If xmlr.NodeType = XmlNodeType.Element Then

                    ' The root element's namespace sets the baseline, so children in the root's
                    ' namespace do not cause a split.
                    If xmlr.Depth = 0 AndAlso String.IsNullOrEmpty(xmlr.NamespaceURI) = False Then
                        namespaceString = xmlr.NamespaceURI

                    ElseIf String.IsNullOrEmpty(xmlr.NamespaceURI) = False AndAlso xmlr.NamespaceURI <> namespaceString AndAlso xmlr.Depth = _depth AndAlso (String.IsNullOrEmpty(_depthElement) OrElse xmlr.Name = _depthElement) Then
                        namespaceString = xmlr.NamespaceURI

                        'output the end element tag and increment outputFileSequence, increment fragment Count and create the new output file
                        If String.IsNullOrEmpty(insertElement) = False Then
                            outputWriter.Write("</" & insertElement & ">")
                        End If
                        If String.IsNullOrEmpty(appendText) = False Then
                            outputWriter.Write(appendText)
                        End If
                        outputWriter.Flush()
                        outputWriter.Close()

                        fragmentCount += 1
                        outputFile = outputFile.Replace(baseName + outputFileSequence.ToString() + ".", baseName + ".")

                        outputFileSequence += 1
                        If outputFile.IndexOf(".") > 0 Then
                            outputFile = outputFile.Insert(outputFile.LastIndexOf("."), outputFileSequence.ToString())
                        Else
                            outputFile = baseOutputFile & outputFileSequence.ToString()
                        End If
                        CreateWriter(outputFile)

                        WriteFilePreamble()

                        WriteHeader()

                        WriteTrialMsg(outputWriter)

                    End If

                    ' Elements at or below _depth are written whole. Shallower elements are passed
                    ' over, and their children are reached by the following Reads.
                    If xmlr.Depth > 0 AndAlso xmlr.Depth >= _depth Then

                        ProcessSubtree(outputWriter, xmlr.ReadSubtree())
                        elementCount += 1
                    End If
                    ' If no baseline is set yet, the first namespaced element that did not cause a
                    ' split provides it.
                    If namespaceString = String.Empty AndAlso String.IsNullOrEmpty(xmlr.NamespaceURI) = False Then
                        namespaceString = xmlr.NamespaceURI
                    End If

                ElseIf xmlr.NodeType = XmlNodeType.Element AndAlso xmlr.Depth = 1 AndAlso _depth = 1 Then
                    ProcessSubtree(outputWriter, xmlr.ReadSubtree())
                    elementCount += 1

                ElseIf xmlr.NodeType <> XmlNodeType.Element AndAlso xmlr.Depth = 1 OrElse xmlr.Depth = 0 AndAlso xmlr.NodeType <> XmlNodeType.Element AndAlso xmlr.NodeType <> XmlNodeType.EndElement AndAlso xmlr.NodeType <> XmlNodeType.XmlDeclaration Then
                    writeNode(xmlr.NodeType, xmlr.Value)

                End If
                If xmlr.NodeType <> XmlNodeType.Whitespace Then nodeCount += 1
            Loop

            xmlr.Close()

            If String.IsNullOrEmpty(insertElement) = False Then
                outputWriter.Write("</" & insertElement & ">")
                WriteTrialMsg(outputWriter)
            End If
            If String.IsNullOrEmpty(appendText) = False Then
                outputWriter.Write(appendText)
            End If
            outputWriter.Flush()
            outputWriter.Close()

        End Sub

        '''<Summary>
        ''' Split the input xml when a configurable set of node types occurs at depth 1, optionally containing text
        ''' specified by the searchString argument.
        ''' </summary>
        ''' <remarks>split method 5</remarks>
        Private Sub SplitByNodeType()
            If headerElement <> String.Empty Then
                passHeader = True
                headerElement = String.Empty
            End If

            fragmentCount = 1
            elementCount = 0
            outputFileSequence = 1

            If outputFile.IndexOf(".") > 0 Then
                outputFile = outputFile.Insert(outputFile.LastIndexOf("."), outputFileSequence.ToString())
            Else
                outputFile = baseOutputFile & outputFileSequence.ToString()
            End If

            CreateWriter(outputFile)
            WriteFilePreamble()

            ' Namespaces is set to False twice. Prefixed names are read as plain names and matched
            ' without declarations.
            xmlr = New XmlTextReader(xmlFileName, New NoOpNameTable())
            xmlr.Namespaces = False
            xmlr.ProhibitDtd = False
            xmlr.XmlResolver = Nothing
            xmlr.Namespaces = False

            Do Until xmlr.EOF

                xmlr.Read()

                If passHeader AndAlso xmlr.NodeType = XmlNodeType.Element AndAlso xmlr.Depth = 1 Then
                    ProcessSubtree(outputWriter, xmlr.ReadSubtree())
                    passHeader = False
                    Continue Do
                End If

                'If a threshold element was specified start writing to the file only when it is reached
                If thresholdElement <> String.Empty Then
                    If xmlr.Name <> thresholdElement Then
                        Continue Do
                    Else
                        thresholdElement = String.Empty
                    End If
                End If

                'if the XMLReader's NodeType is specified in the nodeTypes string and searchString is empty or found in its value,
                'create a new file and increment counters.

                If xmlr.Depth = 1 AndAlso nodeTypes.Contains(xmlr.NodeType.ToString().ToUpper()) AndAlso (String.IsNullOrEmpty(searchString) OrElse xmlr.Value.Contains(searchString)) Then

                    ' The matching node is written as the last node of the old file, not the first
                    ' of the new one.
                    writeNode(xmlr.NodeType, xmlr.Value)

                    If String.IsNullOrEmpty(insertElement) = False Then
                        outputWriter.Write("</" & insertElement & ">")
                    End If
                    If String.IsNullOrEmpty(appendText) = False Then
                        outputWriter.Write(appendText)
                    End If
                    outputWriter.Flush()
                    outputWriter.Close()

                    fragmentCount += 1
                    outputFile = outputFile.Replace(baseName + outputFileSequence.ToString() + ".", baseName + ".")

                    outputFileSequence += 1
                    If outputFile.IndexOf(".") > 0 Then
                        outputFile = outputFile.Insert(outputFile.LastIndexOf("."), outputFileSequence.ToString())
                    Else
                        outputFile = baseOutputFile & outputFileSequence.ToString()
                    End If
                    CreateWriter(outputFile)
                    WriteFilePreamble()

                    WriteHeader()

                    WriteTrialMsg(outputWriter)

                ElseIf xmlr.Depth = 1 AndAlso xmlr.NodeType = XmlNodeType.Element Then

                    If xmlr.Depth > 0 Then
                        ProcessSubtree(outputWriter, xmlr.ReadSubtree())
                    End If
                ElseIf xmlr.Depth = 1 OrElse xmlr.Depth = 0 AndAlso xmlr.NodeType <> XmlNodeType.Element AndAlso xmlr.NodeType <> XmlNodeType.EndElement Then
                    writeNode(xmlr.NodeType, xmlr.Value)
                End If

                If xmlr.NodeType <> XmlNodeType.Whitespace Then nodeCount += 1

            Loop

            xmlr.Close()

            If String.IsNullOrEmpty(insertElement) = False Then
                outputWriter.Write("</" & insertElement & ">")
                WriteTrialMsg(outputWriter)
            End If
            If String.IsNullOrEmpty(appendText) = False Then
                outputWriter.Write(appendText)
            End If
            outputWriter.Flush()
            outputWriter.Close()

        End Sub

        ''' <summary>
        ''' Write an xml fragment that is closed with incomplete elements closed
        ''' </summary>
        ''' <param name="sw"></param>
        ''' <remarks></remarks>
        Private Sub ProcessSubtree(ByVal sw As StreamWriter, ByVal reader As XmlReader)
            ' Rebuilds markup node by node from the subtree reader instead of copying raw input.
            ' Whitespace is buffered and written just before the next output, so whitespace after
            ' the last output node is dropped. Node types without a case, such as
            ' SignificantWhitespace, produce nothing.
            expirationDate = New DateTime(2013, 4, 30)
            Dim outputString As String = String.Empty
            Dim outputAttributeString As StringBuilder = New StringBuilder()
            Dim tagClose As String = String.Empty
            Dim whitespace As String = String.Empty
            ' The default quote character. Each attribute replaces it with its own QuoteChar, so
            ' single or double quotes are kept as in the input.
            Dim attributeQuote As String = "'"

            Do While reader.Read()

                If reader.NodeType = XmlNodeType.Whitespace Then
                    whitespace += reader.Value
                Else
                    'initialize variables
                    outputString = String.Empty
                    ' The buffers are reset for each node that is not whitespace. The whitespace
                    ' buffer is reset only after something has been written.
                    outputAttributeString.Length = 0

                    Select Case reader.NodeType

                        Case XmlNodeType.Element

                            If reader.IsEmptyElement Then
                                tagClose = " />"
                            Else
                                tagClose = ">"
                            End If

                            ' With attributes, the tag text ends with a space and the close is
                            ' added after the attributes. For example, <item id="3"/> gives "<item
                            ' " + `id="3"` + " />", which is written as <item id="3" />.
                            outputString = "<" + reader.Name + (If(reader.HasAttributes, " ", tagClose))

                            If reader.HasAttributes Then
                                reader.MoveToFirstAttribute()
                                Do
                                    attributeQuote = reader.QuoteChar.ToString()
                                    outputAttributeString.Append(reader.Name & "=" & attributeQuote)

                                    ' ReadAttributeValue walks the value's parts. Text is escaped
                                    ' again by EncodeXml, so `a="x &lt; y"` is read as "x < y" and
                                    ' written back as "x &lt; y". An entity reference such as
                                    ' &ent; is written back as a reference.
                                    Do While (reader.ReadAttributeValue())
                                        Select Case (reader.NodeType)

                                            Case XmlNodeType.Text
                                                outputAttributeString.Append(EncodeXml(reader.Value))
                                            Case XmlNodeType.EntityReference
                                                outputAttributeString.Append("&" & reader.Name & ";")
                                        End Select
                                    Loop

                                    outputAttributeString.Append(attributeQuote & " ")

                                Loop While reader.MoveToNextAttribute()

                            End If

                            If outputAttributeString.Length > 0 Then
                                ' Removes the trailing space added after the last attribute, so
                                ' the close follows the final quote directly.
                                outputAttributeString.Remove(outputAttributeString.Length - 1, 1)

                            End If

                            ' Only when there are attributes. Otherwise the close is already part
                            ' of outputString.
                            If outputAttributeString.Length > 0 Then
                                outputAttributeString.Append(tagClose)
                            End If

                        Case XmlNodeType.Text

                            ' Text is read unescaped, so it must be escaped again. CDATA, comments
                            ' and processing instructions are written back verbatim.
                            outputString = reader.Value
                            outputString = EncodeXml(outputString)

                        Case XmlNodeType.EndElement

                            outputString = "</" + reader.Name + ">"

                        Case XmlNodeType.CDATA

                            outputString = "<![CDATA[" & reader.Value & "]]>"

                        Case XmlNodeType.ProcessingInstruction

                            outputString = "<?" + reader.Name + " " + reader.Value + "?>"

                        Case XmlNodeType.Comment

                            outputString = "<!--" & reader.Value & "-->"

                        Case XmlNodeType.XmlDeclaration

                            outputString = "<?xml " & reader.Value & "?>"

                        Case XmlNodeType.DocumentType

                            ' Always writes the value in square brackets. Any public or system
                            ' identifier is not included in this form.
                            outputString = "<!DOCTYPE " & reader.Name & " [" & reader.Value & "]>"

                        Case XmlNodeType.EntityReference

                            outputString = "&" + reader.Name + ";"

                    End Select

                    If String.IsNullOrEmpty(outputString) = False Then
                        ' The order is buffered whitespace, then the tag or text, then the
                        ' attribute string that carries the close.
                        sw.Write(whitespace & outputString & Convert.ToString(outputAttributeString))
                        ' While passHeader is True, the same text is appended to headerElement.
                        ' The split loops clear passHeader right after this call, so exactly one
                        ' element's markup is captured.
                        If passHeader Then headerElement = headerElement + whitespace & outputString & Convert.ToString(outputAttributeString)
                        whitespace = String.Empty

                        ' Counts elements, comments, CDATA, processing instructions and similar
                        ' nodes, but not text or end tags. With disclaimerFrequency 100, a trial
                        ' comment follows the 100th, 200th and so on counted node. The split loops
                        ' also raise nodeCount, which shifts these positions.
                        If licensedUser = False OrElse isRegistered Then
                            If reader.NodeType <> XmlNodeType.Whitespace And reader.NodeType <> XmlNodeType.Text And reader.NodeType <> XmlNodeType.EndElement Then
                                nodeCount += 1
                                If nodeCount Mod disclaimerFrequency = 0 Then
                                    WriteTrialMsg(outputWriter)
                                End If
                            End If

                        End If

                    End If
                End If

            Loop

            ' Closing the subtree reader leaves the parent reader on the subtree element's end
            ' tag, or on the element itself if it is empty, so the caller's next Read continues
            ' after it.
            reader.Close()
        End Sub

        ''' <summary>
        ''' Writes one node that a split loop or CreateIncludeFile read outside an element subtree.
        ''' Only text, comments, CDATA, processing instructions and whitespace produce output.
        ''' Entities, end tags, DOCTYPE, the declaration and all other types are dropped.
        ''' </summary>
        Private Sub writeNode(ByVal nodeType As XmlNodeType, ByVal nodeValue As String)

            Select Case nodeType
                Case XmlNodeType.Text
                    outputWriter.Write(EncodeXml(nodeValue))

                Case XmlNodeType.Comment
                    outputWriter.Write("<!--" & nodeValue & "-->")

                Case XmlNodeType.CDATA
                    outputWriter.Write("<![CDATA[" & nodeValue & "]]>")

                Case XmlNodeType.ProcessingInstruction

                    ' The target name comes from the shared xmlr, so this is right only when
                    ' nodeValue belongs to xmlr's current node.
                    outputWriter.Write("<?" + xmlr.Name + " " + nodeValue + "?>")

                Case XmlNodeType.Whitespace

                    outputWriter.Write(nodeValue)

                Case XmlNodeType.Entity, XmlNodeType.EntityReference

            End Select

        End Sub

        ''' <summary>
        ''' Tries three sources in order. First the cached doctypeText; then FindDoctype's raw byte
        ''' scan, which gives the exact input text but is not cached; finally a reader pass that
        ''' rebuilds the declaration from the DocumentType node and caches it.
        ''' </summary>
        Private Sub WriteDoctype()
            If String.IsNullOrEmpty(doctypeText) = False Then

                outputWriter.Write(doctypeText)

            Else

                ' A separate read-only stream is opened, so the split reader's position is not
                ' affected.
                Using sr As FileStream = New FileStream(xmlFileName, FileMode.Open, FileAccess.Read)

                    Dim dtd As String = FindDoctype(sr)

                    If String.IsNullOrEmpty(dtd) = False Then
                        outputWriter.Write(dtd)
                        ' Exit Sub inside the Using still disposes the stream. This raw result is
                        ' scanned again for every file that needs a DOCTYPE.
                        Exit Sub
                    End If

                End Using

                Dim done As Boolean = False

                Dim xmlrs As New XmlReaderSettings()
                xmlrs.ProhibitDtd = False
                xmlrs.XmlResolver = Nothing

                Dim r As XmlReader = XmlReader.Create(xmlFileName, xmlrs)

                Dim declaration1 As String
                Dim declaration2 As String
                Dim declaration_final As String

                Try

                    Using r

                        Do Until done OrElse r.EOF

                            r.Read()

                            ' The DOCTYPE can only come before the root element, so the search
                            ' stops once depth 0 is reached.
                            If r.NodeType = XmlNodeType.Element AndAlso r.Depth = 0 Then

                                done = True

                            ElseIf r.NodeType = XmlNodeType.DocumentType Then

                                declaration1 = String.Empty
                                declaration2 = String.Empty

                                'A public or system identifier goes between the name and the internal subset
                                If r.AttributeCount = 0 Then
                                    ' Without identifiers, the output has the form `<!DOCTYPE name
                                    ' [` + subset + ` ]>`.
                                    declaration1 = " ["
                                    declaration2 = " ]>"
                                Else
                                    ' The PUBLIC and SYSTEM identifiers are read as attributes.
                                    ' For <!DOCTYPE note SYSTEM "note.dtd"> the result is
                                    ' `<!DOCTYPE note SYSTEM "note.dtd" [` + Value + `]>`, which
                                    ' is `<!DOCTYPE note SYSTEM "note.dtd" []>` when there is no
                                    ' internal subset.
                                    declaration1 = If(r.GetAttribute("PUBLIC") Is Nothing, " SYSTEM", " PUBLIC """ & r.GetAttribute("PUBLIC") & """") & " """ & r.GetAttribute("SYSTEM") & """ ["
                                    declaration2 = "]>"
                                End If

                                declaration_final = "<!DOCTYPE " & r.Name & declaration1 & r.Value & declaration2

                                outputWriter.Write(declaration_final)
                                doctypeText = declaration_final

                            End If

                        Loop

                        r.Close()

                    End Using

                Catch
                Finally
                    ' Every failure is swallowed, so a DOCTYPE that cannot be rebuilt leaves the
                    ' file without one and the split goes on.
                    r.Close()
                End Try

            End If
        End Sub

        ''' <summary>
        ''' headerElement is empty until the first file has captured the header, so the first file
        ''' never gets a replay from here.
        ''' </summary>
        Private Sub WriteHeader()
            If String.IsNullOrEmpty(headerElement) Then
                Exit Sub
            Else
                outputWriter.Write(headerElement)
            End If
        End Sub

        'search stream for the presence of a doctype node and return it if present
        Private Function FindDoctype(ByVal fs As FileStream) As String
            Dim found As Boolean = False
            Dim doc As String = String.Empty

            Dim count As Int32 = 0
            Dim offset As Int32 = 1

            ' offset follows the encoding field, which reflects the input only when /c was not
            ' given. For example, a UTF-16 input read with /c=1 is scanned as single bytes.
            If encoding.BodyName = "utf-16" OrElse encoding.BodyName.ToUpper().StartsWith("UNICODE") Then
                offset = 2
            End If

            Dim fileSize As Int64 = fs.Length

            Dim bufferSize As Int32 = 8192

            ' For files smaller than 8192 bytes, the buffer is sized to the file.
            If (bufferSize > fileSize) Then
                bufferSize = CInt(fileSize)
            End If

            Dim doctypeTagStart As Int32 = -1
            Dim doctypeTagEnd As Int32 = -1
            Dim byteStart As Int32 = 0
            Dim byteArray() As Byte = New Byte(bufferSize - 1) {}
            Dim fileStreamPosition As Int64 = 0

            Try

                fs.Seek(0, IO.SeekOrigin.Begin)
                Do Until fileStreamPosition >= fileSize OrElse doctypeTagEnd >= 0 OrElse count >= 7
                    'if the bufferSize is > than remaining bytes to read, change buffersize to the remaining bytes
                    If (fileSize - fileStreamPosition) < bufferSize Then
                        bufferSize = CInt(fileSize - fileStreamPosition)
                    End If

                    If bufferSize <= 0 Then
                        Exit Do
                    End If

                    ' The number of bytes read is not checked. fs.Position after the read is what
                    ' ends the outer loop.
                    fs.Read(byteArray, 0, bufferSize)
                    fileStreamPosition = fs.Position 'used to terminate the loop
                    byteStart = 0
                    count += 1
                    Do Until doctypeTagEnd >= 0

                        'look for the start of the doctype node
                        If doctypeTagStart = -1 Then
                            doctypeTagStart = FindTagStart(byteArray, byteStart)
                            ' A "<" too close to the block end to test the next two characters
                            ' ends the inner loop, and the next block is read.
                            If doctypeTagStart < 0 OrElse doctypeTagStart >= byteArray.Length - (offset * 3) Then Exit Do

                            ' Only "!" and "D" are tested, so "<!DOCTYPE" matches while "<!--" is
                            ' passed over because its second character is "-".
                            If byteArray(doctypeTagStart + offset) <> AscW("!") OrElse byteArray(doctypeTagStart + (offset * 2)) <> AscW("D") Then
                                byteStart = doctypeTagStart + (offset * 3)
                                doctypeTagStart = -1
                                Continue Do
                            Else
                                byteStart = doctypeTagStart + (offset * 3)
                            End If
                        End If


                        doctypeTagEnd = FindTagEnd(byteArray, byteStart)
                        If doctypeTagEnd < 0 Then Exit Do

                        Dim subsetStart As Int32 = FindByte(byteArray, doctypeTagStart, AscW("["))
                        ' For `<!DOCTYPE r [<!ENTITY e "v">]>`, the first ">" closes the ENTITY
                        ' declaration. A "[" lies before it and the byte before it is '"', not
                        ' "]", so the search resumes after it. The next ">" follows "]" and is
                        ' accepted.
                        If subsetStart > 0 AndAlso subsetStart < doctypeTagEnd AndAlso byteArray(doctypeTagEnd - offset) <> AscW("]") Then
                            byteStart = doctypeTagEnd + offset
                            doctypeTagEnd = -1
                        Else
                            found = True
                            Exit Do
                        End If

                    Loop

                Loop

                If found Then
                    If offset = 1 Then
                        ' The length covers the whole closing ">". For UTF-16 little-endian,
                        ' doctypeTagEnd points at the low byte and + 2 includes the zero byte
                        ' after it.
                        doc = System.Text.Encoding.UTF8.GetString(byteArray, doctypeTagStart, (doctypeTagEnd + offset) - doctypeTagStart)
                    Else
                        doc = System.Text.Encoding.Unicode.GetString(byteArray, doctypeTagStart, (doctypeTagEnd + offset) - doctypeTagStart)
                    End If
                End If

            Catch
            End Try

            Return doc

        End Function

        'Returns the bytePosition of srchValue, or -1 if it is not found.
        Private Function FindByte(ByVal byteArray() As Byte, ByVal startPosition As Int32, ByVal srchValue As Int32) As Int32
            Dim result As Int32 = -1
            If startPosition >= byteArray.Length Then Return result '-1 is returned

            For i As Int32 = startPosition To byteArray.Length - 1
                If byteArray(i) = srchValue Then
                    result = i
                    Exit For
                End If
            Next

            Return result

        End Function

        ''' <summary>
        ''' Linear scan for the first "&lt;" byte from srchStart on. Returns -1 for a negative
        ''' start, a start past the end, or no match.
        ''' </summary>
        Private Function FindTagStart(ByVal byteArray() As Byte, ByVal srchStart As Int32) As Int32

            Dim result As Int32 = -1
            If srchStart < 0 Then Return result
            If srchStart >= byteArray.Length Then Return result '-1 is returned

            For i As Int32 = srchStart To byteArray.Length - 1
                If byteArray(i) = AscW("<") Then
                    result = i
                    Exit For
                End If
            Next

            Return result

        End Function

        ''' <summary>
        ''' Same scan as FindTagStart, for "&gt;". FindDoctype uses it to find the candidate end of
        ''' the DOCTYPE.
        ''' </summary>
        Private Function FindTagEnd(ByVal byteArray() As Byte, ByVal srchStart As Int32) As Int32

            Dim result As Int32 = -1
            If srchStart < 0 Then Return result
            If srchStart >= byteArray.Length Then Return result '-1 is returned

            For i As Int32 = srchStart To byteArray.Length - 1
                If byteArray(i) = AscW(">") Then
                    result = i
                    Exit For
                End If
            Next

            Return result

        End Function

        ''' <summary>
        ''' Takes the last character of a random double's text, for example "0.7281934" gives 4, and
        ''' lowers disclaimerFrequency by that digit, never below 50. The value never goes up, so
        ''' over many splits it drifts down towards 50.
        ''' </summary>
        Private Sub AdjustDisclaimerFrequency()
            expirationDate = New DateTime(2013, 4, 30)
            If licensedUser = False OrElse isRegistered Then
                'get a double from 0 to 1
                Dim rVal As String = New Random().NextDouble().ToString()
                'get the last digit
                rVal = rVal.Substring(rVal.Length - 1, 1)
                Dim digInt As Int32 = 0
                ' If the text ends in something other than a digit, TryParse fails and the
                ' frequency is left unchanged.
                If Int32.TryParse(rVal, digInt) Then
                    disclaimerFrequency = disclaimerFrequency - digInt
                    If disclaimerFrequency < 50 Then disclaimerFrequency = 50
                End If
            End If
        End Sub

        ''' <summary>
        ''' The parameter shadows the field of the same name, but every shown caller passes the
        ''' field itself.
        ''' </summary>
        Private Sub WriteTrialMsg(ByVal outputWriter As StreamWriter)
            expirationDate = New DateTime(2013, 4, 30)
            If licensedUser = False OrElse isRegistered Then
                Dim strDouble As String = disclaimerRand.NextDouble().ToString().Replace(".", "")
                ' The double's digits go before the last three characters, "-->". For example,
                ' "0.4821" becomes "04821" and the comment ends "...only)04821-->". An odd last
                ' digit also prefixes a tab, so consecutive comments differ.
                Dim fragment As String = disclaimerXml.Insert(disclaimerXml.Length - 3, strDouble)
                If "1,3,5,7,9".Contains(strDouble.Substring(strDouble.Length - 1, 1)) Then
                    fragment = vbTab & fragment
                End If
                outputWriter.Write(fragment)
            End If
        End Sub

        'returns true if nodeSegment is a well formed xml fragment
        Private Function IsValidXmlFragment(ByVal nodeSegment As String, ByVal readElement As Boolean) As Boolean
            expirationDate = New DateTime(2013, 4, 30)

            Dim validStatus As Boolean = True
            Dim tempReader As XmlTextReader = Nothing

            Try
                tempReader = New XmlTextReader(nodeSegment, XmlNodeType.Element, Nothing)
                tempReader.Namespaces = False

                While (tempReader.EOF = False)
                    tempReader.Read()
                End While
            Catch ex As XmlException
                validStatus = False
            Finally
                tempReader.Close()
            End Try

            Return validStatus
        End Function

        ''' <summary>
        ''' StreamWriter with append False replaces an existing file. UTF-8 and UTF-16 are rebuilt
        ''' so writeBOM decides the BOM. Code page 1201 is big-endian UTF-16, and any other
        ''' encoding, such as one taken from the input, is used as it is.
        ''' </summary>
        Private Sub CreateWriter(ByVal outputFileName As String)
            expirationDate = New DateTime(2013, 4, 30)

            If (encoding.BodyName = "utf-8") Then
                outputWriter = New StreamWriter(outputFileName, False, New System.Text.UTF8Encoding(writeBOM, False))
            ElseIf (encoding.BodyName = "utf-16") Then
                outputWriter = New StreamWriter(outputFileName, False, New UnicodeEncoding(False, writeBOM))
            ElseIf encoding.CodePage = 1201 Then
                outputWriter = New StreamWriter(outputFileName, False, New UnicodeEncoding(True, writeBOM))
            ElseIf (encoding Is System.Text.Encoding.GetEncoding("iso-8859-1")) Then
                outputWriter = New StreamWriter(outputFileName, False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            Else
                outputWriter = New StreamWriter(outputFileName, False, encoding)
            End If
        End Sub

        ''' <summary>
        ''' "&amp;" is replaced first so the entities added by later replacements are not escaped
        ''' twice. For example, `a&lt;b &amp; "c"` becomes `a&amp;lt;b &amp;amp;
        ''' &amp;quot;c&amp;quot;`.
        ''' </summary>
        Private Function EncodeXml(ByVal nodeString As String) As String
            'add more XmlEncoding replacements here if the other character substitution tests, not done here, are flawed
            nodeString = nodeString.Replace("&", "&amp;")
            nodeString = nodeString.Replace("<", "&lt;")
            nodeString = nodeString.Replace(">", "&gt;")
            nodeString = nodeString.Replace(Chr(34), "&quot;")
            nodeString = nodeString.Replace("'", "&apos;")

            Return nodeString

        End Function

        ''' <summary>
        ''' Overwrites insertFileName with the first element named by /l and, with /m, the following
        ''' nodes up to and including the first element named by /m. For /l=head /m=body that is
        ''' &lt;head&gt;…&lt;/head&gt;, anything in between, and &lt;body&gt;…&lt;/body&gt;. It
        ''' borrows outputWriter and xmlr, so it must run before a split method sets them up.
        ''' </summary>
        Private Sub CreateIncludeFile()
            Dim elemFound As Boolean = False
            Dim subElemFound As Boolean = False
            ' encoding here is the /c value or the UTF-8 default, because Execute calls this
            ' before SetEncodingFromFile.
            outputWriter = New StreamWriter(insertFileName, False, encoding)
            xmlr = New XmlTextReader(xmlFileName)
            Using xmlr
                xmlr.ProhibitDtd = False
                xmlr.XmlResolver = Nothing
                xmlr.Namespaces = False

                Do Until xmlr.EOF OrElse elemFound

                    xmlr.Read()

                    ' Nodes with any other name are skipped. An end tag with the same name passes
                    ' this test but fails the element test below.
                    If xmlr.Name <> nsSearchStringIn Then
                        Continue Do
                    End If

                    'When nsSearchStringIn is encountered the io StreamWriter gets the fragment
                    If xmlr.Name = nsSearchStringIn AndAlso xmlr.NodeType = XmlNodeType.Element Then
                        ProcessSubtree(outputWriter, xmlr.ReadSubtree())
                        elemFound = True
                    End If

                    'If nsSearchStringOut isn't null, attempt to find it while writing each intervening node to the StreamWriter
                    If (String.IsNullOrEmpty(nsSearchStringOut) = False) Then
                        ' Copies whole elements through subtrees and other nodes through
                        ' writeNode, until the /m element has been written or the input ends.
                        Do Until xmlr.EOF
                            xmlr.Read()
                            If xmlr.NodeType = XmlNodeType.Element Then
                                If xmlr.Name = nsSearchStringOut Then
                                    subElemFound = True
                                End If
                                ProcessSubtree(outputWriter, xmlr.ReadSubtree())
                                If subElemFound = False Then
                                    Continue Do
                                Else
                                    Exit Do
                                End If
                            Else
                                writeNode(xmlr.NodeType, xmlr.Value)
                            End If
                        Loop

                        ' Leaves the outer loop once the end element is found. If it is never
                        ' found, the inner loop has already reached EOF, which also ends the outer
                        ' loop.
                        If subElemFound = True Then
                            Exit Do
                        End If
                    End If
                Loop

                xmlr.Close()
            End Using
            outputWriter.Close()

            If elemFound = False Then
                ErrorCode = ERRORCODE_INCLUDEFILE_INCL_EMPTY
            End If

            ' A requested end element that was not found gives the same code as a missing start
            ' element.
            If Not String.IsNullOrEmpty(nsSearchStringOut) And subElemFound = False Then
                ErrorCode = ERRORCODE_INCLUDEFILE_INCL_EMPTY
            End If

        End Sub

        ''' <summary>
        ''' Returns the whole include text. inputContainsXmlDeclaration is set by a plain substring
        ''' test for both "xml" and "version" anywhere in the text, not by parsing a declaration.
        ''' </summary>
        Private Function ReadInsertFile() As String
            expirationDate = New DateTime(2013, 4, 30)
            Dim retString As String = String.Empty
            If System.IO.File.Exists(insertFileName) = False Then
                Return String.Empty
            Else
                Dim sr As StreamReader = New StreamReader(insertFileName)
                retString = sr.ReadToEnd()
                sr.Close()
                If retString.Contains("xml") AndAlso retString.Contains("version") Then
                    inputContainsXmlDeclaration = True
                End If
                Return retString
            End If
        End Function

        ''' <summary>
        ''' Writes the start of every file in a fixed order: include text first when it holds a
        ''' declaration, so the declaration stays first; then the DOCTYPE according to /w; then the
        ''' /r open tag with a newline; then include text that holds no declaration.
        ''' </summary>
        Private Sub WriteFilePreamble()
            expirationDate = New DateTime(2013, 4, 30)
            If insertText <> String.Empty AndAlso inputContainsXmlDeclaration = True Then
                outputWriter.Write(insertText)
            End If

            ' For /w=2 only the file whose outputFileSequence is 1 qualifies. Method 1 sets the
            ' sequence before writing the preamble, so that is the first file.
            If includeDoctype = 1 OrElse (outputFileSequence = 1 AndAlso includeDoctype = 2) Then
                WriteDoctype()
            End If

            If String.IsNullOrEmpty(rootElement) = False Then
                outputWriter.Write("<" + rootElement + ">" & System.Environment.NewLine)
            End If

            If insertText <> String.Empty AndAlso inputContainsXmlDeclaration = False Then
                outputWriter.Write(insertText)
            End If

        End Sub

        ''' <summary>
        ''' Returns the text of the Append file
        ''' </summary>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Private Function ReadAppendFile() As String
            ' Reads the whole append file into memory in the reader's default encoding.
            ' ParseArguments calls this once, and its text is reused for every file.
            Dim reader As StreamReader = New StreamReader(appendFileName)
            Dim outputString As String = reader.ReadToEnd()
            reader.Close()
            Return outputString
        End Function

        ''' <summary>
        ''' "LM" or "CU" selects the hive, and any other root returns an empty string. It opens
        ''' Software, then the vendor and product subkeys read-only, and returns the "Key" value
        ''' when the subkey has any values. A missing value gives Nothing, which callers test with
        ''' IsNullOrEmpty.
        ''' </summary>
        Private Function ReadRegistryKey(ByVal registryRoot As String) As String
            Dim retString As String = String.Empty
            Dim hklm As RegistryKey = Nothing
            If (registryRoot = "LM") Then
                hklm = Registry.LocalMachine.OpenSubKey("Software", False)
            ElseIf registryRoot = "CU" Then
                hklm = Registry.CurrentUser.OpenSubKey("Software", False)
            Else
                Return String.Empty
            End If

            Dim garnolorKey As RegistryKey = hklm.OpenSubKey("Garnolor", False)

            If garnolorKey IsNot Nothing Then
                Dim xmlsplitKey As RegistryKey = garnolorKey.OpenSubKey("Xmlsplit", False)
                If xmlsplitKey IsNot Nothing AndAlso xmlsplitKey.ValueCount > 0 Then
                    ' DirectCast throws if "Key" is not a string value. CheckRegistration's
                    ' catch-all then reports 23.
                    retString = DirectCast(xmlsplitKey.GetValue("Key"), String)
                End If
            End If

            If hklm IsNot Nothing Then hklm.Close()

            Return retString

        End Function

        ''' <summary>
        ''' Check the registry for the registration key and, if it is missing or invalid, the trial data file.
        ''' </summary>
        ''' <returns>bool indicating True if product is licensed and registered, False otherwise</returns>
        ''' <remarks></remarks>
        Private Function CheckRegistration() As Boolean

            Dim cipher As Codec = New Codec()

            'Generate a datetime const so the enddate check doesn't take longer each release
            expirationDate = New DateTime(2013, 4, 30)

            Dim validStatus As Boolean = True
            Dim checkFile As Boolean = False
            Dim regKeyExistenceStatus As String = String.Empty

            Try
                'regKeyExistenceStatus is empty if the registry key "Key" doesn't exist
                regKeyExistenceStatus = ReadRegistryKey(StringTable.EncodedText008)
                If String.IsNullOrEmpty(regKeyExistenceStatus) Then
                    regKeyExistenceStatus = ReadRegistryKey(StringTable.EncodedText010)
                End If

            Catch secExc As System.Security.SecurityException
                'The process didn't have permission to access the keys
                ErrorCode = ERRORCODE_ACCESS_DENIED
                ' The Catch blocks both return False and leave the fields unchanged. Execute then
                ' goes on with licensedUser as it was.
                If regKey IsNot Nothing Then
                    regKey.Close()
                End If
                Return False
            Catch
                ErrorCode = ERRORCODE_REGISTRY_NOT_ACCESSIBLE
                If regKey IsNot Nothing Then
                    regKey.Close()
                End If
                Return False
            End Try

            If String.IsNullOrEmpty(regKeyExistenceStatus) Then
                licensedUser = False
                validStatus = False
            Else
                Dim registrationSegment As String = String.Empty
                ' Codes shorter than 20 characters are not decrypted, so registrationSegment stays
                ' empty and the licence state is not changed.
                If regKeyExistenceStatus.Length >= 20 Then
                    registrationSegment = cipher.DecryptFromBase64(regKeyExistenceStatus)
                End If
                ' Decrypted text of 10 characters or fewer, or text starting with the table's
                ' prefix, leaves licensedUser as it was and goes on to the trial check.
                If registrationSegment.Length > 10 AndAlso registrationSegment.ToUpper().StartsWith(StringTable.EncodedText012) = False Then
                    ' For decrypted text "P ABCDEFG0123456789", the part after the first space is
                    ' "ABCDEFG0123456789". The company name is "ABCDEFG" and the checksum input is
                    ' "0123456789". With no space, IndexOf returns -1, so the whole text is kept.
                    registrationSegment = registrationSegment.Substring(registrationSegment.IndexOf(" ") + 1)
                    If String.IsNullOrEmpty(registrationSegment) = False Then
                        registeredCompanyName = registrationSegment.Substring(0, registrationSegment.Length - 10)
                    Else
                        ' Text that ends right after its first space returns True at once, without
                        ' setting licensedUser or running the trial check.
                        Return True
                    End If
                    registrationSegment = registrationSegment.Substring(registrationSegment.Length - 10)
                    Dim keyFromNumber As Integer = cipher.ComputeCheckSum(registrationSegment)
                    ' A checksum matching none of the three keys marks the install unlicensed with
                    ' 14. The trial check below can then replace 14 with 17.
                    If keyFromNumber <> limitKey AndAlso keyFromNumber <> regFirstKey AndAlso keyFromNumber <> regSecondKey Then
                        ErrorCode = 14
                        licensedUser = False
                        isRegistered = False
                        validStatus = False
                    Else
                        licensedUser = True
                        validStatus = True
                    End If
                End If

            End If

            If licensedUser = False Then
                'If regKeyExistenceStatus is empty the key doesn't exist, in which case check the datafile
                checkFile = IsTrialExpired()
                If checkFile Then
                    ErrorCode = ERRORCODE_TRIAL_EXPIRED
                    validStatus = False
                End If
            End If

            If regKey IsNot Nothing Then
                regKey.Close()
            End If

            ' True means a matching code or a trial that has not expired. ShowHelp stores this
            ' value in licensedUser, while Execute and the K branch use only the fields set above.
            Return validStatus

        End Function

        ''' <summary>
        ''' Check the datafile timestamp and the date in the encoded xml file.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function IsTrialExpired() As Boolean

            Dim retVal As Boolean = False
            Dim destFile As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & StringTable.EncodedText014

            If File.Exists(destFile) = False Then
                Return False
            End If

            'does the current version of the assembly equal the stored version
            Dim currentVersion As String = ReadStoredInstallVersion()

            Dim titleString As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString().Replace(".", "")
            If IsVersionOutdated(titleString, currentVersion) Then
                Try
                    Dim cipher As Codec = New Codec()
                    Dim xmlFile As XmlDocument = New XmlDocument()
                    xmlFile.Load(destFile)
                    Dim temp As XmlNode = xmlFile.GetElementsByTagName(StringTable.EncodedText016)(0).ChildNodes(0)
                    temp.Value = cipher.ShiftBytesUp(StringTable.EncodedText018)
                    temp = xmlFile.GetElementsByTagName(StringTable.EncodedText020)(0).ChildNodes(0)
                    temp.Value = cipher.ShiftBytesUp(StringTable.EncodedText022 & DateTime.Now.ToShortDateString() & " ")
                    temp = xmlFile.GetElementsByTagName(StringTable.EncodedText024)(0).ChildNodes(0)
                    temp.Value = titleString
                    xmlFile.Save(destFile)
                Catch ex As Exception

                End Try
                Return False
            End If

            Dim encodedVersion As String = ReadStoredKey()
            Dim decodedVersion As String = String.Empty

            If Not String.IsNullOrEmpty(encodedVersion) Then
                Try
                    Dim cipher As Codec = New Codec()

                    'Decode the offline version
                    If encodedVersion.Length < 20 Then
                        ' Stored text shorter than 20 characters is shifted back; longer text is
                        ' base64-decrypted. A FormatException leaves decodedVersion empty, which
                        ' means not expired.
                        decodedVersion = cipher.ShiftBytesDown(encodedVersion)
                    Else
                        decodedVersion = cipher.DecryptFromBase64(encodedVersion)
                    End If

                Catch fex As FormatException
                End Try
            End If

            If decodedVersion.Length > 10 AndAlso decodedVersion.ToUpper().StartsWith(StringTable.EncodedText026) Then
                ' Takes the characters from index 4 up to the first space as the start date.
                ' DateTime.TryParse reads them with the current culture.
                Dim offlineTimeStamp As String = decodedVersion.Substring(0, decodedVersion.IndexOf(" "))
                offlineTimeStamp = offlineTimeStamp.Substring(4)
                Dim startDate As DateTime = Nothing
                If DateTime.TryParse(offlineTimeStamp, startDate) Then
                    expirationDate = startDate.AddDays(trialDays)
                    If DateTime.Compare(Date.Now, expirationDate) > 0 Then
                        retVal = True
                    Else
                        'check the trans count
                        Dim strTrans As String = GetTrialRunCount().ToString()
                        If String.IsNullOrEmpty(strTrans) Then
                            retVal = True
                        Else
                            Dim outValue As Int32 = 0
                            If Int32.TryParse(strTrans, outValue) Then
                                ' Runs above transactionMaximum expire at once, and a count equal
                                ' to it also expires. For counts below it, adding one cannot go
                                ' past the maximum, so with a maximum of 15 a count of 14 passes
                                ' and 15 expires.
                                If outValue > transactionMaximum Then
                                    expirationDate = Date.Now
                                    retVal = True
                                End If
                                If outValue < transactionMaximum Then
                                    outValue += 1
                                    If (outValue > transactionMaximum) Then
                                        retVal = True
                                    End If
                                ElseIf outValue = transactionMaximum Then
                                    retVal = True
                                End If
                            End If
                        End If
                    End If
                Else
                    retVal = True
                End If
            End If

            ' An expired trial on an outdated install has its trial file deleted, which reports
            ' not expired. The next run recreates the file through EnsureSettingsFile.
            If retVal = True AndAlso IsVersionOutdated(Assembly.GetExecutingAssembly().GetName().Version.ToString().Replace(".", ""), ReadStoredInstallVersion()) Then
                Try
                    File.Delete(destFile)
                    retVal = False
                Catch e As Exception
                End Try
            End If

            Return retVal
        End Function

        ''' <summary>
        ''' Both arguments are version digit strings. Either one empty counts as outdated. Otherwise
        ''' the result is True only when both parse and current minus installed is 500 or more; a
        ''' string that does not parse gives False.
        ''' </summary>
        Friend Shared Function IsVersionOutdated(ByVal currentVersion As String, ByVal installedVersion As String) As Boolean
            Dim retVal As Boolean = False
            If String.IsNullOrEmpty(currentVersion) OrElse String.IsNullOrEmpty(installedVersion) Then Return True
            Try
                Dim num1 As Int32 = -1, num2 As Int32 = -1
                If Int32.TryParse(currentVersion, num1) AndAlso Int32.TryParse(installedVersion, num2) AndAlso (num1 - num2) >= 500 Then
                    retVal = True
                End If
            Catch e As Exception

            End Try
            Return retVal
        End Function

        ''' <summary>
        ''' Get the number of transactions
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Shared Function GetTrialRunCount() As Int32
            Dim transCount As Int32 = 0
            Dim destFile As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + StringTable.EncodedText028
            If File.Exists(destFile) Then
                Try
                    Dim hash As Codec = New Codec()
                    Dim xmlFile As XmlDocument = New XmlDocument()
                    xmlFile.Load(destFile)
                    Dim temp As XmlNode = xmlFile.GetElementsByTagName(StringTable.EncodedText030)(0).ChildNodes(0)
                    Dim dateSegment As String = temp.Value
                    dateSegment = hash.ShiftBytesDown(dateSegment)
                    dateSegment = dateSegment.Substring(8)
                    Int32.TryParse(dateSegment, transCount)
                Catch ex As Exception
                End Try
            End If
            Return transCount
        End Function

        ''' <summary>
        ''' Returns the stored node text still encoded. If the file cannot be parsed, a shifted
        ''' table value is returned instead. A missing file gives an empty string.
        ''' </summary>
        Friend Shared Function ReadStoredKey() As String

            Dim retVal As String = String.Empty
            Dim destFile As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + StringTable.EncodedText032
            If File.Exists(destFile) Then
                Dim hash As Codec = New Codec()
                Try
                    Dim xmlFile As XmlDocument = New XmlDocument()
                    xmlFile.Load(destFile)
                    Dim temp As XmlNode = xmlFile.GetElementsByTagName(StringTable.EncodedText034)(0).ChildNodes(0)
                    retVal = temp.Value
                Catch
                    retVal = hash.ShiftBytesUp(StringTable.EncodedText036)
                End Try
            End If
            Return retVal

        End Function

        ''' <summary>
        ''' Same pattern as ReadStoredKey for the stored title version: the raw node text, a shifted
        ''' table value on any parse failure, or an empty string when the file is missing.
        ''' </summary>
        Friend Shared Function ReadStoredVersion() As String
            Dim titleVersionString As String = String.Empty
            Dim destFile As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + StringTable.EncodedText038
            If File.Exists(destFile) = False Then Return titleVersionString
            Dim hash As Codec = New Codec()
            Try
                Dim xmlFile As XmlDocument = New XmlDocument()
                xmlFile.Load(destFile)
                Dim temp As XmlNode = xmlFile.GetElementsByTagName(StringTable.EncodedText040)(0).ChildNodes(0)
                titleVersionString = temp.Value
            Catch
                titleVersionString = hash.ShiftBytesUp(StringTable.EncodedText042)
            End Try
            Return titleVersionString
        End Function

        ''' <summary>
        ''' A parse failure returns the running version's digits. IsVersionOutdated then sees a
        ''' difference of 0 and does not renew the trial. A missing file gives an empty string,
        ''' which counts as outdated.
        ''' </summary>
        Friend Shared Function ReadStoredInstallVersion() As String
            Dim offlineVersionNumber As String = String.Empty
            Dim destFile As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + StringTable.EncodedText044
            If File.Exists(destFile) Then
                Try
                    Dim xmlFile As XmlDocument = New XmlDocument()
                    xmlFile.Load(destFile)
                    Dim data As XmlNode = xmlFile.GetElementsByTagName(StringTable.EncodedText046)(0).ChildNodes(0)
                    offlineVersionNumber = data.Value
                Catch
                    offlineVersionNumber = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString().Replace(".", "")
                End Try
            End If

            Return offlineVersionNumber
        End Function

        ''' <summary>
        ''' Writes the table prefix followed by the count, shifted up. Nothing happens when the file
        ''' is absent or cannot be parsed. For GetTrialRunCount to read the number back, the decoded
        ''' text must carry it after its first eight characters.
        ''' </summary>
        Friend Shared Sub SaveTrialRunCount(ByVal iCount As Int32)
            Dim destFile As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + StringTable.EncodedText048
            If File.Exists(destFile) = False Then Exit Sub
            Try
                Dim hash As Codec = New Codec()
                Dim xmlFile As XmlDocument = New XmlDocument()
                xmlFile.Load(destFile)
                Dim temp As XmlNode = xmlFile.GetElementsByTagName(StringTable.EncodedText050)(0).ChildNodes(0)
                temp.Value = hash.ShiftBytesUp(StringTable.EncodedText052 & iCount.ToString())
                xmlFile.Save(destFile)
            Catch

            End Try
        End Sub

        ''' <summary>
        ''' Looks for the installed executable under the ProgramFiles folder, then under the same
        ''' path with "Program Files (x86)". Returns an empty string when neither exists.
        ''' CreateSettingsFile stores the result when no licence key is passed.
        ''' </summary>
        Friend Shared Function LocateXmlSplitFile() As String
            Dim retStr As String = String.Empty

            Dim partFilePath As String = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)

            partFilePath += "\Garnolor\XmlSplit\XmlSplit.exe"

            If (File.Exists(partFilePath) = False) Then

                If partFilePath.Contains("Program Files") Then

                    partFilePath = partFilePath.Replace("Program Files", "Program Files (x86)")

                    If File.Exists(partFilePath) = False Then
                        retStr = String.Empty
                    Else
                        retStr = partFilePath
                    End If
                End If
            Else
                retStr = partFilePath
            End If

            Return retStr

        End Function

        ''' <summary>
        ''' Decrypts the code and computes a checksum of its last 10 characters. limitKey or
        ''' regFirstKey makes it valid, with regFirstKey also setting isUpToDate; regSecondKey makes
        ''' it valid and sets isTrial. Decrypted text shorter than 10 characters makes Substring
        ''' throw ArgumentOutOfRangeException, which Execute reports as 11.
        ''' </summary>
        Private Function IsValidLicenseKey(ByVal licenseKey As String) As Boolean
            Dim cipher As Codec = New Codec()

            'Generate a datetime const so the end date check doesn't take longer each release
            expirationDate = New DateTime(2013, 4, 30)

            Dim validStatus As Boolean = False

            Dim licSegment As String = cipher.DecryptFromBase64(licenseKey)

            If licSegment <> String.Empty Then
                licSegment = licSegment.Substring(licSegment.Length - 10)
                Dim keyFromNumber As Int32 = 0
                If licSegment <> String.Empty Then
                    keyFromNumber = cipher.ComputeCheckSum(licSegment)
                    If keyFromNumber = limitKey OrElse keyFromNumber = regFirstKey Then
                        validStatus = True
                        If keyFromNumber = regFirstKey Then
                            isUpToDate = True
                        End If
                    ElseIf keyFromNumber = regSecondKey Then
                        validStatus = True
                        isTrial = True
                    End If
                End If
            End If

            Return validStatus
        End Function

        ''' <summary>
        ''' Opens the table's path under LocalMachine for writing and stores the code as a value
        ''' there. A missing final subkey gives 25. A missing intermediate key causes a
        ''' NullReferenceException, which Execute maps to 11. regKey is the shared field, so
        ''' Execute's Finally can also close it.
        ''' </summary>
        Private Sub SaveLicenseKey(ByVal licenseKey As String)
            expirationDate = New DateTime(2013, 4, 30)
            'Open the key for Write access.
            regKey = Registry.LocalMachine.OpenSubKey(StringTable.EncodedText054, True)
            Dim garnolorKey As RegistryKey = regKey.OpenSubKey(StringTable.EncodedText056, True)
            Dim xmlSplitKey As RegistryKey = garnolorKey.OpenSubKey(StringTable.EncodedText058, True)
            If xmlSplitKey IsNot Nothing Then
                xmlSplitKey.SetValue(StringTable.EncodedText060, licenseKey)
            Else
                ErrorCode = ERRORCODE_REGISTRY_KEY_MISSING
            End If

            If regKey IsNot Nothing Then regKey.Close()
        End Sub

        ''' <summary>
        ''' Posts the code, the version and the product as form data, waits one second, fetches the
        ''' response with retries, and accepts only a first line of "OK". A WebException gives 26
        ''' and False. Any other failure gives 27 and False for a commercial code, but True for a
        ''' trial code.
        ''' </summary>
        Private Function RegisterOnline(ByVal userKey As String) As Boolean
            Dim deploymentStatus As Boolean = False
            Dim httpAddress As String = String.Empty

            'specify website address
            If isTrial Then
                httpAddress = "http://www.vendor.example/trialajdjkerujk286UU6095HGFF.aspx"
            Else
                httpAddress = "http://www.vendor.example/ajdjkerujk286UU6095HGFF.aspx"
            End If

            Try
                'This request starts the process of registering the online update. The request response returns the string OK if the pairing was successful.
                httpRequest = TryCast(WebRequest.Create(httpAddress), HttpWebRequest)
                httpRequest.Method = "POST"

                'Create the post data for the request; convert to byte array.
                Dim utf8 As New UTF8Encoding()
                ' UrlEncode escapes characters such as "+", "/" and "=", which appear in base64
                ' codes, so the server receives the code unchanged.
                Dim postData As String = "REGCODE=" & HttpUtility.UrlEncode(userKey, utf8)
                postData = postData & "VERSION" & Assembly.GetExecutingAssembly().GetName().Version.ToString()
                postData += "PRODUCTXmlSplit"
                Dim byteData As Byte() = utf8.GetBytes(postData)
                'Set the content type of the data being posted.
                httpRequest.ContentType = "application/x-www-form-urlencoded"
                'Set the content length of the string being posted.
                httpRequest.ContentLength = byteData.Length
                Dim newStream As Stream = httpRequest.GetRequestStream()
                newStream.Write(byteData, 0, byteData.Length)
                newStream.Close()
                'End of Request. Get the response.

                'A response delay to the server may cause the returned writer to be empty. 
                'If the writer is empty re-query the server for a valid response.
                System.Threading.Thread.Sleep(1000)
                httpResponse = GetTheResponse(httpRequest)
                Dim responseStream As Stream = httpResponse.GetResponseStream()
                httpReader = New StreamReader(responseStream)
                Dim response As String = httpReader.ReadToEnd()

                ' Only the text before the first carriage return is compared, so "OK\r\n" counts
                ' as "OK". A body that uses only "\n" does not match.
                If response.Contains(vbCr) Then
                    response = response.Substring(0, response.IndexOf(vbCr))
                End If

                If response <> "OK" Then
                    deploymentStatus = False
                    ErrorCode = ERRORCODE_REGISTRATION_REJECTED
                ElseIf response = "OK" Then
                    deploymentStatus = True
                End If

            Catch httpExc As WebException
                deploymentStatus = False
                ErrorCode = ERRORCODE_WEB_REQUEST_FAILED
            Catch
                'On a failure if it's a commercial registration set the return to False
                If isTrial = False Then
                    deploymentStatus = False
                    ErrorCode = ERRORCODE_REGISTRATION_FAILED
                Else
                    deploymentStatus = True
                End If

            Finally
                If httpReader IsNot Nothing Then httpReader.Close()
                If httpResponse IsNot Nothing Then httpResponse.Close()
            End Try

            Return deploymentStatus
        End Function

        ''' <summary>
        ''' Makes up to three attempts and stops at the first response whose final address equals
        ''' the requested one, meaning it was not redirected. WebException messages are kept for the
        ''' final error. Any other exception is rethrown as a plain Exception, which
        ''' RegisterOnline's general Catch handles.
        ''' </summary>
        Private Function GetTheResponse(ByVal request As HttpWebRequest) As HttpWebResponse
            Dim response As HttpWebResponse = Nothing
            Dim errString As String = String.Empty
            For i As Int32 = 1 To 3
                Try
                    response = DirectCast(request.GetResponse(), HttpWebResponse)
                    If response IsNot Nothing AndAlso response.ResponseUri.AbsoluteUri = request.Address.AbsoluteUri Then
                        Exit For
                    End If
                Catch wexc As WebException
                    errString = wexc.Message
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try
            Next

            ' After three redirected or failed attempts, the last response is returned if there is
            ' one. Nothing at all becomes a WebException, which RegisterOnline reports as 26.
            If response Is Nothing Then
                Throw New WebException("GetTheResponse Failed " & errString)
            End If

            Return response
        End Function

        ''' <summary>
        ''' Closes the current output file, then overwrites "xmlsplit debug.txt" in the current
        ''' directory with the command line and counters. Any failure while writing is swallowed, so
        ''' the original error code is still returned.
        ''' </summary>
        Private Sub WriteDebugInfo()
            Dim tempWriter As StreamWriter
            If outputWriter IsNot Nothing Then
                outputWriter.Close()
            End If

            Dim debugFile As String = Environment.CurrentDirectory & "\xmlsplit debug.txt"

            Try
                tempWriter = New StreamWriter(debugFile)
                outputWriter = tempWriter
                Using tempWriter
                    ' The pattern matches start or whitespace, an optional slash, k= in either
                    ' case, and the run of non-space characters after it. For example, "x=a.xml
                    ' /k=ABC123" is logged as "x=a.xml /k=***".
                    outputWriter.WriteLine("CommandLine= " & Regex.Replace(Environment.CommandLine, "(^|\s)(/?[kK]=)\S+", "$1$2***"))
                    outputWriter.WriteLine("outputFile= " & outputFile)
                    outputWriter.WriteLine("fragmentCount= " & fragmentCount.ToString())
                    outputWriter.WriteLine("elementCount= " & elementCount.ToString())
                    outputWriter.WriteLine("nodeCount= " & nodeCount.ToString())

                    ' The line number is added only while the reader is still open on a node,
                    ' which helps locate XML that failed during a split.
                    If xmlr IsNot Nothing AndAlso xmlr.ReadState = ReadState.Interactive Then
                        outputWriter.WriteLine("LineNumber= " & xmlr.LineNumber.ToString())
                    End If
                    outputWriter.Close()
                End Using
            Catch
            End Try

        End Sub

        ''' <summary>
        ''' Reads only until the first element, so a large input is not read in full, and takes the
        ''' reader's detected encoding from the declaration or BOM. A parse error falls back to
        ''' UTF-8. An input with no element leaves the encoding unchanged.
        ''' </summary>
        Private Sub SetEncodingFromFile(ByVal inputFile As String)
            Using tempReader As XmlTextReader = New XmlTextReader(inputFile)
                tempReader.ProhibitDtd = False
                tempReader.XmlResolver = Nothing
                Try
                    While tempReader.Read
                        Select Case tempReader.NodeType
                            Case XmlNodeType.Element
                                encoding = tempReader.Encoding
                                Exit While
                        End Select
                    End While
                Catch xExc As XmlException
                    encoding = System.Text.Encoding.UTF8
                End Try
            End Using
        End Sub

        ''' <summary>
        ''' A settings file that does not start with the table's marker is treated as delimited
        ''' text. It is split, and its first five parts are rewritten as XML elements with three
        ''' fixed trailing fields. Fewer than five parts, or any other failure, deletes the file and
        ''' recreates it empty through CreateSettingsFile. Returns False only when
        ''' CreateSettingsFile fails.
        ''' </summary>
        Public Function EnsureSettingsFile() As Boolean
            Dim registrationExists As Boolean = True
            Dim destFile As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + StringTable.EncodedText062

            If File.Exists(destFile) Then    'if the appData file exists determine if it was properly created
                Try
                    Dim xmlStr As String = String.Empty
                    Using xmlReader As StreamReader = New StreamReader(destFile)
                        xmlStr = xmlReader.ReadToEnd()
                        xmlReader.Close()
                    End Using
                    If xmlStr.StartsWith(StringTable.EncodedText064) = False Then
                        Dim tempHash As Codec = New Codec()
                        Dim xws As New XmlWriterSettings()
                        ' The old file is deleted before the XML is written. If writing then
                        ' fails, the Catch recreates the file with empty values.
                        File.Delete(destFile)
                        Using xw As XmlWriter = XmlWriter.Create(destFile, xws)
                            Dim delimeters As String() = New String(0) {}
                            delimeters(0) = StringTable.EncodedText066
                            Dim splitArray As String() = (xmlStr.Split(delimeters, StringSplitOptions.None))
                            xw.WriteWhitespace(System.Environment.NewLine)
                            xw.WriteStartElement(StringTable.EncodedText068)
                            xw.WriteWhitespace(System.Environment.NewLine)
                            xw.WriteElementString(StringTable.EncodedText070, splitArray(0))
                            xw.WriteWhitespace(System.Environment.NewLine)
                            xw.WriteElementString(StringTable.EncodedText072, splitArray(1))
                            xw.WriteWhitespace(System.Environment.NewLine)
                            xw.WriteElementString(StringTable.EncodedText074, splitArray(2))
                            xw.WriteWhitespace(System.Environment.NewLine)
                            xw.WriteElementString(StringTable.EncodedText076, splitArray(3))
                            xw.WriteWhitespace(System.Environment.NewLine)
                            xw.WriteElementString(StringTable.EncodedText078, splitArray(4))
                            xw.WriteWhitespace(System.Environment.NewLine)
                            xw.WriteElementString(StringTable.EncodedText080, tempHash.ShiftBytesUp(StringTable.EncodedText082))
                            xw.WriteWhitespace(System.Environment.NewLine)
                            xw.WriteElementString(StringTable.EncodedText084, System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString().Replace(".", ""))
                            xw.WriteWhitespace(System.Environment.NewLine)
                            xw.WriteElementString(StringTable.EncodedText086, tempHash.ShiftBytesUp(StringTable.EncodedText088 & System.DateTime.Now.ToShortDateString() & " "))
                            xw.WriteWhitespace(System.Environment.NewLine)
                            xw.WriteEndElement()
                            xw.Flush()
                        End Using
                    End If
                Catch
                    Try
                        File.Delete(destFile)
                        registrationExists = CreateSettingsFile("", "", "", "", "")
                    Catch
                    End Try

                End Try
            Else    'dat file doesn't exist, so create it      

                registrationExists = CreateSettingsFile("", "", "", "", "")

            End If

            Return registrationExists

        End Function

        ''' <summary>
        ''' Makes sure the data folder exists, then writes nine elements: the five parameters, then
        ''' the stored title version, install version and key. Those three are carried over from an
        ''' existing file through the Read helpers, or freshly made from the running version and
        ''' today's short date. Any failure returns False.
        ''' </summary>
        Private Function CreateSettingsFile(ByVal consoleKey As String, ByVal targetKey As String, ByVal redirectKey As String, ByVal retryKey As String, ByVal licenseKey As String) As Boolean
            Dim validStatus As Boolean = True

            Try
                Dim destFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + StringTable.EncodedText090
                If Directory.Exists(destFolder) = False Then
                    Try

                        ' The folder is created with full control for the well-known world
                        ' account, inherited by child folders and files, so any local user can
                        ' later rewrite the files inside it.
                        Dim sid As SecurityIdentifier = New SecurityIdentifier(WellKnownSidType.WorldSid, Nothing)
                        Dim ntAccount As NTAccount = TryCast(sid.Translate(GetType(NTAccount)), NTAccount)
                        Dim acctName As String = ntAccount.ToString()
                        Dim accessRule As FileSystemAccessRule = New FileSystemAccessRule(acctName, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow)
                        Dim dir As DirectorySecurity = New System.Security.AccessControl.DirectorySecurity()
                        dir.AddAccessRule(accessRule)

                        Directory.CreateDirectory(destFolder, dir)

                    Catch
                        'not much doing without the directory present
                        Return False
                    End Try

                End If

                Dim revisedFile As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + StringTable.EncodedText092
                Dim updateTitleVersion As String = String.Empty
                Dim updateTimeDate As String = String.Empty
                Dim updateExists As String = String.Empty
                Dim hash As Codec = New Codec()

                If File.Exists(revisedFile) Then
                    updateTitleVersion = ReadStoredVersion()
                    updateTimeDate = ReadStoredInstallVersion()
                    updateExists = ReadStoredKey()

                Else
                    updateTitleVersion = hash.ShiftBytesUp(StringTable.EncodedText094)
                    updateTimeDate = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
                    updateTimeDate = updateTimeDate.Replace(".", "")
                    updateExists = hash.ShiftBytesUp(StringTable.EncodedText096 & System.DateTime.Now.ToShortDateString() & " ")

                End If

                ' With no key passed, the installed executable's path from LocateXmlSplitFile is
                ' stored instead. That is an empty string when the executable is not found.
                If String.IsNullOrEmpty(licenseKey) Then
                    licenseKey = LocateXmlSplitFile()
                End If


                Dim xws As New XmlWriterSettings()
                Using xw As XmlWriter = XmlWriter.Create(revisedFile, xws)
                    xw.WriteWhitespace(System.Environment.NewLine)
                    xw.WriteStartElement(StringTable.EncodedText098)
                    xw.WriteWhitespace(System.Environment.NewLine)
                    xw.WriteElementString(StringTable.EncodedText100, consoleKey)
                    xw.WriteWhitespace(System.Environment.NewLine)
                    xw.WriteElementString(StringTable.EncodedText102, targetKey)
                    xw.WriteWhitespace(System.Environment.NewLine)
                    xw.WriteElementString(StringTable.EncodedText104, redirectKey)
                    xw.WriteWhitespace(System.Environment.NewLine)
                    xw.WriteElementString(StringTable.EncodedText106, retryKey)
                    xw.WriteWhitespace(System.Environment.NewLine)
                    xw.WriteElementString(StringTable.EncodedText108, licenseKey)
                    xw.WriteWhitespace(System.Environment.NewLine)
                    xw.WriteElementString(StringTable.EncodedText110, updateTitleVersion)
                    xw.WriteWhitespace(System.Environment.NewLine)
                    xw.WriteElementString(StringTable.EncodedText112, updateTimeDate)
                    xw.WriteWhitespace(System.Environment.NewLine)
                    xw.WriteElementString(StringTable.EncodedText114, updateExists)
                    xw.WriteWhitespace(System.Environment.NewLine)
                    xw.WriteEndElement()
                    xw.Flush()
                End Using

            Catch
                validStatus = False
            End Try

            Return validStatus
        End Function

        ''' <summary>
        ''' Returns the running version's digits only when the node selected by the table's XPath
        ''' has exactly one attribute whose shifted-down value equals those digits. A missing file,
        ''' a missing node, another version or a parse failure gives an empty string.
        ''' </summary>
        Private Function ReadUpdateVersion() As String
            Dim destFile As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + StringTable.EncodedText116
            Dim isUpdateRegistered As String = String.Empty
            If File.Exists(destFile) = False Then Return isUpdateRegistered
            Try
                'corrupted or missing Xml file will cause catch block activation
                Dim hash As Codec = New Codec()
                Dim xmlFile As XmlDocument = New XmlDocument()
                xmlFile.Load(destFile)
                Dim xmlPath As String = StringTable.EncodedText118
                Dim registrationNode As XmlNode = xmlFile.SelectSingleNode(xmlPath)
                If registrationNode IsNot Nothing AndAlso registrationNode.Attributes.Count = 1 Then
                    Dim AuthenticationValue As String = hash.ShiftBytesDown(registrationNode.Attributes(0).Value)
                    If AuthenticationValue = Assembly.GetExecutingAssembly().GetName().Version.ToString().Replace(".", "") Then
                        isUpdateRegistered = AuthenticationValue
                    End If
                End If


            Catch

            End Try

            Return isUpdateRegistered
        End Function

        ''' <summary>
        ''' Stores the running version's digits, shifted up, in a single attribute. It adds the
        ''' element under the document root when it is missing, or overwrites the attribute when the
        ''' node has exactly one. Nothing happens if the file is absent, and errors are swallowed.
        ''' </summary>
        Private Sub SaveRenewal()
            Dim destFile As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + StringTable.EncodedText120

            If File.Exists(destFile) = False Then Exit Sub

            'Problem reading the signature file will cause catch block activation.
            'This can be a result of trying to open the file while it is being written to.
            Try
                Dim hash As Codec = New Codec()
                Dim xmlFile As XmlDocument = New XmlDocument()
                xmlFile.Load(destFile)
                Dim xmlPath As String = StringTable.EncodedText122
                Dim renewalNode As XmlNode = xmlFile.SelectSingleNode(xmlPath)

                If renewalNode Is Nothing Then
                    renewalNode = xmlFile.CreateElement(StringTable.EncodedText124)
                    Dim att As XmlAttribute = xmlFile.CreateAttribute(StringTable.EncodedText126)
                    att.Value = hash.ShiftBytesUp(Assembly.GetExecutingAssembly().GetName().Version.ToString().Replace(".", ""))
                    renewalNode.Attributes.Append(att)
                    xmlFile.DocumentElement.AppendChild(renewalNode)
                ElseIf renewalNode.Attributes.Count = 1 Then
                    renewalNode.Attributes(0).Value = hash.ShiftBytesUp(Assembly.GetExecutingAssembly().GetName().Version.ToString().Replace(".", ""))
                End If
                xmlFile.Save(destFile)
            Catch

            End Try

        End Sub

    End Class

End Class
