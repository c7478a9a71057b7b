''' <summary>
''' Shows a thank-you page with contact details for trial users, plus buttons to close the form,
''' open the order page or email support. Load centers the form, hides the two buttons and fills the
''' embedded browser with inline HTML. Shown then reveals the buttons and focuses the buy button, so
''' they appear only once the form is visible. The order and support handlers pass a URL or mailto
''' address to Process.Start, which opens it with the shell's default browser or mail client.
''' </summary>
Public Class FormTrial
    Private Sub FormTrial_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.CenterToParent()
        Me.btnClose.Visible = False
        Me.btnBuy.Visible = False

        Dim html As String = "<html><body style='background-color:#B0E0E6; margin:5%;font-family:Arial'> <h1 style='color:Navy; text-align:center'>Thanks For Trying XmlSplit</h1>"
        html += "<div style='margin-top:5%;color:#333333'>We welcome your comments and suggestions. "
        html += "<br /><br /><a href='http://www.vendor.example/contactform.aspx'>Click here for the contact form at our website.</a>"
        html += "<br /><br /><a href='mailto:info@vendor.example'>Email us at info@vendor.example.</a>"
        html += "<br /><br />Call us at 1-800-555-0100</div>"
        html += "</body> </html>"

        ' DocumentText renders the assembled string in place, with no file or URL behind it.
        webBrowser1.DocumentText = html
    End Sub

    Private Sub FormTrial_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.btnClose.Visible = True
        Me.btnBuy.Visible = True
        btnBuy.Focus()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Sleep runs on the UI thread, so the form stops responding for two seconds before it
        ' closes.
        System.Threading.Thread.Sleep(2000)
        Me.Close()
    End Sub

    Private Sub btnBuy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        System.Diagnostics.Process.Start("http://www.vendor.example/order.aspx")
    End Sub

    Private Function encode(ByVal instring As String) As String
        Dim outstring As String = String.Empty
        Dim count As Integer = System.Text.Encoding.Unicode.GetByteCount(instring.ToCharArray())
        Dim byteSource(count - 1) As Byte
        Dim charSource() As Char = instring.ToCharArray()
        System.Text.Encoding.Unicode.GetBytes(charSource, 0, charSource.Length, byteSource, 0)
        Dim byteDest(count - 1) As Byte
        ' Only even-indexed bytes are shifted by 19, and the odd-indexed bytes of byteDest stay
        ' zero, so each UTF-16 code unit keeps just its shifted low byte. Convert.ToByte throws
        ' OverflowException when a low byte exceeds 236.
        For i As Integer = 0 To byteSource.Length - 1 Step 2
            byteDest(i) = System.Convert.ToByte(byteSource(i) + 19)
        Next
        outstring = System.Text.Encoding.Unicode.GetString(byteDest)
        Return outstring
    End Function

    Private Sub btnEmailSupport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim subject As String = "XMLMax Trial Extension"
        System.Diagnostics.Process.Start("mailto:support@vendor.example?subject=" & subject)
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        System.Diagnostics.Process.Start("mailto: support@vendor.example")
    End Sub
End Class
