Imports System.Diagnostics
Imports System.Reflection
Imports XmlSplit.Program

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs XmlSplit.exe as a user would, or takes the steps that Execute takes behind its licence
''' checks, with the licence state set through reflection.
''' </summary>
Friend Module Splitter
    Friend ReadOnly Exe As String = GetType(XmlSplitter).Assembly.Location
    Friend Const Sample As String = "<?xml version=""1.0"" encoding=""utf-8""?>" & vbLf &
        "<!DOCTYPE list [<!ENTITY co ""ACME"">]>" & vbLf &
        "<list>" & vbLf & "  <head>H</head>" & vbLf &
        "  <item kind=""a"">1</item>" & vbLf & "  <item kind=""a"">2</item>" & vbLf & "  <item kind=""b"">3</item>" & vbLf &
        "  <note kind=""b"">4</note>" & vbLf & "  <note kind=""c"">5</note>" & vbLf & "</list>"
    Private Const Members As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic

    ''' <summary>A new folder holding one input file, list.xml, with the Sample text.</summary>
    Friend Function Folder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "xmlsplit-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        File.WriteAllText(Path.Combine(dir, "list.xml"), Sample)
        Return dir
    End Function

    ''' <summary>A fresh trial: the settings file that the first run creates, with no runs counted.</summary>
    Friend Sub FreshTrial()
        File.Delete(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & StringTable.EncodedText062)
        Assert.True(New XmlSplitter().EnsureSettingsFile())
    End Sub

    ''' <summary>Runs XmlSplit.exe, or program where one is named, in dir with args.</summary>
    Friend Function Run(ByVal dir As String, ByVal args As String, Optional ByRef output As String = Nothing, Optional ByVal program As String = Nothing) As Integer
        Dim info As New ProcessStartInfo(If(program, Exe), args)
        info.UseShellExecute = False
        info.WorkingDirectory = dir
        info.RedirectStandardOutput = True
        info.RedirectStandardInput = True
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p As Process = Process.Start(info)
            p.StandardInput.Close()
            output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

    Friend Function GetField(ByVal s As XmlSplitter, ByVal name As String) As Object
        Return GetType(XmlSplitter).GetField(name, Members).GetValue(s)
    End Function

    Friend Sub SetField(ByVal s As XmlSplitter, ByVal name As String, ByVal value As Object)
        GetType(XmlSplitter).GetField(name, Members).SetValue(s, value)
    End Sub

    Friend Function [Call](ByVal s As XmlSplitter, ByVal name As String, ParamArray args As Object()) As Object
        Return GetType(XmlSplitter).GetMethod(name, Members).Invoke(s, args)
    End Function

    ''' <summary>
    ''' A licensed splitter (set through reflection) that parses args and, where that leaves no
    ''' error, takes Execute's steps: the include file, the base name, the encoding and the split.
    ''' Returns XmlSplitter.ErrorCode.
    ''' </summary>
    Friend Function Behind(ByVal dir As String, ParamArray args As String()) As Integer
        Dim s As New XmlSplitter()
        s.LoadLimits()
        XmlSplitter.ErrorCode = 0
        SetField(s, "licensedUser", True)
        Dim current As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = dir
        Try
            [Call](s, "ParseArguments", New Object() {args})
            If XmlSplitter.ErrorCode <> 0 Then Return XmlSplitter.ErrorCode
            If GetField(s, "insertFileName") <> "" AndAlso GetField(s, "nsSearchStringIn") <> "" Then [Call](s, "CreateIncludeFile")
            If GetField(s, "insertFileName") <> "" Then SetField(s, "insertText", [Call](s, "ReadInsertFile"))
            Dim output As New FileInfo(GetField(s, "outputFile"))
            SetField(s, "baseName", output.Name.Replace(output.Extension, ""))
            If Not GetField(s, "encodingWasPassed") Then [Call](s, "SetEncodingFromFile", GetField(s, "xmlFileName"))
            [Call](s, New String() {"", "SplitByFrequency", "SplitByElementName", "SplitByAttributeValue", "SplitByNamespace", "SplitByNodeType"}(GetField(s, "_splitMethod")))
            Return XmlSplitter.ErrorCode
        Finally
            Environment.CurrentDirectory = current
        End Try
    End Function

    ''' <summary>The numbered output files in dir whose names start with name, in number order.</summary>
    Friend Function Outputs(ByVal dir As String, ByVal name As String) As String()
        Dim files As New List(Of String)
        Dim n As Integer = 1
        Do While File.Exists(Path.Combine(dir, name & n & ".xml"))
            files.Add(File.ReadAllText(Path.Combine(dir, name & n & ".xml")))
            n += 1
        Loop
        Return files.ToArray()
    End Function
End Module
