' Shows the error trace held in SplitDialog.errorTrace and lets the user copy it or post it to a
' report address. Send builds a form body from the text box and the product version and writes it
' to an HTTP request whose address, method and content type come from KeyMaterial. It then waits
' for the reply through GetResponse. Any failure while sending is swallowed and the form closes
' either way, so sending never shows an error to the user.
Imports System.Windows.Forms
Imports System.Net
Imports System.IO
Imports System.Text
Imports System.Web
Public Class ErrorReport
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub ErrorReport_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.CenterToParent()
        ' The trace is read when the form loads, so SplitDialog.errorTrace must be set before the
        ' form is shown.
        Me.txtError.Text = "XmlSplit Wizard" & Environment.NewLine & SplitDialog.errorTrace
        Me.txtError.SelectionStart = 0
        ' A zero selection start and length keep the whole text from showing as selected.
        Me.txtError.SelectionLength = 0
        Me.lblPrivacy.Text = "No information about you or your computer will be sent with the report."
    End Sub

    Private Sub btnCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCopy.Click
        Clipboard.SetText(Me.txtError.Text, Windows.Forms.TextDataFormat.Text)
    End Sub

    Private Sub btnSend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSend.Click
        Dim request As HttpWebRequest = Nothing
        Dim srResponse As StreamReader = Nothing
        Dim response As HttpWebResponse = Nothing

        Dim url As String = String.Empty
        url = KeyMaterial.SplitErrorReportPostURL
        Try
            request = TryCast(WebRequest.Create(url), HttpWebRequest)
            request.Method = KeyMaterial.webrequestMethod
            Dim encoding As New UTF8Encoding()
            ' The KeyMaterial prefix is sent as it is; only the report text and version are
            ' URL-encoded.
            Dim formData As String = KeyMaterial.errorReportFormData & HttpUtility.UrlEncode(txtError.Text & Environment.NewLine & Me.ProductVersion)
            Dim dataBytes As Byte() = encoding.GetBytes(formData)
            request.ContentType = KeyMaterial.webrequestContentType
            ' ContentLength is the byte count after UTF-8 encoding, not the character count.
            request.ContentLength = dataBytes.Length
            request.Timeout = 20000
            Dim poststream As Stream = request.GetRequestStream()
            poststream.Write(dataBytes, 0, dataBytes.Length)
            poststream.Close()

            ' pause 1 second
            System.Threading.Thread.Sleep(1000)
            ' get response
            response = GetResponse(request)
            Dim streamResponse As Stream = response.GetResponseStream()
            srResponse = New StreamReader(streamResponse)
            srResponse.ReadToEnd()
        Catch
        End Try
        Close()

    End Sub

    Private Function GetResponse(ByVal request As HttpWebRequest) As HttpWebResponse
        Dim firstattempt As HttpWebResponse = Nothing
        Dim errorMessage As String = String.Empty
        ' The loop makes up to three calls: a reply whose final URI differs from the request
        ' address leads to another try, and a matching one ends the loop.
        For countAttempts As Integer = 1 To 3
            Try
                firstattempt = DirectCast(request.GetResponse(), HttpWebResponse)
                If Not firstattempt Is Nothing Then
                    'A successful response is simply one that corresponds to failure or success of the original request url 
                    'that waas sent to the server.
                    If firstattempt.ResponseUri.AbsoluteUri <> request.Address.AbsoluteUri Then

                        Continue For
                    Else
                        Exit For
                    End If

                End If
            Catch ex As Exception
                'Catch network errors 
                Throw New Exception(ex.Message)
            End Try
        Next
        ' After three mismatched replies the last one is still returned; only a null reply raises
        ' a WebException.
        If firstattempt Is Nothing Then
            Throw New WebException(errorMessage)
        Else
            Return firstattempt
        End If
    End Function

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
