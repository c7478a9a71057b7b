''' <summary>
''' Stand-in for the vendor's web server, for trying and testing XmlSplit and the wizard on this
''' machine: VendorServer.exe port reportfile. It listens on 127.0.0.1 at port; the programs reach
''' it through the http_proxy setting, so each request line carries the full vendor address. A
''' request for the error-report page has its form field decoded, appended to reportfile, printed,
''' and is answered OK. Every other request, a licence registration, is refused: never OK.
''' </summary>
Module VendorServer
    Sub Main(ByVal args() As String)
        Dim listener As New TcpListener(IPAddress.Loopback, Integer.Parse(args(0)))
        listener.Start()
        Console.WriteLine("Listening on 127.0.0.1:" & args(0))
        Do
            Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                Dim reader As New StreamReader(stream, Encoding.ASCII)
                Dim requestLine As String = reader.ReadLine()
                Dim length As Integer = 0
                Dim header As String = reader.ReadLine()
                Do While Not String.IsNullOrEmpty(header)
                    If header.StartsWith("Content-Length:", StringComparison.OrdinalIgnoreCase) Then length = Integer.Parse(header.Substring(15).Trim())
                    If header.StartsWith("Expect: 100-continue", StringComparison.OrdinalIgnoreCase) Then Send(stream, "HTTP/1.1 100 Continue" & vbCrLf & vbCrLf)
                    header = reader.ReadLine()
                Loop
                Dim body(length - 1) As Char
                Dim count As Integer = 0
                Do While count < length
                    Dim read As Integer = reader.Read(body, count, length - count)
                    If read = 0 Then Exit Do
                    count += read
                Loop
                Dim answer As String = "REFUSED"
                If requestLine.ToLower().Contains("errorreport") Then
                    Dim form As String = New String(body, 0, count)
                    Dim report As String = WebUtility.UrlDecode(form.Substring(form.IndexOf("=") + 1))
                    File.AppendAllText(args(1), report & Environment.NewLine)
                    Console.WriteLine(requestLine & Environment.NewLine & report)
                    answer = "OK"
                Else
                    Console.WriteLine(requestLine & " refused")
                End If
                Send(stream, "HTTP/1.1 200 OK" & vbCrLf & "Content-Type: text/plain" & vbCrLf & "Content-Length: " & answer.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf & answer)
            End Using
        Loop
    End Sub

    Private Sub Send(ByVal stream As NetworkStream, ByVal text As String)
        Dim bytes As Byte() = Encoding.ASCII.GetBytes(text)
        stream.Write(bytes, 0, bytes.Length)
    End Sub
End Module
