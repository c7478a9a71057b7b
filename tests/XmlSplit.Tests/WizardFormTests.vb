Imports SplitWizard

Public Class WizardFormTests
    <Fact>
    Public Sub StartMakesTheDataFolderAndTheIntroEndsOnTheExpiredNotice()
        Dim folder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & KeyMaterial.DataFolder
        Dim saved As String = folder & ".saved"
        ' Moving any existing data folder aside makes Start.Main create it; the Finally restores
        ' the saved folder only when there was one.
        If Directory.Exists(folder) Then Directory.Move(folder, saved)
        Dim expiredShown As Boolean = False
        Try
            ' Start.Main blocks in Application.Run until the intro closes, so this call returns
            ' only if closing the trial dialog also ends the intro.
            Dim seen As List(Of String) = Answering(AddressOf Start.Main,
                Function(f, text)
                    expiredShown = f.Controls(KeyMaterial.ExpiredLabelName).Visible
                    Return Nothing
                End Function)
            Assert.Equal(New String() {"FormTrial"}, seen.ToArray())
            Assert.True(expiredShown)
            Assert.True(Directory.Exists(folder))
        Finally
            If Directory.Exists(saved) Then
                Directory.Delete(folder, True)
                Directory.Move(saved, folder)
            End If
        End Try
    End Sub

    <Fact>
    Public Sub RegFormHandsItsKeyOn()
        ' regcode is Shared, so it is cleared first; the Cancel check then shows that Cancel
        ' leaves it empty.
        SplitDialog.regcode = String.Empty
        Dim result As DialogResult
        Answering(Sub() result = New RegForm().ShowDialog(), Function(f, text) "Cancel")
        Assert.Equal(DialogResult.Cancel, result)
        Assert.Equal(String.Empty, SplitDialog.regcode)
        Answering(Sub() result = New RegForm().ShowDialog(),
            Function(f, text)
                ' RegForm has one TextBox and its Name is never set, so an empty name finds the
                ' key box; the spaces show that OK trims the key.
                Find(Of TextBox)(f, "").Text = " ABC-123 "
                Return "OK"
            End Function)
        Assert.Equal(DialogResult.OK, result)
        Assert.Equal("ABC-123", SplitDialog.regcode)
    End Sub

    <Fact>
    Public Sub EveryFormOpens()
        Dim wizard As New SplitDialog()
        Dim forms As Form() = {wizard, New Results(wizard), New ErrorReport(), New RegForm(), New FormTrial(), New CancelDialog()}
        Dim seen As List(Of String) = Answering(
            Sub()
                For Each f As Form In forms
                    f.Show()
                    Application.DoEvents()
                    Assert.True(f.Visible, f.GetType().Name)
                Next
                ' The forms are closed in the reverse of their opening order.
                For Each f As Form In forms.Reverse()
                    f.Close()
                Next
            End Sub)
        ' Show opens none of these modally, so the one dialog seen is the trial notice that
        ' closing the wizard brings up.
        Assert.Equal(New String() {"FormTrial"}, seen.ToArray())
    End Sub
End Class
