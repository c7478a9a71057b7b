Imports SplitWizard

Public Class WizardJobTests
    Implements IDisposable

    Private ReadOnly dir As String = Folder()
    Private ReadOnly wizard As SplitDialog

    ''' <summary>A wizard as IntroForm opens it: limits read, the data folder known.</summary>
    Public Sub New()
        IntroForm.commonAppFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        GetType(IntroForm).GetMethod("ReadMaxVariables", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(New IntroForm(), Nothing)
        SplitDialog.errorTrace = String.Empty
        wizard = New SplitDialog()
        wizard.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Answering(AddressOf wizard.Close)
    End Sub

    <Fact>
    Public Sub ErrorReportSendPostsTheReportToTheVendor()
        Using standIn As New StandIns()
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

    <Fact>
    Public Sub ResultsRunButtonsHandTheScriptsToTheirHosts()
        Using New StandIns()
            SplitDialog.IsFullScript = True
            SplitDialog.WSHcommand = "wscript.echo 1"
            SplitDialog.PScommand = "'1'"
            Dim results As New Results(wizard)
            Dim seen As List(Of String) = Answering(Sub()
                                                         results.Show()
                                                         Find(Of Button)(results, "btnRunWSH").PerformClick()
                                                         Find(Of Button)(results, "btnRunPS").PerformClick()
                                                     End Sub)
            Assert.Empty(seen)
            Dim temp As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\Garnolor\Garnolortemp\"
            Assert.Equal("wscript.echo 1", File.ReadAllText(temp & "temp.vbs"))
            Assert.Equal("'1'", File.ReadAllText(temp & "temp.ps1"))
            results.Close()
        End Using
    End Sub
End Class
