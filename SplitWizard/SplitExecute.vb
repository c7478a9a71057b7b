Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.ComponentModel


''' <summary>
''' Runs one split of xmlfile into numbered output files on a BackgroundWorker. The settings are
''' Friend Shared fields set before Start and kept between runs. A split itself changes header,
''' thresholdElement, fileToInclude, fileToAppend, outputFile and xmlEncoding.
''' </summary>
Class SplitExecute
    Private _splitOption As Int32 = 1
    Private GenTxt As String = "<!--Created With XmlSplit (this appears in Trial Version only)-->"
    ''' <summary>
    ''' AddFileNode writes a trial marker after every this many counted nodes.
    ''' </summary>
    Private TrialCounter As Int32 = 100
    Private rnd As New Random

    Private _fileCounter As Int32
    Private _elementCount As Int32
    Private getXMLDec As Boolean
    Private _writer As StreamWriter
    Private reader As XmlTextReader
    Private getHeader As Boolean
    Private _fileIncrementer As Int32
    Private _currElementNum As Int32
    Private _elementNumCounter As Int32
    Private _cancelDialog As CancelDialog
    Private statusStrip As StatusStrip

    Friend Shared WriteBOM As Boolean = False
    Friend Shared anyOfContainsText As String = String.Empty
    Friend Shared attrName As String = String.Empty
    Friend Shared nThElement As Int32 = 0
    Friend Shared fileToInclude As String = String.Empty
    Friend Shared thresholdElement As String = String.Empty
    Friend Shared includeFile As String = String.Empty
    Friend Shared appendFile As String = String.Empty
    Friend Shared fileToAppend As String = String.Empty
    Friend Shared elementDepth As Int32 = 1
    Friend Shared elementName As String = String.Empty
    Friend Shared xmlfile As String = String.Empty
    Friend Shared xmlEncoding As Encoding = Encoding.UTF8
    Friend Shared xmlEncodingOption As String = String.Empty
    Friend Shared outputFile As String = String.Empty
    Friend Shared rootElement As String = String.Empty
    Friend Shared rootName As String = String.Empty
    Friend Shared rootEndTag As String = String.Empty
    Friend Shared doctypeIndex As Int32 = 0
    Friend Shared header As String = String.Empty
    Friend Shared bw As BackgroundWorker = Nothing
    Friend Shared splitCancelled As Boolean = False
    Friend Shared nodeTypes As New List(Of String)


    Private _baseOutputFile As String = String.Empty
    Private _fileNoExt As String = String.Empty
    Private _doctypeText As String = String.Empty


    Public Sub Start(ByVal _splitOption As Integer, ByVal _statusStrip1 As StatusStrip)

        Me._splitOption = _splitOption
        statusStrip = _statusStrip1
        Me.Split()

    End Sub


    ''' <summary>
    ''' The encoding is checked first, so nothing is created or shown when the source encoding is
    ''' rejected. The output name, include text and append text are all fixed here, before the
    ''' worker reads them.
    ''' </summary>
    Private Sub Split()

        ' keep track of the root name so that the root element start and end tags can be added
        rootName = rootElement

        ' FindDocType is also used to validate the encoding
        Dim bhasError As Boolean = False
        FindDocType(bhasError)

        If bhasError = True Then
            ' the encoding is something other than utf-8, utf-16 or iso-8859-1
            Exit Sub
        End If

        'get the encoding option out of the xmlEncodingOption (has "1 - 4 number")
        If Not String.IsNullOrEmpty(xmlEncodingOption) Then
            If xmlEncodingOption = "1" Then
                xmlEncoding = Encoding.UTF8
            ElseIf xmlEncodingOption = "2" Then
                xmlEncoding = Encoding.Unicode
            ElseIf xmlEncodingOption = "3" Then
                xmlEncoding = Encoding.GetEncoding("iso-8859-1")
            ElseIf xmlEncodingOption = "4" Then
                xmlEncoding = Encoding.BigEndianUnicode
            End If
        End If

        ' get the filename and extension of the output file
        Dim ext As String = String.Empty
        ' For example, "C:\out\part.xml" gives "part" and ".xml". When the file does not exist it
        ' is briefly created and then deleted, so an invalid or unwritable path throws here,
        ' before any dialog or worker starts.
        If File.Exists(outputFile) Then
            _fileNoExt = New FileInfo(outputFile).Name
            ext = New FileInfo(outputFile).Extension
        Else
            ' file doesn't exist yet...
            Using writer As New StreamWriter(outputFile, False)

                _fileNoExt = New FileInfo(outputFile).Name
                ext = New FileInfo(outputFile).Extension

                writer.Close()
            End Using

            ' delete the file that was just created
            If File.Exists(outputFile) Then File.Delete(outputFile)
        End If

        ' get file extension out of the filename
        If Not String.IsNullOrEmpty(ext) Then _fileNoExt = _fileNoExt.Replace(ext, "")
        ' An output name without a dot is numbered as a whole: "C:\out\part" gives "C:\out\part1".
        _baseOutputFile = outputFile

        ' get the "include" file text
        If File.Exists(includeFile) Then
            fileToInclude = ReadIncludeFile()
        End If

        ' Get the append file text.
        If File.Exists(appendFile) Then
            fileToAppend = ReadAppendFile()
        End If

        ' change the status strip displays to "counting" mode
        statusStrip.Items("FilenameLabel").Text = New FileInfo(xmlfile).Name
        statusStrip.Items("fragCounter").Text = "Files Created:"
        statusStrip.Items("ElementLabel").Visible = True

        ' show the cancel dialog
        splitCancelled = False
        _cancelDialog = New CancelDialog
        _cancelDialog.Show()
        _cancelDialog.Refresh()

        'create a background worker that will do the splitting...
        'and will allow the main form to respond to user actions
        bw = Nothing
        bw = New BackgroundWorker
        bw.WorkerReportsProgress = True
        bw.WorkerSupportsCancellation = True


        'here you define background worker methods
        AddHandler bw.ProgressChanged, AddressOf progress_changed
        AddHandler bw.RunWorkerCompleted, AddressOf worker_completed
        AddHandler bw.DoWork, AddressOf start_work

        ' Returns at once. The split runs on the worker, and worker_completed handles the end on
        ' the thread that started it.
        bw.RunWorkerAsync()

    End Sub

    ''' <summary>
    ''' Errors take priority over cancellation, and the success message shows only when neither
    ''' applies. start_work never sets e.Result. _elementNumCounter holds the number of the last
    ''' file, which equals the number of files created.
    ''' </summary>
    Private Sub worker_completed(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        'close the cancel dialog
        _cancelDialog.Close()
        If Not e.Error Is Nothing Then
            MessageBox.Show(e.Error.Message)
        ElseIf e.Error Is Nothing AndAlso splitCancelled Then
            MessageBox.Show("Cancelled.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf e.Error Is Nothing AndAlso e.Result Is Nothing Then
            MessageBox.Show("Done. " & _elementNumCounter.ToString & " files created.")

            ' update the splits count
            Dim splitsInt As Int32 = IntroForm.GetSplitCount()
            splitsInt += 1
            IntroForm.SaveSplitCount(splitsInt)

        End If

        statusStrip.Items("ElementLabel").Visible = False

        bw = Nothing
        ' reset the counters
        _currElementNum = 0
        _fileIncrementer = 0

    End Sub
    ''' <summary>
    ''' The value passed to ReportProgress is ignored. The text comes from _fileCounter, which the
    ''' worker updates.
    ''' </summary>
    Private Sub progress_changed(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)

        ' update status strip with file number (which is _fileCounter)
        statusStrip.Items("fragCounter").Text = "Files created: " & _fileCounter.ToString

    End Sub
    ''' <summary>
    ''' Options 1 to 5 map to element count, depth, attribute value, namespace and node type. Any
    ''' other value runs no split.
    ''' </summary>
    Private Sub start_work(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)

        Try
            Select Case _splitOption

                Case 1
                    SplitByElement(sender, e)
                Case 2
                    SplitByDepth(sender, e)
                Case 3
                    SplitByUniqueValue(sender, e)
                Case 4
                    SplitByNamespace(sender, e)
                Case 5
                    SplitByNode(sender, e)
            End Select
        Finally
            ' A split that fails part way still releases the source and the current output file.
            If reader IsNot Nothing Then reader.Close()
            If _writer IsNot Nothing Then _writer.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Starts a new file after every nThElement elements at elementDepth whose name matches
    ''' elementName. For example, with nThElement = 3 and five matching elements, file 1 gets
    ''' elements 1 to 3 and file 2 gets elements 4 and 5. nThElement must be at least 1: zero makes
    ''' Mod throw on the second match, and the error ends the worker.
    ''' </summary>
    Private Sub SplitByElement(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)

        '************************************************************************** 
        ' splits by elementName that is at elementDepth
        ' (eg: <Customer> with elementDepth of 2 is at level 2)
        ' <Customer> children elements can be at elementDepth + 1,etc... 
        ' the root of the <Customer> element is at elementDepth -1.
        '************************************************************************** 

        _elementCount = 0

        ' if a header exists in the xml...this will be checked for when the file is output
        If Not String.IsNullOrEmpty(header) Then
            getHeader = True
            header = String.Empty
        End If

        _fileCounter = 0
        _fileIncrementer = 1
        _currElementNum = 0
        _elementNumCounter = 1

        ' Output names get the file number inserted before the last dot. For example,
        ' "C:\out\part.xml" becomes "C:\out\part1.xml".
        If outputFile.IndexOf(".") > 0 Then
            outputFile = outputFile.Insert(outputFile.LastIndexOf("."), _elementNumCounter.ToString)
        Else
            outputFile = _baseOutputFile & _elementNumCounter.ToString
        End If

        ' create writer
        CreateWriter(outputFile)


        ' append include file info to the file...so:
        ' process declaration, include file and then doctype
        AppendIncludeInfo()

        ' open a reader and write the output file
        reader = New XmlTextReader(xmlfile, New NoOpNameTable)
        reader.Namespaces = False
        reader.ProhibitDtd = False
        reader.XmlResolver = Nothing
        reader.Namespaces = False
        ' After a ReadSubtree reader is closed, the main reader rests on the end of that subtree.
        ' Continue While then moves the next Read past it, so the copied nodes are never handled
        ' twice.
        While Not reader.EOF AndAlso (splitCancelled = False)

            reader.Read()

            ' The first depth-1 element is treated as a header. It is copied into file 1, and
            ' AddFileNode also collects it into header, which AddHeaderInfo repeats at the top of
            ' every later file. The incoming header value only switches this on and is cleared
            ' before use.
            If getHeader AndAlso reader.NodeType = XmlNodeType.Element AndAlso reader.Depth = 1 Then
                ' get the header
                AddFileNode(_writer, reader.ReadSubtree)
                getHeader = False
                Continue While
            ElseIf Not (thresholdElement = String.Empty) AndAlso (reader.Name <> thresholdElement) Then
                Continue While
            End If
            thresholdElement = String.Empty

            If reader.NodeType = XmlNodeType.Element AndAlso reader.Depth = elementDepth Then

                ' An empty elementName matches every element at elementDepth.
                If String.IsNullOrEmpty(elementName) OrElse (Not String.IsNullOrEmpty(elementName) AndAlso reader.Name = elementName) Then

                    ' count the elements
                    If _currElementNum > 0 AndAlso _currElementNum Mod nThElement = 0 Then

                        ' Add root element END tag (if it exists)
                        If Not String.IsNullOrEmpty(rootName) Then
                            _writer.Write("</" & rootEndTag & ">")
                        End If

                        ' add the append file contents
                        If Not String.IsNullOrEmpty(fileToAppend) Then
                            _writer.Write(fileToAppend)
                        End If

                        ' write the trial message
                        If (Not SplitDialog.IsRegistered) Then
                            WriteTrialMsg()
                        End If

                        ' flush and close the current writer
                        _writer.Flush()
                        _writer.Close()

                        ' increment file number
                        _fileIncrementer += 1

                        ' increment the output file
                        outputFile = outputFile.Replace(_fileNoExt & _elementNumCounter.ToString & ".", _fileNoExt & ".")
                        ' The current number is removed by matching name plus number plus dot, and
                        ' the next number is inserted. For example, "part1.xml" becomes "part.xml"
                        ' and then "part2.xml". This only works while _fileNoExt matches the name
                        ' part of outputFile.
                        _elementNumCounter += 1

                        If outputFile.IndexOf(".") > 0 Then
                            outputFile = outputFile.Insert(outputFile.LastIndexOf("."), _elementNumCounter.ToString)
                        Else
                            outputFile = _baseOutputFile & _elementNumCounter.ToString
                        End If

                        ' create writer
                        CreateWriter(outputFile)

                        ' add include file, doctype and root element
                        AppendIncludeInfo()

                        ' add header info
                        AddHeaderInfo()

                        ' write the trial message
                        WriteTrialMsg()

                        'update statusbar for progress
                        _fileCounter += 1
                        bw.ReportProgress(1)

                    End If

                    ' write the xmlfrag
                    AddFileNode(_writer, reader.ReadSubtree)
                    _currElementNum += 1
                    Continue While

                End If
            End If

            ' Children of the root that do not match elementName are still copied when
            ' elementDepth is 1. They also raise _currElementNum, so they count toward nThElement.
            If reader.NodeType = XmlNodeType.Element AndAlso reader.Depth = 1 AndAlso elementDepth = 1 Then
                ' get the children of the root
                AddFileNode(_writer, reader.ReadSubtree)
                _currElementNum += 1

            ElseIf (reader.NodeType <> XmlNodeType.Element AndAlso reader.Depth = 1) OrElse _
            reader.Depth = 0 AndAlso Not (reader.NodeType = XmlNodeType.Element OrElse _
            reader.NodeType = XmlNodeType.EndElement OrElse reader.NodeType = XmlNodeType.XmlDeclaration OrElse _
            reader.NodeType = XmlNodeType.EntityReference) OrElse (reader.NodeType = XmlNodeType.EntityReference) Then
                ' write other nodes like processing instructions and comments
                WriteMisc(reader.NodeType, reader.Value)
            End If

        End While
        ' Close the reader
        reader.Close()

        ' Add the root element END tag to the output file (if it exists)
        If Not String.IsNullOrEmpty(rootName) Then

            _writer.Write("</" & rootEndTag & ">")

            ' write the trial message
            WriteTrialMsg()
        End If


        ' add the append file contents
        If Not String.IsNullOrEmpty(fileToAppend) Then
            _writer.Write(fileToAppend)
        End If


        ' Close the final writer
        _writer.Flush()
        _writer.Close()

        _fileCounter += 1
        bw.ReportProgress(1)

    End Sub
    ''' <summary>
    ''' Markup is rebuilt from the parsed nodes instead of copying source bytes. Text and attribute
    ''' values are therefore escaped again, and only the node types listed below produce output.
    ''' </summary>
    Private Sub AddFileNode(ByVal wr As StreamWriter, ByVal fragReader As XmlReader)

        Dim sOutput As String = String.Empty
        Dim sbAttrs As StringBuilder = New StringBuilder
        Dim sTagEnd As String = String.Empty
        Dim whitespace As String = String.Empty

        While fragReader.Read AndAlso (splitCancelled = False)

            ' whitespace can be returned as child node(s) of an element,
            ' you can get multiple children of type Whitespace in succession.
            If fragReader.NodeType = XmlNodeType.Whitespace Then
                whitespace &= fragReader.Value
                Continue While
            End If

            sOutput = String.Empty
            sbAttrs.Length = 0
            Dim quote As String = "'"
            Select Case fragReader.NodeType
                Case XmlNodeType.Element
                    ' for start node with child nodes...handle attributes as well
                    If fragReader.IsEmptyElement Then
                        sTagEnd = " />"
                    Else
                        sTagEnd = ">"
                    End If
                    ' Attributes go into sbAttrs and are written after sOutput. For example, <a
                    ' x="1"/> becomes "<a " plus `x="1" />`. The trailing space after the last
                    ' attribute is removed before the tag end is added.
                    sOutput = "<" & fragReader.Name & If(fragReader.HasAttributes, " ", sTagEnd)
                    If fragReader.HasAttributes Then
                        ' If there are attributes, add them onto the name.
                        fragReader.MoveToFirstAttribute()
                        Do
                            ' The source's quote character is kept. Text parts of the value are
                            ' escaped again, and entity references are written back as &name;
                            ' without being expanded.
                            quote = fragReader.QuoteChar.ToString
                            sbAttrs.Append(fragReader.Name & "=" & quote)
                            ' Add value of attribute--with entities if there are any
                            While fragReader.ReadAttributeValue
                                Select Case fragReader.NodeType
                                    Case XmlNodeType.Text
                                        sbAttrs.Append(MakeEntities(fragReader.Value))
                                    Case XmlNodeType.EntityReference
                                        sbAttrs.Append("&" & fragReader.Name & ";")
                                End Select
                            End While
                            sbAttrs.Append(quote & " ")
                        Loop While fragReader.MoveToNextAttribute()
                    End If
                    If sbAttrs.Length > 0 Then sbAttrs.Remove(sbAttrs.Length - 1, 1)
                    If sbAttrs.Length > 0 Then sbAttrs.Append(sTagEnd)
                Case XmlNodeType.Text
                    sOutput = fragReader.Value
                    sOutput = MakeEntities(sOutput)
                Case XmlNodeType.EndElement
                    sOutput = "</" & fragReader.Name & ">"
                Case XmlNodeType.CDATA
                    sOutput = "<![CDATA[" & fragReader.Value & "]]>"
                Case XmlNodeType.ProcessingInstruction
                    sOutput = "<?" & fragReader.Name & " " & fragReader.Value & "?>"
                Case XmlNodeType.Comment
                    sOutput = "<!--" & fragReader.Value & "-->"
                Case XmlNodeType.XmlDeclaration
                    sOutput = "<?xml " & fragReader.Value & "?>"
                Case XmlNodeType.EntityReference
                    sOutput = "&" & fragReader.Name & ";"
                ' These types produce no output, so any pending whitespace carries over to the
                ' next node that does.
                Case XmlNodeType.Attribute
                Case XmlNodeType.Entity
                Case XmlNodeType.EndEntity
            End Select

            ' Write the node 
            If Not String.IsNullOrEmpty(sOutput) Then

                wr.Write(whitespace & sOutput & Convert.ToString(sbAttrs))
                ' getHeader is only True while a split method copies the header subtree, so only
                ' those nodes are collected into header.
                If getHeader = True Then
                    header = header & whitespace & sOutput & Convert.ToString(sbAttrs)
                End If
                whitespace = String.Empty
                ' write the trial message after every TrialCounter elements
                If Not SplitDialog.IsRegistered AndAlso Not (fragReader.NodeType = XmlNodeType.Whitespace) And _
                    Not (fragReader.NodeType = XmlNodeType.Text) And Not (fragReader.NodeType = XmlNodeType.EndElement) Then
                    _elementCount += 1
                    If _elementCount Mod TrialCounter = 0 Then
                        WriteTrialMsg()
                    End If
                End If
            End If

        End While

        ' close the reader
        fragReader.Close()


    End Sub

    ''' <summary>
    ''' Starts a new file whenever the local name of the element at elementDepth differs from the
    ''' previous one at that depth. Runs are not grouped: the sequence A, A, B, A gives three files,
    ''' [A, A], [B] and [A]. elementName and nThElement play no part in this option.
    ''' </summary>
    Private Sub SplitByDepth(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)

        '************************************************************************** 
        ' split by depth
        '************************************************************************** 

        _elementCount = 0

        Dim previousElementName As String = String.Empty
        ' if a header exists in the xml...this will be checked for when the file is output
        If Not String.IsNullOrEmpty(header) Then
            getHeader = True
            header = String.Empty
        End If

        _fileCounter = 0

        _currElementNum = 0
        _fileIncrementer = 1
        _elementNumCounter = 1

        If outputFile.IndexOf(".") > 0 Then
            outputFile = outputFile.Insert(outputFile.LastIndexOf("."), _elementNumCounter.ToString)
        Else
            outputFile = _baseOutputFile & _elementNumCounter.ToString
        End If

        ' create writer
        CreateWriter(outputFile)

        ' append include file info to the file...so:
        ' process declaration, include file and then doctype
        AppendIncludeInfo()

        reader = New XmlTextReader(xmlfile, New NoOpNameTable)
        reader.Namespaces = False
        reader.ProhibitDtd = False
        reader.XmlResolver = Nothing
        While Not reader.EOF AndAlso (splitCancelled = False)

            reader.Read()

            If getHeader AndAlso reader.NodeType = XmlNodeType.Element AndAlso reader.Depth = 1 Then
                ' get the header
                AddFileNode(_writer, reader.ReadSubtree)
                getHeader = False
                Continue While
            ElseIf Not (thresholdElement = String.Empty) AndAlso (reader.Name <> thresholdElement) Then
                Continue While
            End If
            thresholdElement = String.Empty

            If reader.NodeType = XmlNodeType.Element AndAlso reader.Depth = elementDepth Then

                ' if this is a new element, create another file
                If reader.LocalName <> previousElementName Then

                    If previousElementName <> String.Empty Then

                        ' close the previous file...only if it isn't a new file
                        ' Add the root element END tag to the output file (if it exists)
                        If Not String.IsNullOrEmpty(rootEndTag) Then
                            _writer.Write("</" & rootEndTag & ">")
                        End If

                        ' add the append file contents
                        If Not String.IsNullOrEmpty(fileToAppend) Then
                            _writer.Write(fileToAppend)
                        End If

                        ' write the trial message
                        If (Not SplitDialog.IsRegistered) Then
                            WriteTrialMsg()
                        End If

                        ' flush and close the current writer
                        _writer.Flush()
                        _writer.Close()

                        ' increment file number
                        _fileIncrementer += 1

                        ' increment the output file
                        outputFile = outputFile.Replace(_fileNoExt & _elementNumCounter.ToString & ".", _fileNoExt & ".")
                        _elementNumCounter += 1

                        ' create num filename
                        If outputFile.IndexOf(".") > 0 Then
                            outputFile = outputFile.Insert(outputFile.LastIndexOf("."), _elementNumCounter.ToString)
                        Else
                            outputFile = _baseOutputFile & _elementNumCounter.ToString
                        End If

                        ' create writer
                        CreateWriter(outputFile)

                        ' add include file, doctype and root element
                        AppendIncludeInfo()

                        ' add header info
                        AddHeaderInfo()

                        ' write the trial message
                        WriteTrialMsg()

                        'update statusbar for progress
                        _fileCounter += 1
                        bw.ReportProgress(1)

                    End If ' end previousElementName <> String.Empty

                    ' The name is recorded after the first file switch check. The very first
                    ' element at elementDepth therefore only sets the name and stays in file 1.
                    previousElementName = reader.LocalName

                End If

                ' add the file node
                AddFileNode(_writer, reader.ReadSubtree)

            ElseIf reader.NodeType = XmlNodeType.Element AndAlso reader.Depth = 1 AndAlso _
            elementDepth = 1 Then
                ' get the children of the root
                AddFileNode(_writer, reader.ReadSubtree)
                _currElementNum += 1

            ElseIf (reader.NodeType <> XmlNodeType.Element AndAlso reader.Depth = 1) OrElse _
            reader.Depth = 0 AndAlso Not (reader.NodeType = XmlNodeType.Element OrElse _
            reader.NodeType = XmlNodeType.EndElement OrElse reader.NodeType = XmlNodeType.XmlDeclaration OrElse _
            reader.NodeType = XmlNodeType.EntityReference) OrElse (reader.NodeType = XmlNodeType.EntityReference) Then
                ' write other nodes like processing instructions and comments
                WriteMisc(reader.NodeType, reader.Value)

            End If

        End While
        ' Close the reader
        reader.Close()

        ' Add the root element END tag to the output file (if it exists)
        If Not String.IsNullOrEmpty(rootName) Then
            _writer.Write("</" & rootEndTag & ">")
            WriteTrialMsg()
        End If


        ' add the append file contents
        If Not String.IsNullOrEmpty(fileToAppend) Then
            _writer.Write(fileToAppend)
        End If


        ' Close the final writer
        _writer.Close()
        _fileCounter += 1
        bw.ReportProgress(1)

    End Sub

    ''' <summary>
    ''' Starts a new file when the value of attrName changes between consecutive elements at
    ''' elementDepth. Elements where the attribute is missing or empty stay in the current file and
    ''' leave the last value as it was. For example, the values x, x, none, y, x give the files [x,
    ''' x, none], [y] and [x].
    ''' </summary>
    Private Sub SplitByUniqueValue(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)

        '************************************************************************** 
        ' splits by attrName at elementDepth
        '************************************************************************** 

        _elementCount = 0
        If Not String.IsNullOrEmpty(header) Then
            getHeader = True
            header = String.Empty
        End If

        Dim prevAttrVal As String = String.Empty
        _fileCounter = 0
        _fileIncrementer = 1
        _currElementNum = 0
        _elementNumCounter = 1

        If outputFile.IndexOf(".") > 0 Then
            outputFile = outputFile.Insert(outputFile.LastIndexOf("."), _elementNumCounter.ToString)
        Else
            outputFile = _baseOutputFile & _elementNumCounter.ToString
        End If

        ' create writer
        CreateWriter(outputFile)

        ' append include file info to the file...so:
        ' process declaration, include file and then doctype
        AppendIncludeInfo()

        reader = New XmlTextReader(xmlfile)
        reader.Namespaces = False
        reader.ProhibitDtd = False
        reader.XmlResolver = Nothing
        While Not reader.EOF AndAlso (splitCancelled = False)

            reader.Read()

            If getHeader AndAlso reader.NodeType = XmlNodeType.Element AndAlso reader.Depth = 1 Then
                ' get the header
                AddFileNode(_writer, reader.ReadSubtree)
                getHeader = False
                Continue While
            ElseIf Not (thresholdElement = String.Empty) AndAlso (reader.Name <> thresholdElement) Then
                Continue While
            End If
            thresholdElement = String.Empty

            If reader.NodeType = XmlNodeType.Element AndAlso reader.Depth = elementDepth Then

                Dim attrVal As String = reader.GetAttribute(attrName)
                ' when the attribute value is different, we need to create a new file
                If Not String.IsNullOrEmpty(attrVal) AndAlso (attrVal <> prevAttrVal AndAlso prevAttrVal <> String.Empty) Then

                    ' Add the root element END tag to the output file (if it exists)
                    If _elementNumCounter >= 0 Then
                        If Not String.IsNullOrEmpty(rootName) Then
                            _writer.Write("</" & rootEndTag & ">")
                        End If

                        ' add the append file contents
                        If Not String.IsNullOrEmpty(fileToAppend) Then
                            _writer.Write(fileToAppend)
                        End If

                        ' write the trial message
                        If (Not SplitDialog.IsRegistered) Then
                            WriteTrialMsg()
                        End If

                        ' flush and close the current writer
                        _writer.Flush()
                        _writer.Close()
                    End If
                    _fileIncrementer += 1
                    outputFile = outputFile.Replace(_fileNoExt & _elementNumCounter.ToString & ".", _fileNoExt & ".")
                    _elementNumCounter += 1

                    If outputFile.IndexOf(".") > 0 Then
                        outputFile = outputFile.Insert(outputFile.LastIndexOf("."), _elementNumCounter.ToString)
                    Else
                        outputFile = _baseOutputFile & _elementNumCounter.ToString
                    End If

                    ' create writer
                    CreateWriter(outputFile)

                    ' add include file, doctype and root element
                    AppendIncludeInfo()

                    ' add header info
                    AddHeaderInfo()

                    ' write the trial message
                    WriteTrialMsg()

                    ' increment counters 
                    _fileCounter += 1
                    bw.ReportProgress(1)

                End If

                AddFileNode(_writer, reader.ReadSubtree)
                If Not String.IsNullOrEmpty(attrVal) Then prevAttrVal = attrVal

            ElseIf reader.NodeType = XmlNodeType.Element AndAlso reader.Depth = 1 AndAlso _
            elementDepth = 1 Then
                ' get the children of the root
                AddFileNode(_writer, reader.ReadSubtree)
                _currElementNum += 1

            ElseIf (reader.NodeType <> XmlNodeType.Element AndAlso reader.Depth = 1) OrElse _
            reader.Depth = 0 AndAlso Not (reader.NodeType = XmlNodeType.Element OrElse _
            reader.NodeType = XmlNodeType.EndElement OrElse reader.NodeType = XmlNodeType.XmlDeclaration OrElse _
            reader.NodeType = XmlNodeType.EntityReference) OrElse (reader.NodeType = XmlNodeType.EntityReference) Then
                ' write other nodes like processing instructions and comments
                WriteMisc(reader.NodeType, reader.Value)


            End If
        End While
        ' Close the reader
        reader.Close()

        ' Add the root element END tag to the output file (if it exists)
        If Not String.IsNullOrEmpty(rootName) Then
            _writer.Write("</" & rootEndTag & ">")
            WriteTrialMsg()
        End If


        ' add the append file contents
        If Not String.IsNullOrEmpty(fileToAppend) Then
            _writer.Write(fileToAppend)
        End If


        ' Close the final writer
        _writer.Close()

        _fileCounter += 1
        bw.ReportProgress(1)


    End Sub

    ''' <summary>
    ''' Namespaces stays at the reader's default (enabled) here, unlike the other options, because
    ''' the split depends on reader.NamespaceURI being resolved.
    ''' </summary>
    Private Sub SplitByNamespace(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)

        '************************************************************************** 
        ' splits when the namespace of the element at elementDepth changes
        '************************************************************************** 

        Dim prevNamespace As String = String.Empty
        If Not String.IsNullOrEmpty(header) Then
            getHeader = True
            header = String.Empty
        End If

        _fileCounter = 0
        _fileIncrementer = 1
        _currElementNum = 0
        _elementNumCounter = 1

        If outputFile.IndexOf(".") > 0 Then
            outputFile = outputFile.Insert(outputFile.LastIndexOf("."), _elementNumCounter.ToString)
        Else
            outputFile = _baseOutputFile & _elementNumCounter.ToString
        End If

        ' create writer
        CreateWriter(outputFile)

        ' append include file info to the file...so:
        ' process declaration, include file and then doctype
        AppendIncludeInfo()

        reader = New XmlTextReader(xmlfile)
        reader.ProhibitDtd = False
        reader.XmlResolver = Nothing
        While Not reader.EOF AndAlso (splitCancelled = False)

            reader.Read()

            If getHeader AndAlso reader.NodeType = XmlNodeType.Element AndAlso reader.Depth = 1 Then
                ' get the header
                AddFileNode(_writer, reader.ReadSubtree)
                getHeader = False
                Continue While
            ElseIf Not (thresholdElement = String.Empty) AndAlso (reader.Name <> thresholdElement) Then
                Continue While
            End If
            thresholdElement = String.Empty

            If reader.NodeType = XmlNodeType.Element Then

                ' The root's own namespace becomes the starting value, so children in the root's
                ' namespace do not trigger a split. For example, with a root in "a" and children
                ' in a, a, b, a, the files are [a, a], [b] and [a]. Elements with no namespace
                ' never trigger a split.
                If reader.Depth = 0 AndAlso Not String.IsNullOrEmpty(reader.NamespaceURI) Then
                    ' the namespace of the root element
                    prevNamespace = reader.NamespaceURI
                ElseIf Not String.IsNullOrEmpty(reader.NamespaceURI) AndAlso reader.NamespaceURI <> prevNamespace AndAlso reader.Depth = elementDepth Then
                    ' a new namespace, so create another file
                    prevNamespace = reader.NamespaceURI

                    ' Add the root element END tag to the output file (if it exists)
                    If Not String.IsNullOrEmpty(rootName) Then
                        _writer.Write("</" & rootEndTag & ">")
                    End If

                    ' add the append file contents
                    If Not String.IsNullOrEmpty(fileToAppend) Then
                        _writer.Write(fileToAppend)
                    End If

                    ' write the trial message
                    If (Not SplitDialog.IsRegistered) Then
                        WriteTrialMsg()
                    End If

                    ' flush and close the current writer
                    _writer.Flush()
                    _writer.Close()

                    ' increment the output file
                    _fileIncrementer += 1
                    outputFile = outputFile.Replace(_fileNoExt & _elementNumCounter.ToString & ".", _fileNoExt & ".")
                    _elementNumCounter += 1

                    If outputFile.IndexOf(".") > 0 Then
                        outputFile = outputFile.Insert(outputFile.LastIndexOf("."), _elementNumCounter.ToString)
                    Else
                        outputFile = _baseOutputFile & _elementNumCounter.ToString
                    End If

                    ' create writer
                    CreateWriter(outputFile)

                    ' add include file, doctype and root element
                    AppendIncludeInfo()

                    ' add header info
                    AddHeaderInfo()

                    ' write the trial message
                    WriteTrialMsg()

                    ' increment counters 
                    _fileCounter += 1
                    bw.ReportProgress(1)

                End If

                ' add the file node and increment the element counter; elements above elementDepth
                ' are read into, so that the elements at elementDepth are examined
                If reader.Depth > 0 AndAlso reader.Depth >= elementDepth Then
                    AddFileNode(_writer, reader.ReadSubtree)
                    _currElementNum += 1
                End If

                If prevNamespace = String.Empty AndAlso Not String.IsNullOrEmpty(reader.NamespaceURI) Then
                    prevNamespace = reader.NamespaceURI
                End If

            ElseIf (reader.NodeType <> XmlNodeType.Element AndAlso reader.Depth = 1) OrElse _
            reader.Depth = 0 AndAlso Not (reader.NodeType = XmlNodeType.Element OrElse _
            reader.NodeType = XmlNodeType.EndElement OrElse reader.NodeType = XmlNodeType.XmlDeclaration) OrElse _
            (reader.NodeType = XmlNodeType.EntityReference) Then
                ' write other nodes like processing instructions and comments
                WriteMisc(reader.NodeType, reader.Value)
            End If
        End While
        ' Close the reader
        reader.Close()

        ' Add the root element END tag to the output file (if it exists)
        If Not String.IsNullOrEmpty(rootName) Then
            _writer.Write("</" & rootEndTag & ">")
            WriteTrialMsg()
        End If


        ' add the append file contents
        If Not String.IsNullOrEmpty(fileToAppend) Then
            _writer.Write(fileToAppend)
        End If


        ' Close the final writer
        _writer.Flush()
        _writer.Close()

        _fileCounter += 1

        bw.ReportProgress(1)


    End Sub

    ''' <summary>
    ''' Splits before each direct child of the root whose node type name, such as "Comment" or
    ''' "ProcessingInstruction", is in nodeTypes and whose Value contains anyOfContainsText. Empty
    ''' text matches every node of those types. The matching node becomes the first node of the new
    ''' file.
    ''' </summary>
    Private Sub SplitByNode(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)

        '************************************************************************** 
        ' splits on nodeType
        '************************************************************************** 

        If nodeTypes.Count = 0 Then
            MessageBox.Show("No XML nodetypes selected.", "XMLMax", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            splitCancelled = True
            bw.CancelAsync()
            Exit Sub
        End If

        Dim nsVal As String = anyOfContainsText   'text to check if in the node

        ' if a header exists in the xml...this will be checked for when the file is output
        If Not String.IsNullOrEmpty(header) Then
            getHeader = True
            header = String.Empty
        End If

        _fileCounter = 0
        _fileIncrementer = 1
        _currElementNum = 0
        _elementNumCounter = 1

        If outputFile.IndexOf(".") > 0 Then
            outputFile = outputFile.Insert(outputFile.LastIndexOf("."), _elementNumCounter.ToString)
        Else
            outputFile = _baseOutputFile & _elementNumCounter.ToString
        End If

        ' create writer
        CreateWriter(outputFile)

        ' append include file info to the file...so:
        ' process declaration, include file and then doctype
        AppendIncludeInfo()

        reader = New XmlTextReader(xmlfile, New NoOpNameTable)
        reader.Namespaces = False
        reader.ProhibitDtd = False
        reader.XmlResolver = Nothing
        reader.Namespaces = False
        While Not reader.EOF AndAlso (splitCancelled = False)

            reader.Read()

            If getHeader AndAlso reader.NodeType = XmlNodeType.Element AndAlso reader.Depth = 1 Then
                ' get the header
                AddFileNode(_writer, reader.ReadSubtree)
                getHeader = False
                Continue While
            ElseIf Not (thresholdElement = String.Empty) AndAlso (reader.Name <> thresholdElement) Then
                Continue While
            End If
            thresholdElement = String.Empty

            If reader.Depth = 1 AndAlso nodeTypes.Contains(reader.NodeType.ToString) Then
                ' split only on nodes that contain the text (if any)
                If String.IsNullOrEmpty(nsVal) OrElse reader.Value.Contains(nsVal) Then
                    ' Add the root element END tag to the output file (if it exists)
                    If Not String.IsNullOrEmpty(rootName) Then
                        _writer.Write("</" & rootEndTag & ">")
                    End If

                    ' add the append file contents
                    If Not String.IsNullOrEmpty(fileToAppend) Then
                        _writer.Write(fileToAppend)
                    End If

                    ' write the trial message
                    If (Not SplitDialog.IsRegistered) Then
                        WriteTrialMsg()
                    End If

                    ' flush and close the current writer
                    _writer.Flush()
                    _writer.Close()


                    ' increment file number
                    _fileIncrementer += 1

                    ' increment the output file
                    outputFile = outputFile.Replace(_fileNoExt & _elementNumCounter.ToString & ".", _fileNoExt & ".")

                    _elementNumCounter += 1

                    If outputFile.IndexOf(".") > 0 Then
                        outputFile = outputFile.Insert(outputFile.LastIndexOf("."), _elementNumCounter.ToString)
                    Else
                        outputFile = _baseOutputFile & _elementNumCounter.ToString
                    End If


                    ' create writer
                    CreateWriter(outputFile)

                    ' add include file, doctype and root element
                    AppendIncludeInfo()

                    ' add header info
                    AddHeaderInfo()

                    ' write the trial message
                    WriteTrialMsg()

                    ' add node
                    WriteMisc(reader.NodeType, reader.Value)

                    'update statusbar for progress
                    _fileCounter += 1
                    bw.ReportProgress(1)

                    Continue While
                End If
            End If

            If reader.NodeType = XmlNodeType.Element AndAlso reader.Depth = 1 Then
                ' write all node to preserve structure even though it will not be split
                AddFileNode(_writer, reader.ReadSubtree)
                _currElementNum += 1
            ElseIf (reader.NodeType <> XmlNodeType.Element AndAlso reader.Depth = 1) OrElse _
                         reader.Depth = 0 AndAlso Not (reader.NodeType = XmlNodeType.Element OrElse _
                         reader.NodeType = XmlNodeType.EndElement OrElse reader.NodeType = XmlNodeType.XmlDeclaration) OrElse _
                         (reader.NodeType = XmlNodeType.EntityReference) Then
                ' write other nodes like processing instructions and comments
                WriteMisc(reader.NodeType, reader.Value)
            End If

        End While
        ' Close the reader
        reader.Close()

        ' Add the root element END tag to the output file (if it exists)
        If Not String.IsNullOrEmpty(rootName) Then
            _writer.Write("</" & rootEndTag & ">")
            WriteTrialMsg()
        End If


        ' add the append file contents
        If Not String.IsNullOrEmpty(fileToAppend) Then
            _writer.Write(fileToAppend)
        End If


        ' Close the final writer
        _writer.Flush()
        _writer.Close()
        _fileCounter += 1
        bw.ReportProgress(1)

    End Sub


#Region "--------------- Helper Methods ---------------"


    ''' <summary>
    ''' The processing instruction target and the entity name are read from the shared reader, so
    ''' this must be called while that reader is still on the node being written. Node types without
    ''' a case, such as EndElement and DocumentType, write nothing.
    ''' </summary>
    Private Sub WriteMisc(ByVal nodeType As XmlNodeType, ByVal value As String)

        ' write the misc node to the current file
        Select Case nodeType

            Case XmlNodeType.Text
                _writer.Write(MakeEntities(value))

            Case XmlNodeType.Comment
                _writer.Write("<!--" & value & "-->")

            Case XmlNodeType.CDATA
                _writer.Write("<![CDATA[" & value & "]]>")

            Case XmlNodeType.ProcessingInstruction
                _writer.Write("<?" & reader.Name & " " & value & "?>")

            Case XmlNodeType.Whitespace
                _writer.Write(value)

            Case XmlNodeType.EntityReference
                _writer.Write("&" & reader.Name & ";")
        End Select

    End Sub

    Private Sub CreateWriter(ByVal file As String)

        Try

            ' Encodings are matched by reference with Is, so a branch runs only when xmlEncoding
            ' is the exact instance tested. UTF-8 and UTF-16 get a byte order mark only when
            ' WriteBOM is True.
            If xmlEncoding Is Encoding.UTF8 Then
                _writer = New StreamWriter(file, False, New UTF8Encoding(WriteBOM))
            ElseIf xmlEncoding Is Encoding.Unicode Then
                _writer = New StreamWriter(file, False, New UnicodeEncoding(False, WriteBOM))
            ElseIf xmlEncoding Is Encoding.BigEndianUnicode Then
                _writer = New StreamWriter(file, False, New UnicodeEncoding(True, WriteBOM))
            ElseIf xmlEncoding Is Encoding.GetEncoding("iso-8859-1") Then
                _writer = New StreamWriter(file, False, Encoding.GetEncoding("iso-8859-1"))
                ' write the header here for "iso-8859-1" encoded files
                If Not fileToInclude.Contains("<?xml") Then
                    _writer.WriteLine("<?xml version='1.0' encoding='iso-8859-1' ?>")
                End If
            End If

        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            ' Stop processing if the user chooses a read-only file like the source xml file. What
            ' the split still writes before it stops goes nowhere.
            MessageBox.Show("Unable to create or write to a split file: " & Environment.NewLine & ex.Message)
            _writer = New StreamWriter(Stream.Null)
            splitCancelled = True
            bw.CancelAsync()
        End Try
    End Sub

    ''' <summary>
    ''' Parses rt as an element fragment. The name of the last element read becomes rootName, and
    ''' elements named "ax49g1" are skipped. validateOnly suppresses the error message but not the
    ''' False result.
    ''' </summary>
    Private Function ValidateRoot(ByVal rt As String, ByVal validateOnly As Boolean) As Boolean

        ' checks for illegal xml chars
        ' if it gets past the checks, it is a valid xml
        Dim returnVal As Boolean = True
        Dim readerValidate As XmlTextReader = Nothing
        Try
            readerValidate = New XmlTextReader(rt, XmlNodeType.Element, Nothing)
            readerValidate.Namespaces = False
            While Not readerValidate.EOF
                readerValidate.Read()
                If readerValidate.NodeType = XmlNodeType.Element AndAlso readerValidate.Name <> "ax49g1" Then
                    rootName = readerValidate.Name
                End If
            End While

        Catch ex As XmlException
            returnVal = False
            If validateOnly = False Then
                MessageBox.Show("Illegal character in root. (Do not include markup).", "XMLMax", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Finally
            readerValidate.Close()
        End Try
        Return returnVal
    End Function
    Private Function ReadIncludeFile() As String

        Dim xmlText As String = String.Empty
        Dim reader As New StreamReader(includeFile)
        xmlText = reader.ReadToEnd
        reader.Close()
        ' check if the include file has an xml declaration
        If xmlText.Contains("xml") AndAlso xmlText.Contains("version") Then
            getXMLDec = True
        End If
        Return xmlText
    End Function

    Private Function ReadAppendFile() As String

        Dim reader As New StreamReader(appendFile)
        Dim xmlText As String = reader.ReadToEnd
        reader.Close()

        Return xmlText

    End Function

    ''' <summary>
    ''' Writing order is: include text that holds a declaration, then the DOCTYPE, then the root
    ''' start tag, then include text without a declaration. This keeps any XML declaration from the
    ''' include file as the first thing in the output.
    ''' </summary>
    Private Sub AppendIncludeInfo()

        ' add the "include file" text to the output file
        If (fileToInclude <> String.Empty) AndAlso getXMLDec Then
            _writer.Write(fileToInclude)
        End If

        ' add the doctype to the output file
        If doctypeIndex = 0 OrElse (doctypeIndex = 1 AndAlso _elementNumCounter = 1) Then
            Me.AddDocType()
        End If

        ' Write the root element's start tag to the output file (if it exists)
        If Not String.IsNullOrEmpty(rootElement) Then
            _writer.Write("<" & rootElement & ">")
            WriteTrialMsg()
        End If

        ' add the "include file" text to the output file
        If (fileToInclude <> String.Empty) AndAlso getXMLDec = False Then
            _writer.Write(fileToInclude)
        End If

    End Sub

    ''' <summary>
    ''' The DOCTYPE is looked up in three stages: text cached from an earlier file, then the byte
    ''' scan, then a full parse. When the source has no DOCTYPE, the cache stays empty and both
    ''' searches run again for every new file.
    ''' </summary>
    Private Sub AddDocType()

        If (Not String.IsNullOrEmpty(Me._doctypeText)) Then
            ' use the class text if it is set
            _writer.Write(_doctypeText)
            Exit Sub
        End If

        ' if the doctype hasn't been read yet, read it here.
        ' use stream base method FindDocType
        Using fs As New FileStream(xmlfile, FileMode.Open, FileAccess.Read)
            ' The result is cached so the remaining files reuse it without scanning again.
            Dim docText As String = Me.FindDocType(fs, encoding:=xmlEncoding, byteOff:=0)
            If Not String.IsNullOrEmpty(docText) Then
                _writer.Write(docText)
                Me._doctypeText = docText
                Exit Sub
            End If
        End Using

        'If the other method cannot find a docType, then we'll use this one.... it is slower because it parses the file.
        Dim foundDT As Boolean = False
        ' XmlTextReader reports PUBLIC and SYSTEM identifiers as attributes of the DocumentType
        ' node. With none present, the internal subset is wrapped in brackets. For example, root
        ' "r" with subset "<!ELEMENT r ANY>" gives "<!DOCTYPE r [<!ELEMENT r ANY> ]>".
        Dim rdr As New XmlTextReader(xmlfile)
        Try
            Using rdr
                With rdr
                    rdr.ProhibitDtd = False
                    rdr.XmlResolver = Nothing

                    While Not foundDT AndAlso Not rdr.EOF
                        rdr.Read()
                        Select Case rdr.NodeType
                            Case XmlNodeType.DocumentType
                                Dim subPart As String = String.Empty
                                Dim closing As String = String.Empty
                                If .AttributeCount = 0 Then
                                    subPart = " ["
                                    closing = " ]>"
                                Else
                                    subPart = " "
                                    closing = ">"
                                End If
                                Dim docType As String = "<!DOCTYPE " & .Name & subPart & .Value
                                If .AttributeCount = 0 Then
                                    docType &= closing
                                End If
                                ' This loop gets any attributes on the DOCTYPE line
                                Do While .MoveToNextAttribute
                                    docType &= .Name & " """ & .Value & """ "
                                Loop

                                _writer.Write(docType)
                                Me._doctypeText = docType
                            Case XmlNodeType.Element
                                If .Depth = 0 Then
                                    ' we're past the possibility of a DOCTYPE
                                    foundDT = True
                                End If
                        End Select
                    End While
                    rdr.Close()
                End With
            End Using
        Catch
            ' do nothing....just let processing continue
        Finally
            rdr.Close()
        End Try
    End Sub

    Private Sub AddHeaderInfo()

        ' add the header text to the output file
        If String.IsNullOrEmpty(header) Then Exit Sub
        _writer.Write(header)

    End Sub

    ''' <summary>
    ''' Random digits go in just before the closing "--&gt;". For example, NextDouble 0.25 gives
    ''' "025", and an odd last digit adds a leading tab. Calls are safe to make unconditionally,
    ''' because nothing is written for registered copies.
    ''' </summary>
    Private Sub WriteTrialMsg()

        If (Not SplitDialog.IsRegistered) Then
            Dim random As String = rnd.NextDouble.ToString.Replace(".", "")
            Dim insertMsg As String = GenTxt.Insert(GenTxt.Length - 3, random)

            ' Add a tab when the last digit is 1,3,5,7,9
            If "1,3,5,7,9".Contains(random.Substring(random.Length - 1, 1)) Then
                insertMsg = ControlChars.Tab & insertMsg
            End If

            _writer.Write(insertMsg)
        End If

    End Sub

    ''' <summary>
    ''' Opens the help file from the application folder at the "split" keyword. The new RichTextBox
    ''' only serves as the parent control ShowHelp needs.
    ''' </summary>
    Private Sub SplitExecute_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyCode = Keys.F1 Then
            Dim rtb As New RichTextBox
            Help.ShowHelp(rtb, Application.StartupPath & "\xmlmax.chm", HelpNavigator.KeywordIndex, "split")
            e.Handled = True
        End If

    End Sub


    ''' <summary>
    ''' Reads only up to the root element. It returns whether a DOCTYPE comes before the root and
    ''' sets xmlEncoding from the reader. The encoding limit applies only when a DOCTYPE exists,
    ''' because the byte scan in AddDocType handles only one- and two-byte characters.
    ''' </summary>
    Private Function FindDocType(ByRef hasError As Boolean) As Boolean


        ' use xml text reader to parse the doc for the root element
        Dim docTypeExists As Boolean = False   'if the file has a doctype defined

        Try
            Using readerDTD As New XmlTextReader(xmlfile)
                readerDTD.ProhibitDtd = False
                readerDTD.XmlResolver = Nothing

                ' parse the xml file ....until we get the root element
                While readerDTD.Read
                    If readerDTD.NodeType = XmlNodeType.DocumentType Then
                        docTypeExists = True
                    ElseIf readerDTD.NodeType = XmlNodeType.Element AndAlso readerDTD.Depth = 0 Then
                        ' as soon as we get the root we can get the encoding
                        xmlEncoding = readerDTD.Encoding

                        If xmlEncoding Is Nothing Then
                            xmlEncoding = Encoding.UTF8
                            Exit While
                        End If
                        ' validate the encoding - only utf-8, utf-16, iso-8859-1 when a doctype exists
                        If docTypeExists Then
                            If (xmlEncoding.BodyName <> "utf-8" And xmlEncoding.BodyName <> "utf-16" And xmlEncoding.BodyName <> "iso-8859-1" And Not xmlEncoding.BodyName.ToUpper.StartsWith("UNICODE")) Then
                                MessageBox.Show("utf-8, utf-16 and iso-8859-1 encoding only. This file is: " & xmlEncoding.BodyName, "XmlMax", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                hasError = True
                                Exit While
                            End If
                        End If
                        Exit While
                    End If
                End While
                readerDTD.Close()
            End Using

        Catch ex As Exception
            ' Only exceptions that mention "encoding" stop the split. Any other parse error is
            ' ignored here, and the split goes on.
            If ex.Message.ToLower.Contains("encoding") Then
                MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                hasError = True
            End If
        End Try

        Return docTypeExists

    End Function

    ''' <summary>
    ''' Takes the encoding from the reader at the first element and falls back to UTF-8 when the
    ''' file cannot be parsed that far.
    ''' </summary>
    Private Sub GetEncoding(ByVal sXmlFile As String)

        ' parse the document for the root element
        Using rdr As New XmlTextReader(sXmlFile)
            rdr.ProhibitDtd = False
            rdr.XmlResolver = Nothing
            Try
                While rdr.Read
                    If rdr.NodeType = XmlNodeType.Element Then
                        xmlEncoding = rdr.Encoding
                        Exit While
                    End If
                End While
            Catch ex As XmlException
                xmlEncoding = Encoding.UTF8
            End Try
        End Using

    End Sub
    ''' <summary>
    ''' Ampersands must be replaced before the other characters, or their output would be escaped
    ''' twice. For example, "a&lt;b&amp;c" becomes "a&amp;lt;b&amp;amp;c". Quotes are escaped as
    ''' well, so the result is also valid inside attribute values.
    ''' </summary>
    Private Function MakeEntities(ByVal sIn As String) As String

        ' Make a string safe for XML, substituting the basic XHTML entities
        sIn = sIn.Replace("&", "&amp;") ' Always replace ampersand first
        sIn = sIn.Replace("<", "&lt;")
        sIn = sIn.Replace(">", "&gt;")
        sIn = sIn.Replace("""", "&quot;")
        sIn = sIn.Replace("'", "&apos;")
        Return sIn

    End Function
    ''' <summary>
    ''' Finds the DOCTYPE by scanning raw bytes rather than parsing, and returns its text decoded
    ''' with the given encoding. When no "&lt;!DOCTYPE" is found it returns an empty string. Each
    ''' character is compared as a single byte value. For two-byte encodings, ReadAsciiChar compares
    ''' the second byte of each pair, so the byte the scan starts on decides which half of every
    ''' pair is tested.
    ''' </summary>
    Private Function FindDocType(ByVal fs As FileStream, ByVal encoding As Encoding, ByVal byteOff As Int32) As String

        Dim charSize As Int32 = 1
        If encoding.BodyName = "utf-16" OrElse encoding.BodyName.ToUpper.StartsWith("UNICODE") Then
            charSize = 2
        End If
        Dim sTemp As String = String.Empty
        Dim FoundDT As Boolean = False
        Dim startIndex As Int32 = 0
        Dim docTypeByte = 33        ' 33 = '!'
        Dim docTypeBeginByte = 60        ' 60 = '<'
        Dim docTypeEndByte = 62        ' 62 = '>'
        Dim docTypeBeginBracket = 91        ' 91 = '['
        Dim docTypeEndBracket = 93        ' 93 = ']'

        Dim fsLen As Long = fs.Length
        Dim counter As Int32 = 0
        Dim asciiChar As Int32 = 0

        Try

            ' For speed, first get through the xml declaration by searching for the
            ' first "<" character...the docType has to be after a "<"
            fs.Seek(0, SeekOrigin.Begin)
            ' The first "<" byte marks where the real scan starts. With two-byte characters the
            ' stream is moved back one byte so that each later pair read lines up on that
            ' character.
            While asciiChar <> docTypeBeginByte AndAlso asciiChar <> -1
                asciiChar = fs.ReadByte
                If asciiChar = docTypeBeginByte Then
                    ' we found a "<" char.  Set this position to start our search
                    If counter = 0 Then
                        fs.Seek(0, SeekOrigin.Begin)
                    ElseIf charSize = 2 Then
                        fs.Seek(counter - 1, SeekOrigin.Begin)
                    Else
                        fs.Seek(counter, SeekOrigin.Begin)
                    End If
                    Exit While
                End If
                counter += 1
            End While

            ' counter holds the byte offset reached, and startIndex the offset of the "<" that may
            ' open the DOCTYPE. The keyword must be the exact uppercase "<!DOCTYPE". After it, a
            ' "[" switches to scanning for "]" and then for ">", so a ">" inside the internal
            ' subset does not end the match.
            While counter < fsLen AndAlso Not FoundDT
                asciiChar = ReadAsciiChar(charSize, fs)
                counter += charSize

                If asciiChar = docTypeBeginByte Then  ' could be doctype, store the start of the doctype
                    startIndex = counter - charSize
                    asciiChar = ReadAsciiChar(charSize, fs)
                    counter += charSize
                    If asciiChar = docTypeByte Then
                        asciiChar = ReadAsciiChar(charSize, fs)
                        counter += charSize
                        If asciiChar = 68 Then        ' D
                            asciiChar = ReadAsciiChar(charSize, fs)
                            counter += charSize
                            If asciiChar = 79 Then    ' O
                                asciiChar = ReadAsciiChar(charSize, fs)
                                counter += charSize
                                If asciiChar = 67 Then    ' C
                                    asciiChar = ReadAsciiChar(charSize, fs)
                                    counter += charSize
                                    If asciiChar = 84 Then    ' T
                                        asciiChar = ReadAsciiChar(charSize, fs)
                                        counter += charSize
                                        If asciiChar = 89 Then    ' Y
                                            asciiChar = ReadAsciiChar(charSize, fs)
                                            counter += charSize
                                            If asciiChar = 80 Then    ' P
                                                asciiChar = ReadAsciiChar(charSize, fs)
                                                counter += charSize

                                                If asciiChar = 69 Then    ' E
                                                    ' we have a doctype
                                                    ' read to the end of the doctype
                                                    While asciiChar <> docTypeEndByte AndAlso asciiChar <> -1

                                                        asciiChar = ReadAsciiChar(charSize, fs)
                                                        counter += charSize
                                                        If asciiChar = docTypeBeginBracket Then ' Start of DT Internal subset
                                                            asciiChar = ReadAsciiChar(charSize, fs)
                                                            counter += charSize

                                                            ' read to the end of the internal subset ']'
                                                            While asciiChar <> docTypeEndBracket AndAlso asciiChar <> -1
                                                                counter += charSize
                                                                asciiChar = ReadAsciiChar(charSize, fs)
                                                            End While

                                                            If asciiChar = docTypeEndBracket Then
                                                                ' read to the end of the DT ']>'
                                                                While asciiChar <> docTypeEndByte AndAlso asciiChar <> -1
                                                                    counter += charSize
                                                                    asciiChar = ReadAsciiChar(charSize, fs)
                                                                End While

                                                                If asciiChar = docTypeEndByte Then
                                                                    FoundDT = True  ' Once we get past DOCTYPE, we're done
                                                                    Exit While
                                                                End If

                                                            End If

                                                        End If

                                                    End While

                                                    If asciiChar = docTypeEndByte Then
                                                        FoundDT = True  ' Once we get past DOCTYPE, we're done
                                                    End If

                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            End While

            ' if a DOCTYPE was found then...
            If FoundDT Then
                ' set the length of the return array
                Dim arr() As Byte = New Byte(counter - startIndex - 1) {}
                If xmlEncoding.BodyName.ToUpper.StartsWith("UNICODE") Then
                    fs.Seek(startIndex - 1, SeekOrigin.Begin)
                    fs.Read(arr, 0, counter - startIndex)
                Else
                    fs.Seek(startIndex, SeekOrigin.Begin)
                    fs.Read(arr, 0, counter - startIndex)
                End If
                sTemp = encoding.GetString(arr)
            End If

        Catch ex As Exception
            ' The exception is rethrown with both offsets added to the message. AddDocType makes
            ' this call outside any Try, so the error reaches the worker and worker_completed
            ' shows it.
            Throw New Exception(ex.Message & Environment.NewLine & "FindDocType: " & startIndex.ToString & "," & counter.ToString)
        End Try

        Return sTemp

    End Function
    ''' <summary>
    ''' ReadByte returns -1 at the end of the stream, and that value is passed straight back. With
    ''' width 2, the first byte of the pair is read and dropped.
    ''' </summary>
    Private Function ReadAsciiChar(ByVal charWidth As Int32, ByVal fs As FileStream) As Int32

        ' "charWidth" = "charSize"
        ' returns the char int32 for:
        '   ASCII, UTF8 (1 byte = 8 bits)
        '   UTF16, UniCode (2 bytes = 16 bits)
        Dim asciiChar As Int32
        asciiChar = fs.ReadByte
        If charWidth = 2 Then
            asciiChar = fs.ReadByte
        End If
        Return asciiChar

    End Function
#End Region

End Class
